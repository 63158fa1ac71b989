' Loads the per-branch RAIS parameters into vtPrFil and vtFil, which are declared outside this
' method, for either the company in sCodEmp or every company in tbEmpUnif. A count query sizes the
' arrays and sets NroFil. A second query then walks the branches in company and branch order. For
' each branch it reads the PARAMETRO_FILIAL rows with sequence numbers 20 to 68 and puts each
' value in a fixed column of that branch's row. Both queries must use the same filter, and a count
' mismatch or an unrecovered error makes the function return a nonzero result.
Option Strict Off
Option Explicit On

Imports VBLibrary
Partial Friend Class f77Rais2015
    Inherits VBLibrary.VB6Form
#Region "Variáveis"

#End Region

    ''' <summary>
    ''' Returns 0 when every counted branch was read without error. It returns True, which becomes
    ''' -1 in this Short result, when the branch count differs from the rows read or when the error
    ''' handler gives up.
    ''' </summary>
    Private Function fPesqPrRaisFil() As Short
        Dim RdoPr77 As ADODB.Recordset
        ' Any runtime error from here on jumps to L1, where the error handler chooses to retry the
        ' statement, skip it, or abandon the load.
        On Error GoTo L1
        Dim sErro As Short

        Dim rdoFil As ADODB.Recordset

        Dim i As Short, j As Short, k As Short

        Dim iResp As Short

        i = 0
        ' NroFil and the result are reset first, so an error before the count is read leaves
        ' NroFil at 0 rather than at the previous call's value.
        NroFil = 0
        fPesqPrRaisFil = 0
        sErro = 0

        'pesquisa somente as filiais que degem ser processadas dentro da rotinas
        Sql = "SELECT Count(*) AS C FROM FILIAL WHERE"
        ' When chkProcUnif is unchecked, the filter is the single company sCodEmp. When it is
        ' checked, the filter is an OR list over tbEmpUnif: codes A and B give WHERE
        ' (filCodEmpresa = 'A' OR filCodEmpresa = 'B' ). Single quotes in a code are doubled so
        ' they stay inside the SQL literal.
        If chkProcUnif.Value = 0 Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(Me.sCodEmp, "'", "''") & "'"
        Else
            ' The loop expects tbEmpUnif to hold at least one company code starting at index 1;
            ' entry 0 is not read.
            For k = 1 To VB6ArrayMethods.UBound6(Me.tbEmpUnif, 1)
                If k = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(Me.tbEmpUnif(k), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(Me.tbEmpUnif(k), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If

        rdoFil = HSIS.BDConexao.Execute(Sql)

        ' The arrays are zero-based and sized to the branch count. With C = 3, vtPrFil gets rows 0
        ' to 3 and columns 0 to 35, and the fill below uses rows 1 to 3, so row 0 and column 0
        ' stay empty. ReDim without Preserve discards whatever an earlier call loaded.
        ReDim vtPrFil(rdoFil("c").Value, 35)

        ReDim vtFil(rdoFil("c").Value)

        ' NroFil keeps the expected branch count so the second pass can be checked against it at
        ' the end.
        NroFil = rdoFil("c").Value

        '************************************************************************************
        'LE FILIAIS
        '************************************************************************************
        Sql = "SELECT * FROM FILIAL WHERE"
        ' This filter must stay identical to the count query's filter. Otherwise the row index i
        ' can run past the array bounds, or the final count check fails.
        If chkProcUnif.Value = 0 Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(Me.sCodEmp, "'", "''") & "'"
        Else
            For k = 1 To VB6ArrayMethods.UBound6(Me.tbEmpUnif, 1)
                If k = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(Me.tbEmpUnif(k), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(Me.tbEmpUnif(k), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        ' Sorting by company and then by branch number fixes which branch lands in each row index
        ' i.
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
        ' The count recordset is closed before the same variable is reused for the branch list.
        rdoFil.Close()
        rdoFil = Nothing
        rdoFil = HSIS.BDConexao.Execute(Sql)

        '************************************************************************************
        'LE PARAMETROS
        '************************************************************************************

        While Not rdoFil.EOF
            ' Only parameter sequences 20 to 68 are fetched for the current branch. Sequences 35
            ' to 49 match no Case below, so they are dropped.
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(rdoFil("filCodEmpresa").Value, "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & rdoFil("FilNroFilial").Value
            Sql = Sql & " AND (parFilNroSequencial > 19 AND parFilNroSequencial < 69)"

            ' The previous branch's parameter recordset is closed before the next query replaces
            ' it.
            If Not RdoPr77 Is Nothing Then RdoPr77.Close()
            RdoPr77 = Nothing
            RdoPr77 = HSIS.BDConexao.Execute(Sql)

            ' i advances once per branch, even for a branch with no parameter rows, so vtPrFil row
            ' i follows the branch order of the query above.
            i = i + 1

            j = 0
            While Not RdoPr77.EOF

                ' vtFil(i) receives the branch number only when the branch has at least one
                ' parameter row in range. A branch without such rows keeps the default value left
                ' by the ReDim.
                vtFil(i) = rdoFil("FilNroFilial").Value
                ' Each sequence number maps to a fixed column: 20 to 28 go to columns 1 to 9, 29
                ' to 32 to columns 11 to 14, 33 and 34 to columns 34 and 35, and 50 to 68 to
                ' columns 15 to 33. Column 10 is never filled here. A null value becomes an empty
                ' string, and other values are trimmed.
                Select Case RdoPr77.Fields("parFilNroSequencial").Value

                    Case 20 'Responsavel legal
                        vtPrFil(i, 1) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))
                        If Not VB6Methods.IsNumeric6(vtPrFil(i, 1)) Then
                            'Exibe Msg
                        End If
                        j = j + 1

                    Case 21 'CPF Responsavel
                        vtPrFil(i, 2) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))
                        If Not VB6Methods.IsNumeric6(vtPrFil(i, 2)) Then
                            'Exibe Msg
                        End If
                        j = j + 1

                    Case 22 'Ident 1 (cracha, ...) Responsavel
                        vtPrFil(i, 3) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))
                        If Not VB6Methods.IsNumeric6(vtPrFil(i, 3)) Then
                            'Exibe Msg
                        End If
                        j = j + 1

                    Case 23 'Unidade Federal Responsavel
                        vtPrFil(i, 4) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))
                        If Not VB6Methods.IsNumeric6(vtPrFil(i, 4)) Then
                            'Exibe Msg
                        End If
                        j = j + 1

                    Case 24 'Cargo Responsavel
                        ' Flag values compared with S and N are upper-cased before they are
                        ' stored, so a lowercase s or n ends up the same as S or N.
                        vtPrFil(i, 5) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", UCase(Trim(RdoPr77.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(i, 5) <> "S" And vtPrFil(i, 5) <> "N" Then
                            'Exibe Msg
                        End If
                        j = j + 1

                    Case 25 'Cargo Responsavel
                        vtPrFil(i, 6) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 26 'Cargo Responsavel
                        vtPrFil(i, 7) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 27 'Tipo de Declarante
                        vtPrFil(i, 8) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))
                        ' The declarant type is kept as text and compared with the strings 1 and
                        ' 2, not converted to a number.
                        If vtPrFil(i, 8) <> "1" And vtPrFil(i, 8) <> "2" Then
                            'Exibe Msg
                        End If
                        j = j + 1
                    Case 28 '2 - Pessoa fisica
                        vtPrFil(i, 9) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", UCase(Trim(RdoPr77.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(i, 9) <> "S" And vtPrFil(i, 9) <> "N" Then
                            'Exibe Msg
                        End If
                        j = j + 1


                    Case 29 'Desconsidera empresa sem funcionario
                        vtPrFil(i, 11) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", UCase(Trim(RdoPr77.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(i, 11) <> "S" And vtPrFil(i, 11) <> "N" Then
                            'Exibe Msg
                        End If
                        j = j + 1


                    Case 30 'Inclui alteração dos dados do funcionario
                        vtPrFil(i, 12) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", UCase(Trim(RdoPr77.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(i, 12) <> "S" And vtPrFil(i, 12) <> "N" Then
                            'Exibe Msg
                        End If
                        j = j + 1


                    Case 31 'Inclui vinculo inativo
                        vtPrFil(i, 13) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", UCase(Trim(RdoPr77.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(i, 13) <> "S" And vtPrFil(i, 13) <> "N" Then
                            'Exibe Msg
                        End If
                        j = j + 1


                    Case 32 'Inclui vinculo com salario Zerado
                        vtPrFil(i, 14) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", UCase(Trim(RdoPr77.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(i, 14) <> "S" And vtPrFil(i, 14) <> "N" Then
                            'Exibe Msg
                        End If
                        j = j + 1
                    Case 33
                        vtPrFil(i, 34) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", UCase(Trim(RdoPr77.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(i, 34) <> "S" And vtPrFil(i, 34) <> "N" Then
                            'Exibe Msg
                        End If
                    Case 34
                        vtPrFil(i, 35) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", UCase(Trim(RdoPr77.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(i, 35) < "00" Or vtPrFil(i, 35) > "06" Then
                            'Exibe Msg
                        End If
                        j = j + 1

                    'Parâmetros de Especifica
                    Case 50 'Numero de Inscricao Especifica
                        vtPrFil(i, 15) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 51 'Razao Social Especifica
                        vtPrFil(i, 16) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 52 'Endereço Completo ESpecifica
                        vtPrFil(i, 17) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 53 'Endereco  Especifica
                        vtPrFil(i, 18) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 54 'Cidade Especifica
                        vtPrFil(i, 19) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 55 'UF Especifica
                        vtPrFil(i, 20) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 56 'CEp Especifica
                        vtPrFil(i, 21) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 57 'Nome do Responsavel Especifica1
                        vtPrFil(i, 22) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 58 'Nome do Responsavel Especifica1
                        vtPrFil(i, 23) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 59 'DT_INI_PARC
                        vtPrFil(i, 24) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))
                        If Trim(vtPrFil(i, 24)) <> "" Then
                            ' The date check runs only when the value is non-empty, so a blank
                            ' start date is accepted as it is.
                            If Not VB6Methods.IsDate6(vtPrFil(i, 24)) Then
                                'Exibe Msg
                            End If
                        End If

                    Case 60 'Tipo Vinculo
                        ' Values for sequences 60, 62, 64 and 66 are cut to their first 14
                        ' characters after trimming; a 16-character value, for example, keeps only
                        ' its first 14.
                        vtPrFil(i, 25) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Strings.Left(Trim(RdoPr77.Fields("parFilConteudoParam").Value), 14))

                    Case 61 'Numeraoo de Apolice
                        vtPrFil(i, 26) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 62 'UF da Matriz
                        vtPrFil(i, 27) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Strings.Left(Trim(RdoPr77.Fields("parFilConteudoParam").Value), 14))

                    Case 63 'No do Movimento
                        vtPrFil(i, 28) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 64 'CNAE Complemento
                        vtPrFil(i, 29) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Strings.Left(Trim(RdoPr77.Fields("parFilConteudoParam").Value), 14))

                    Case 65 'Codigo Interno da Empresa
                        vtPrFil(i, 30) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                    Case 66 'Numero de Insc. da Filial Cessada
                        vtPrFil(i, 31) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Strings.Left(Trim(RdoPr77.Fields("parFilConteudoParam").Value), 14))

                    Case 67 'Razao Social de Filial Cessada
                        vtPrFil(i, 32) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))


                    Case 68 'FL_CESS
                        vtPrFil(i, 33) = If(IsDBNull(RdoPr77.Fields("parFilConteudoParam").Value), "", Trim(RdoPr77.Fields("parFilConteudoParam").Value))

                End Select

                RdoPr77.MoveNext()

            End While
            ' Moving to the next branch restarts the parameter query with that branch's company
            ' and branch number.
            rdoFil.MoveNext()
        End While

        If sErro = 0 Then
            ' At this point i holds the number of branches actually read. If the branch table
            ' changed between the two queries, i no longer equals NroFil, so message 297 is shown
            ' and the function reports failure.
            If i <> NroFil Then
                Call oErr.CR_Msg(297, 64, "Rais")
                fPesqPrRaisFil = True
            End If
        End If

L0:
        ' L0 is reached both on normal completion and through Resume L0 from the handler, so it
        ' closes whichever recordsets were opened. The Nothing checks cover an error raised before
        ' a recordset was assigned.
        If Not rdoFil Is Nothing Then rdoFil.Close()
        If Not RdoPr77 Is Nothing Then RdoPr77.Close()

        rdoFil = Nothing
        RdoPr77 = Nothing

        Exit Function

L1:

        ' CR_TrataErros receives the error number, its text and a caption, and returns the chosen
        ' action. A 4 re-runs the failing statement, a 5 continues with the next one, and any
        ' other value marks the load as failed and goes to the cleanup at L0.
        iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Filial")
        Select Case iResp

            Case 4
                ' Resume re-executes the statement that raised the error, so the handler is
                ' entered again if the cause persists.
                Resume

            Case 5
                Resume Next

        End Select

        ' The result is set before Resume L0 so that the caller sees a failure even though the
        ' cleanup path exits normally.
        fPesqPrRaisFil = True

        Resume L0

    End Function

End Class
