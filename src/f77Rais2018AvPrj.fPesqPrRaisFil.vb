' Loads the per-branch parameters for the Rais generation into form-level arrays, for either the
' single company in sCodEmp or every company listed in tbEmpUnif, depending on chkProcUnif. A
' count query on FILIAL first sizes vtFil and vtPrFil and sets NroFil. A second query reads the
' same branches ordered by company and branch number. For each branch, the PARAMETRO_FILIAL rows
' with sequence 20 to 68 are routed by sequence number into columns of that branch's vtPrFil row.
' A final check compares the branches visited with the count, and errors go through a shared
' handler that can retry, skip or abort.
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary
#End Region

Partial Friend Class f77Rais2018AvPrj
    Inherits VB6Form

    ''' <summary>
    ''' Returns 0 when all branches were read, or -1 when the visited count differs from the counted
    ''' total or the error handler aborts. Its results are left in NroFil, vtFil and vtPrFil, and
    ''' the form-level Sql holds the last statement built.
    ''' </summary>
    Private Function fPesqPrRaisFil() As Short

        ' Any runtime error jumps to TrataErro, and the handler's answer decides whether to retry,
        ' continue or abort.
        On Error GoTo TrataErro

        ' K is the branch row index into vtFil and vtPrFil, starting at 1. J counts some of the
        ' recognised parameters of the current branch.
        Dim I As Short, J As Short, K As Short
        Dim lErro As Short
        Dim vContaErr As Short

        Dim rsFil As ADODB.Recordset
        Dim rsPrFil As ADODB.Recordset

        Dim LimiteFil As Short


        ' Stays 0 unless the count check or the error handler sets -1.
        fPesqPrRaisFil = 0

        ' Resetting NroFil means a failure before the count query leaves zero branches recorded.
        NroFil = 0
        K = 0
        vContaErr = 0

        ' This WHERE clause must match the one built for the row query, so that the count equals
        ' the number of rows later read and compared against K.
        Sql = "SELECT Count(*) AS C FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Single quotes in the code are doubled so the value can sit inside a SQL string
            ' literal.
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            ' Only indexes 1 to UBound are joined. With tbEmpUnif(1)="01" and tbEmpUnif(2)="02"
            ' the clause becomes "(filCodEmpresa = '01' OR filCodEmpresa = '02' )".
            LimiteFil = VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For I = 1 To LimiteFil
                If I = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(I), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(I), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        ' The count query returns one row whose column C holds the number of matching branches.
        rsFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        'UPGRADE_WARNING: Array has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-773A-428A-9E8C-73E8E2361EC9"'
        ReDim vtPrFil(rsFil.Fields("c").Value, 35)
        ' ReDim without Preserve discards earlier contents. The upper bound equals the count, and
        ' rows start at 1, so index 0 is never filled. No case below writes column 10 of vtPrFil.
        ReDim vtFil(rsFil.Fields("c").Value)

        NroFil = rsFil.Fields("c").Value

        Sql = "SELECT * FROM FILIAL WHERE"

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            LimiteFil = VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For I = 1 To LimiteFil
                If I = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(I), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(I), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        ' This ordering fixes the order of rows in vtFil and vtPrFil: by company, then by branch
        ' number.
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        ' The count recordset is closed and the variable reused for the branch rows.
        rsFil.Close()
        rsFil = Nothing
        rsFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        ' Each FILIAL row advances K once, whether or not it has parameter rows.
        While Not rsFil.EOF
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(Convert.ToString(rsFil.Fields("filCodEmpresa").Value), "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & rsFil.Fields("FilNroFilial").Value
            ' The strict bounds select sequence numbers 20 through 68 inclusive.
            Sql = Sql & " AND (parFilNroSequencial > 19 AND parFilNroSequencial < 69)"
            ' Closes the previous branch's parameter recordset. On the first pass it is still
            ' Nothing and this is skipped.
            If Not rsPrFil Is Nothing Then
                rsPrFil.Close()
                rsPrFil = Nothing
            End If
            rsPrFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            ' J restarts at zero for every branch.
            K = K + 1
            J = 0
            While Not rsPrFil.EOF
                ' vtFil(K) is set only inside this loop, so a branch with no parameter rows keeps
                ' the default value in its slot.
                vtFil(K) = rsFil.Fields("FilNroFilial").Value
                ' Sequence numbers in range but not listed here, such as 35 to 49, are read and
                ' ignored.
                Select Case rsPrFil.Fields("parFilNroSequencial").Value
                    Case 20 'Perfil
                        ' A NULL parameter becomes an empty string, and any other value is
                        ' trimmed.
                        vtPrFil(K, 1) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Not VB6Methods.IsNumeric6(vtPrFil(K, 1)) Then
                        End If
                        J = J + 1

                    Case 21 'Processamento
                        vtPrFil(K, 2) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Not VB6Methods.IsNumeric6(vtPrFil(K, 2)) Then
                        End If
                        J = J + 1

                    Case 22 'Tipo da Rais (1 e 2)
                        vtPrFil(K, 3) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Not VB6Methods.IsNumeric6(vtPrFil(K, 3)) Then
                        End If
                        J = J + 1

                    Case 23 'Tipo de Emissao (1 e 2)
                        vtPrFil(K, 4) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Not VB6Methods.IsNumeric6(vtPrFil(K, 4)) Then
                        End If
                        J = J + 1

                    Case 24 'Totaliza Por Empresa ? (S/N)
                        ' Upper-casing lets a stored "s" or "n" match the S/N test.
                        vtPrFil(K, 5) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(K, 5) <> "S" And vtPrFil(K, 5) <> "N" Then
                        End If
                        J = J + 1

                    Case 25 'Medico
                        vtPrFil(K, 6) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 26 'Número do Medico
                        vtPrFil(K, 7) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 27 'Entidade Beneficiente ?
                        vtPrFil(K, 8) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If vtPrFil(K, 8) <> "1" And vtPrFil(K, 8) <> "2" Then
                        End If
                        J = J + 1

                    Case 28 'Emite Livro CNAE (S/N)
                        vtPrFil(K, 9) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(K, 9) <> "S" And vtPrFil(K, 9) <> "N" Then
                        End If
                        J = J + 1

                    Case 29 'Arquivo em Disquetes 3.5
                        ' Sequences 29 to 32 map to columns 11 to 14, skipping column 10.
                        vtPrFil(K, 11) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(K, 11) <> "S" And vtPrFil(K, 11) <> "N" Then
                        End If
                        J = J + 1

                    Case 30 'Arquivo em Fita de Rolo
                        vtPrFil(K, 12) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(K, 12) <> "S" And vtPrFil(K, 12) <> "N" Then
                        End If
                        J = J + 1

                    Case 31 'Emite Fita-Magnética ?
                        vtPrFil(K, 13) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(K, 13) <> "S" And vtPrFil(K, 13) <> "N" Then
                        End If
                        J = J + 1

                    Case 32 'Emite arquivo CD ?
                        vtPrFil(K, 14) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(K, 14) <> "S" And vtPrFil(K, 14) <> "N" Then
                        End If
                        J = J + 1

                    Case 33 'Emite No Video ?
                        ' Sequences 33 and 34 go to columns 34 and 35. Sequences 50 to 68 use
                        ' column = sequence - 35, for example 50 to 15 and 68 to 33.
                        vtPrFil(K, 34) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(K, 34) <> "S" And vtPrFil(K, 34) <> "N" Then
                        End If

                    Case 34 'Modelo 1 e 2
                        vtPrFil(K, 35) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(K, 35) < "00" Or vtPrFil(K, 35) > "06" Then
                        End If
                        J = J + 1

                    'Inclusão para RaiselO *****************************

                    Case 50 'Tipo do registro do Cnab sop coment"Emitir Valores com Virgula para Raisel"
                        ' Sequences 50 to 68 are stored trimmed with no content check, except the
                        ' optional date test on 59.
                        vtPrFil(K, 15) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 51 '---CNAB Estimado -------------------------------------------------------------------------

                        vtPrFil(K, 16) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 52 '---CNAB Disponivel -----------------------------------------------------------------------

                        vtPrFil(K, 17) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 53 '---CNAB tipo elementar - Cont devido conf regraSalReal---------------------------------------

                        vtPrFil(K, 18) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 54 '---CNAB tipo elementar - Cont Estimado---

                        vtPrFil(K, 19) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 55 '---CNAB tipo elementar - Cont Acordo---

                        vtPrFil(K, 20) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 56 '---CNAB tipo elementar - Cont Dissidio---

                        vtPrFil(K, 21) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 57 '---CNAB tipo elementar - Débito - Condenação---

                        vtPrFil(K, 22) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 58 '---CNAB tipo elementar - Débito - Descontos---

                        vtPrFil(K, 23) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 59 '---CNAB tipo elementar - Débito - Danos---

                        vtPrFil(K, 24) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Trim(vtPrFil(K, 24)) <> "" Then
                            ' The date test runs only when the value is non-blank, so an empty
                            ' parameter 59 passes without a check.
                            If Not VB6Methods.IsDate6(vtPrFil(K, 24)) Then
                            End If
                        End If


                    Case 60 '---Num do Contrat Temporário informado cod 11---

                        ' Values are cut to their first 14 characters after trimming. A
                        ' 20-character entry keeps characters 1 to 14. Sequences 62, 64 and 66 do
                        ' the same.
                        vtPrFil(K, 25) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", VB.Left(Trim(rsPrFil.Fields("parFilConteudoParam").Value), 14))

                    Case 61 '---Remun Total Contrat Temporário informado no cod 11---

                        vtPrFil(K, 26) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 62 '---Num doContrat Temporário informado cod 21---

                        vtPrFil(K, 27) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", VB.Left(Trim(rsPrFil.Fields("parFilConteudoParam").Value), 14))

                    Case 63 '---Remun Total Contrat Temporário informado cod 21---

                        vtPrFil(K, 28) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 64 '--- Num de Contrat Temporário informado cod 31 ----

                        vtPrFil(K, 29) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", VB.Left(Trim(rsPrFil.Fields("parFilConteudoParam").Value), 14))

                    Case 65 '--- Remun Total Contrat Temporário informado no cod 31 ----

                        vtPrFil(K, 30) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))

                    Case 66 '-- Verba Indeniz Informada aviso prévio cod 12 ---

                        vtPrFil(K, 31) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", VB.Left(Trim(rsPrFil.Fields("parFilConteudoParam").Value), 14))


                    Case 67 '---CNAB tipo elementar - Débito - Danos Vlr---

                        vtPrFil(K, 32) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))


                    Case 68 '---CNAB Elgen Multa Dissidio---

                        vtPrFil(K, 33) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value), "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))


                End Select
                'FIM Inclusão para RaiselO *****************************

                rsPrFil.MoveNext()
            End While

            ' Moves to the next branch only after all of this branch's parameter rows have been
            ' consumed.
            rsFil.MoveNext()
        End While

        ' K ends as the number of FILIAL rows read. If it differs from NroFil, for example because
        ' a branch was added between the two queries, message 297 is shown and -1 returned.
        If vContaErr = 0 Then
            If K <> NroFil Then
                lErro = CR77Lib.oErr.CR_Msg(297, vbInformation, "Rais")
                fPesqPrRaisFil = -1
            End If
        End If

' Cleanup shared by the normal path and the error handler's abort path, via Resume.
ProximaEmpresa9:
        ' Either recordset may still be Nothing if an error struck before its first Execute.
        If Not rsFil Is Nothing Then
            rsFil.Close()
        End If
        If Not rsPrFil Is Nothing Then
            rsPrFil.Close()
        End If
        rsFil = Nothing
        rsPrFil = Nothing

        ' Skips over the handler so normal completion does not run it.
        GoTo Fim

TrataErro:
        ' CR_TrataErros decides the outcome. A result of 4 re-executes the failing statement, 5
        ' continues after it, and any other value marks failure and goes to cleanup.
        lErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Filial")
        Select Case lErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrRaisFil = -1
        ' Resume clears the pending error before cleanup, so the recordsets can be closed
        ' normally.
        Resume ProximaEmpresa9

Fim:

    End Function

End Class
