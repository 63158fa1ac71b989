' Loads per-branch parameters for the Rais generation into the form's shared arrays.
' fPesqPrRaisFil counts the FILIAL rows of the selected company, or of every company listed in
' tbEmpUnif when chkProcUnif is checked. It sizes vtPrFil and vtFil to that count and stores the
' count in NroFil. It then rereads the same branches in company and branch order and, for each
' one, copies its PARAMETRO_FILIAL rows into fixed columns of that branch's row in vtPrFil. The
' result is 0 when every counted branch was read, or -1 after a count mismatch or an error the
' shared handler does not resume.
Partial Friend Class f77Rais2014
	Inherits VBLibrary.VB6Form

    Private Function fPesqPrRaisFil() As Short

        ' Any runtime error, including a failed query, jumps to L1, where the shared error handler
        ' decides whether to retry, skip or abort.
        On Error GoTo L1

        Dim tb As ADODB.Recordset
        Dim tb1 As ADODB.Recordset
        Dim iOk As Short
        Dim sErrNum As Short
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim sNroFil As Short
        Dim sErro As Short
        Dim iNumParam As Short


        ' Both outputs are reset first, so if an error hits before the count query finishes, a
        ' caller sees NroFil at 0.
        fPesqPrRaisFil = 0
        NroFil = 0

        iOk = 0
        sErro = 0

        ' sNroFil is the 1-based row index into vtPrFil and vtFil for the branch being read; it
        ' ends equal to the number of branches the second query returned.
        sNroFil = 0

        ' The WHERE clause is built the same way here and for the data query below, so both
        ' queries select the same set of branches.
        Sql = "SELECT Count(*) AS C FROM FILIAL WHERE"

        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Single quotes are doubled so that a code such as O'K is sent to the database as
            ' 'O''K'.
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp & "", "'", "''") & "'"
        Else
            ' Only tbEmpUnif elements 1 through UBound enter the filter; element 0 never does.
            ' With codes A and B the clause becomes (filCodEmpresa = 'A' OR filCodEmpresa = 'B' ).
            k = UBound(tbEmpUnif)
            j = 1
            Do While j <= k
                If j = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(j) & "", "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(j) & "", "'", "''") & "'"
                End If
                j = j + 1
            Loop
            Sql = Sql & " )"
        End If

        tb = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        ' Rows are filled from index 1, so row 0 and column 0 stay empty; with 3 branches vtPrFil
        ' gets rows 0 to 3 and columns 0 to 35, and vtFil gets entries 0 to 3.
        ReDim vtPrFil(tb.Fields("c").Value, 35)
        ReDim vtFil(tb.Fields("c").Value)
        NroFil = tb.Fields("c").Value

        Sql = "SELECT * FROM FILIAL WHERE"

        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp & "", "'", "''") & "'"
        Else
            i = UBound(tbEmpUnif)
            j = 1
            Do While j <= i
                If j = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(j) & "", "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(j) & "", "'", "''") & "'"
                End If
                j = j + 1
            Loop
            Sql = Sql & " )"
        End If

        ' Ordering by company and then branch number fixes which vtPrFil row each branch receives.
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        ' The count recordset is closed before tb is reused for the branch list.
        tb.Close()
        tb = Nothing

        tb = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        Do While tb.EOF = False

            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(tb.Fields("filCodEmpresa").Value & "", "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & tb.Fields("FilNroFilial").Value
            ' Sequences 20 through 68 are fetched. Rows 35 to 49 come back too but match no Case
            ' below, so they are skipped.
            Sql = Sql & " AND (parFilNroSequencial > 19" & " AND parFilNroSequencial < 69)"

            ' The previous branch's parameter recordset is closed before the next one is opened.
            If Not tb1 Is Nothing Then
                tb1.Close()
                tb1 = Nothing
            End If

            tb1 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

            ' The row index advances once per branch, even for a branch with no parameter rows, so
            ' rows stay aligned with the ordered branch list.
            sNroFil = sNroFil + 1
            iNumParam = 0

            Do While tb1.EOF = False
                'As informações obtidas no SELECT, são adicionadas as colunas do vetor vtPrFil

                vtFil(sNroFil) = tb.Fields("FilNroFilial").Value

                ' Each sequence number maps to a fixed column. A null value becomes an empty
                ' string and every value is trimmed; S/N-style flags are also upper-cased.
                ' Sequences 20 to 28 go to columns 1 to 9.
                Select Case tb1.Fields("parFilNroSequencial").Value
                    Case 20 : vtPrFil(sNroFil, 1) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")
                        If IsNumeric(vtPrFil(sNroFil, 1)) = False Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 21 : vtPrFil(sNroFil, 2) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")
                        If IsNumeric(vtPrFil(sNroFil, 2)) = False Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 22 : vtPrFil(sNroFil, 3) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")
                        If IsNumeric(vtPrFil(sNroFil, 3)) = False Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 23 : vtPrFil(sNroFil, 4) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")
                        If IsNumeric(vtPrFil(sNroFil, 4)) = False Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 24 : vtPrFil(sNroFil, 5) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), UCase(Trim(tb1.Fields("parFilConteudoParam").Value)), "")
                        If vtPrFil(sNroFil, 5) <> "S" And vtPrFil(sNroFil, 5) <> "N" Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 25 : vtPrFil(sNroFil, 6) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 26 : vtPrFil(sNroFil, 7) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 27 : vtPrFil(sNroFil, 8) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")
                        If vtPrFil(sNroFil, 8) <> "1" And vtPrFil(sNroFil, 8) <> "2" Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 28 : vtPrFil(sNroFil, 9) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), UCase(Trim(tb1.Fields("parFilConteudoParam").Value)), "")
                        If vtPrFil(sNroFil, 9) <> "S" And vtPrFil(sNroFil, 9) <> "N" Then
                        End If
                        iNumParam = iNumParam + 1

                    ' Sequence 29 goes to column 11, not 10, and column 10 is not filled here. Up
                    ' to sequence 32 the column is the sequence minus 18.
                    Case 29 : vtPrFil(sNroFil, 11) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), UCase(Trim(tb1.Fields("parFilConteudoParam").Value)), "")
                        If vtPrFil(sNroFil, 11) <> "S" And vtPrFil(sNroFil, 11) <> "N" Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 30 : vtPrFil(sNroFil, 12) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), UCase(Trim(tb1.Fields("parFilConteudoParam").Value)), "")
                        If vtPrFil(sNroFil, 12) <> "S" And vtPrFil(sNroFil, 12) <> "N" Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 31 : vtPrFil(sNroFil, 13) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), UCase(Trim(tb1.Fields("parFilConteudoParam").Value)), "")
                        If vtPrFil(sNroFil, 13) <> "S" And vtPrFil(sNroFil, 13) <> "N" Then
                        End If
                        iNumParam = iNumParam + 1

                    Case 32 : vtPrFil(sNroFil, 14) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), UCase(Trim(tb1.Fields("parFilConteudoParam").Value)), "")
                        If vtPrFil(sNroFil, 14) <> "S" And vtPrFil(sNroFil, 14) <> "N" Then
                        End If
                        iNumParam = iNumParam + 1

                    ' Sequences 33 and 34 go to the last two columns, 34 and 35, past the block
                    ' used by sequences 50 to 68.
                    Case 33 : vtPrFil(sNroFil, 34) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), UCase(Trim(tb1.Fields("parFilConteudoParam").Value)), "")
                        If vtPrFil(sNroFil, 34) <> "S" And vtPrFil(sNroFil, 34) <> "N" Then
                        End If

                    Case 34 : vtPrFil(sNroFil, 35) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), UCase(Trim(tb1.Fields("parFilConteudoParam").Value)), "")
                        If vtPrFil(sNroFil, 35) < "00" Or vtPrFil(sNroFil, 35) > "06" Then
                        End If
                        iNumParam = iNumParam + 1


                    ' From sequence 50 onward the column is the sequence minus 35; for example, 68
                    ' lands in column 33.
                    Case 50 : vtPrFil(sNroFil, 15) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 51 : vtPrFil(sNroFil, 16) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 52 : vtPrFil(sNroFil, 17) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 53 : vtPrFil(sNroFil, 18) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 54 : vtPrFil(sNroFil, 19) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 55 : vtPrFil(sNroFil, 20) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 56 : vtPrFil(sNroFil, 21) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 57 : vtPrFil(sNroFil, 22) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 58 : vtPrFil(sNroFil, 23) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 59 : vtPrFil(sNroFil, 24) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")
                        If Trim(vtPrFil(sNroFil, 24)) <> "" Then
                           If IsDate(vtPrFil(sNroFil, 24)) = False Then
                           End If
                        End If

                    ' Values for sequences 60, 62, 64 and 66 are cut to their first 14 characters
                    ' after trimming, so a 16-character value keeps only its first 14.
                    Case 60 : vtPrFil(sNroFil, 25) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Strings.Left(Trim(tb1.Fields("parFilConteudoParam").Value), 14), "")

                    Case 61 : vtPrFil(sNroFil, 26) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 62 : vtPrFil(sNroFil, 27) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Strings.Left(Trim(tb1.Fields("parFilConteudoParam").Value), 14), "")

                    Case 63 : vtPrFil(sNroFil, 28) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 64 : vtPrFil(sNroFil, 29) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Strings.Left(Trim(tb1.Fields("parFilConteudoParam").Value), 14), "")

                    Case 65 : vtPrFil(sNroFil, 30) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 66 : vtPrFil(sNroFil, 31) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Strings.Left(Trim(tb1.Fields("parFilConteudoParam").Value), 14), "")

                    Case 67 : vtPrFil(sNroFil, 32) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                    Case 68 : vtPrFil(sNroFil, 33) = If(False = IsDBNull(tb1.Fields("parFilConteudoParam").Value), Trim(tb1.Fields("parFilConteudoParam").Value), "")

                End Select

                ' Both recordsets advance independently: the inner loop consumes one branch's
                ' parameters before the outer loop moves to the next branch.
                tb1.MoveNext()

            Loop


            tb.MoveNext()

        Loop

        ' iOk is set to 0 above and not changed in this function, so this check runs whenever both
        ' loops finish. The branches counted and the branches read can differ if FILIAL changes
        ' between the two queries; in that case message 297 is shown and -1 is returned.
        If iOk = 0 Then
            If sNroFil <> NroFil Then
                sErrNum = CR77Lib.oErr.CR_Msg(297, 64, "Rais")
                fPesqPrRaisFil = -1
            End If

        End If


' Cleanup runs on the normal path and after the error handler, and it closes each recordset only
' if it was opened.
L0:
        If Not tb Is Nothing Then
            tb.Close()
        End If
        If Not tb1 Is Nothing Then
            tb1.Close()
        End If
        tb = Nothing
        tb1 = Nothing

        Exit Function

L1:

        ' CR_TrataErros receives the error number, its text and a context label, and it returns an
        ' action code.
        sErrNum = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Filial")
        Select Case sErrNum
            ' Code 4 retries the failing statement and code 5 continues after it. Any other code
            ' makes the function return -1 and leave through the cleanup at L0.
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqPrRaisFil = -1

        Resume L0


    End Function

	
End Class
