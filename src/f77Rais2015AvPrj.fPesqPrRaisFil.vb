' Loads the branch parameters used by the Rais generation into form-level arrays, either for the
' single company sCodEmp or for every company listed in tbEmpUnif. It first counts the matching
' FILIAL rows to size vtPrFil and vtFil. It then walks those rows ordered by company and branch.
' For each branch it reads PARAMETRO_FILIAL sequences 20 to 68 and copies each one into a fixed
' column of that branch's vtPrFil row. The function returns 0 on success and -1 when the branch
' count changes between the two queries or when an error is not resumed.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary

Partial Friend Class f77Rais2015AvPrj
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' sCodEmp, or tbEmpUnif from index 1 when the unify box is checked, must be filled before this
    ''' is called.
    ''' </summary>
    Private Function fPesqPrRaisFil() As Short

        ' tbPrFil starts as Nothing, which lets the first branch skip the close at the top of the
        ' loop.
        Dim tbPrFil As ADODB.Recordset
        Dim tbFil As ADODB.Recordset

        ' Any runtime error jumps to the handler at the end, which decides whether to retry, skip
        ' or abandon.
        On Error GoTo Erro_fPesqPrRaisFil

        Dim iCont As Short
        Dim iContFil As Short
        Dim iRetorno As Short
        Dim iFimPrFil As Short
        Dim iContCampos As Short
        Dim iCodErro As Short


        iContFil = 0
        ' NroFil is form-level state; it is reset here so an early failure leaves it at zero
        ' rather than holding a previous run's count.
        NroFil = 0
        iRetorno = 0
        iFimPrFil = 0
        ' The count query must use the same WHERE clause as the row query below, or the arrays
        ' will be sized for a different number of rows than the loop fills.
        Sql = "SELECT Count(*) AS C FROM FILIAL WHERE"
        ' Unchecked filters on one company. Checked ORs every tbEmpUnif code inside parentheses,
        ' so codes A and B give " (filCodEmpresa = 'A' OR filCodEmpresa = 'B' )". Single quotes
        ' are doubled, so O'X is sent as O''X.
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For iCont = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If iCont = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
                End If
            Next iCont
            Sql = Sql & " )"
        End If
        tbFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
        ' ReDim without Preserve drops earlier contents. With 3 branches the upper bounds are 3
        ' and 35, and rows 1 to 3 are filled because iContFil is incremented before use.
        ReDim vtPrFil(tbFil.Fields("c").Value, 35)
        ReDim vtFil(tbFil.Fields("c").Value)
        ' NroFil keeps the expected branch count for the comparison after the loop.
        NroFil = tbFil.Fields("c").Value
        Sql = "SELECT * FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For iCont = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If iCont = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
                End If
            Next iCont
            Sql = Sql & " )"
        End If
        ' The ordering fixes which vtPrFil row each branch gets, so another code that walks vtFil
        ' in step with vtPrFil sees branches grouped by company and then by number.
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
        ' The count recordset is closed before tbFil is reused for the row query.
        tbFil.Close()
        tbFil = Nothing
        tbFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        Do While tbFil.EOF = False
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(tbFil.Fields("filCodEmpresa").Value, "'", "''") & "'"

            ' The branch number is appended without quotes, so it is compared as a number.
            Sql = Sql & " AND parFilNroFilial = " & tbFil.Fields("FilNroFilial").Value
            ' The strict bounds select sequences 20 to 68 inclusive.
            Sql = Sql & " AND (parFilNroSequencial > 19 AND parFilNroSequencial < 69)"


            ' The previous branch's parameter recordset is closed before the next one is opened.
            If Not tbPrFil Is Nothing Then
                tbPrFil.Close()
                tbPrFil = Nothing
            End If
            tbPrFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
            ' iContFil advances once per branch even when that branch has no parameter rows, so
            ' row numbers stay aligned with the branch order.
            iContFil = iContFil + 1
            ' iContCampos restarts at zero for each branch and is incremented only in the cases
            ' for sequences 20 to 24, 27 to 32 and 34.
            iContCampos = 0
            While tbPrFil.EOF = False
                ' vtFil is written inside the parameter loop, so it is set only for branches with
                ' at least one parameter row.
                vtFil(iContFil) = tbFil.Fields("FilNroFilial").Value
                ' Sequences 20 to 28 go to columns 1 to 9, 29 to 32 to columns 11 to 14, 33 to
                ' column 34 and 34 to column 35. Sequences 50 to 68 go to column sequence minus
                ' 35, so 55 lands in column 20. Sequences 35 to 49 match no Case and are skipped.
                Select Case tbPrFil.Fields("parFilNroSequencial").Value

                    Case 20
                        ' A DBNull value becomes an empty string, and any other value is trimmed
                        ' before it is stored.
                        vtPrFil(iContFil, 1) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))
                        If VB6Methods.IsNumeric6(vtPrFil(iContFil, 1)) = False Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 21
                        vtPrFil(iContFil, 2) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))
                        If VB6Methods.IsNumeric6(vtPrFil(iContFil, 2)) = False Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 22
                        vtPrFil(iContFil, 3) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))
                        If VB6Methods.IsNumeric6(vtPrFil(iContFil, 3)) = False Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 23
                        vtPrFil(iContFil, 4) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))
                        If VB6Methods.IsNumeric6(vtPrFil(iContFil, 4)) = False Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 24
                        ' The value is uppercased after trimming, so a stored "s" compares equal
                        ' to "S".
                        vtPrFil(iContFil, 5) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", UCase(Trim(tbPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(iContFil, 5) <> "S" And vtPrFil(iContFil, 5) <> "N" Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 25
                        vtPrFil(iContFil, 6) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))


                    Case 26
                        vtPrFil(iContFil, 7) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))


                    Case 27
                        vtPrFil(iContFil, 8) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))
                        If vtPrFil(iContFil, 8) <> "1" And vtPrFil(iContFil, 8) <> "2" Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 28
                        vtPrFil(iContFil, 9) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", UCase(Trim(tbPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(iContFil, 9) <> "S" And vtPrFil(iContFil, 9) <> "N" Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 29
                        vtPrFil(iContFil, 11) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", UCase(Trim(tbPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(iContFil, 11) <> "S" And vtPrFil(iContFil, 11) <> "N" Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 30
                        vtPrFil(iContFil, 12) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", UCase(Trim(tbPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(iContFil, 12) <> "S" And vtPrFil(iContFil, 12) <> "N" Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 31
                        vtPrFil(iContFil, 13) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", UCase(Trim(tbPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(iContFil, 13) <> "S" And vtPrFil(iContFil, 13) <> "N" Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 32
                        vtPrFil(iContFil, 14) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", UCase(Trim(tbPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(iContFil, 14) <> "S" And vtPrFil(iContFil, 14) <> "N" Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 33
                        ' Sequence 33 is stored in column 34, not next to the other flag columns.
                        vtPrFil(iContFil, 34) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", UCase(Trim(tbPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(iContFil, 34) <> "S" And vtPrFil(iContFil, 34) <> "N" Then
                        End If

                    Case 34
                        ' This value is uppercased and trimmed like the flags; the "00" to "06"
                        ' test compares strings character by character, not as numbers.
                        vtPrFil(iContFil, 35) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", UCase(Trim(tbPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(iContFil, 35) < "00" Or vtPrFil(iContFil, 35) > "06" Then
                        End If
                        iContCampos = iContCampos + 1

                    Case 50
                        vtPrFil(iContFil, 15) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))


                    Case 51
                        vtPrFil(iContFil, 16) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 52
                        vtPrFil(iContFil, 17) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 53
                        vtPrFil(iContFil, 18) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 54
                        vtPrFil(iContFil, 19) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 55
                        vtPrFil(iContFil, 20) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 56
                        vtPrFil(iContFil, 21) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 57
                        vtPrFil(iContFil, 22) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 58
                        vtPrFil(iContFil, 23) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 59
                        vtPrFil(iContFil, 24) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))
                        ' The date test applies only to a non-blank value, so an empty or DBNull
                        ' parameter is not checked with IsDate6.
                        If Trim(vtPrFil(iContFil, 24)) <> "" Then
                            If VB6Methods.IsDate6(vtPrFil(iContFil, 24)) = False Then
                            End If
                        End If

                    Case 60
                        ' After trimming, only the first 14 characters are kept, so a 20-character
                        ' value is cut to its first 14. Sequences 62, 64 and 66 are cut the same
                        ' way.
                        vtPrFil(iContFil, 25) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", VB.Left(Trim(tbPrFil.Fields("parFilConteudoParam").Value), 14))

                    Case 61
                        vtPrFil(iContFil, 26) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 62
                        vtPrFil(iContFil, 27) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", VB.Left(Trim(tbPrFil.Fields("parFilConteudoParam").Value), 14))

                    Case 63
                        vtPrFil(iContFil, 28) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 64
                        vtPrFil(iContFil, 29) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", VB.Left(Trim(tbPrFil.Fields("parFilConteudoParam").Value), 14))

                    Case 65
                        vtPrFil(iContFil, 30) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 66
                        vtPrFil(iContFil, 31) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", VB.Left(Trim(tbPrFil.Fields("parFilConteudoParam").Value), 14))


                    Case 67
                        vtPrFil(iContFil, 32) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))

                    Case 68
                        vtPrFil(iContFil, 33) = If(IsDBNull(tbPrFil.Fields("parFilConteudoParam").Value) = True, "", Trim(tbPrFil.Fields("parFilConteudoParam").Value))
                End Select
                tbPrFil.MoveNext()
            End While
            tbFil.MoveNext()
        Loop


        ' iFimPrFil is never changed after being set to 0, so this count check runs on every
        ' normal exit.
        If iFimPrFil = 0 Then
            ' A mismatch means FILIAL gained or lost rows between the count and the row query. The
            ' user then gets message 297 and the function returns -1.
            If iContFil <> NroFil Then
                iCodErro = oErr.CR_Msg(297, vbInformation, "Rais")
                iRetorno = -1
            End If
        End If


' Both the normal path and the error handler reach this point. Each recordset is closed only if it
' was ever opened.
Sair_fPesqPrRaisFil:
        If Not tbFil Is Nothing Then
            tbFil.Close()
        End If
        If Not tbPrFil Is Nothing Then
            tbPrFil.Close()
        End If
        tbFil = Nothing
        tbPrFil = Nothing
        ' The function returns 0 unless the count check or the error handler set iRetorno to -1.
        fPesqPrRaisFil = iRetorno

        Exit Function

Erro_fPesqPrRaisFil:
        ' CR_TrataErros returns the action to take for the error, with the context text
        ' identifying this step.
        iCodErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Filial")

        Select Case iCodErro

            Case 4

                ' Code 4 reruns the statement that raised the error.
                Resume

            Case 5

                ' Code 5 continues at the statement after the one that failed.
                Resume Next

        End Select
        ' Any other code marks failure and goes to cleanup, so the recordsets are still closed.
        iRetorno = -1
        Resume Sair_fPesqPrRaisFil

    End Function


End Class
