' Loads the PARAMETRO_FILIAL settings of every FILIAL row of one company, or of each company in
' the unified list, into shared arrays that the rest of the form reads. A count query first sizes
' vtPrFil and vtFil and sets NroFil. A second query lists the same FILIAL rows ordered by company
' and filNroFilial. For each row, a third query reads its parameter rows with sequence numbers 20
' to 68 and copies each value to a fixed column of that row's slot. The Short result is True (-1
' under Option Strict Off) when the count and the listing disagree or an error is not resumed, and
' otherwise 0.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class f77Rais2012
	Inherits VBLibrary.VB6Form

    Private Function fPesqPrRaisFil() As Short
        '****************************************************************
        Dim RFil As ADODB.Recordset
        ' Recordset of parameter rows for the current FILIAL row; it is reopened once per FILIAL
        ' row, so it starts as Nothing and is closed before each reuse.
        Dim RPrFil As ADODB.Recordset
        Dim I As Short
        Dim n As Short
        ' 1-based slot of the current FILIAL row in vtFil and vtPrFil; after the outer loop it
        ' equals the number of rows listed.
        Dim IFil As Short
        Dim IPrFil As Short
        Dim Achou As Short
        On Error GoTo TrataErro
        '
        IFil = 0
        NroFil = 0
        I = 0
        Achou = 0
        '
        Sql = "SELECT Count(*) AS C FROM FILIAL WHERE"
        ' With the check box cleared only sCodEmp is used; otherwise the companies in tbEmpUnif
        ' from index 1 are ORed in parentheses, e.g. entries A and B give "WHERE (filCodEmpresa =
        ' 'A' OR filCodEmpresa = 'B' )". Single quotes are doubled so a code containing one stays
        ' inside the SQL literal.
        If chkProcUnif.Value = 0 Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For n = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If n = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(n), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(n), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        '
        RFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
        ' ReDim without Preserve drops any earlier contents. Rows are addressed from 1 to the
        ' count, leaving index 0 empty, and columns 1 to 35 hold the parameters. With a count of 0
        ' only index 0 exists and the outer loop never runs.
        ReDim vtPrFil(RFil("c").Value, 35) 'Array de Parâmetros
        ReDim vtFil(RFil("c").Value) 'Array de Filiais
        NroFil = RFil("c").Value 'Número total de filiais
        '
        Sql = "SELECT * FROM FILIAL WHERE"
        If chkProcUnif.Value = 0 Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For n = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If n = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(n), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(n), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
        ' The count recordset is closed before the variable is reused, so its cursor is not left
        ' open.
        RFil.Close()
        RFil = Nothing
        RFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
        '
        Do While Not RFil.EOF
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(RFil("filCodEmpresa").Value & "", "'", "''") & "'"
            ' The FILIAL row number is concatenated without quotes, so it is compared as a number.
            ' The range test keeps only sequences 20 through 68.
            Sql = Sql & " AND parFilNroFilial = " & RFil("FilNroFilial").Value
            Sql = Sql & " AND (parFilNroSequencial > 19 AND parFilNroSequencial < 69)"
            ' Closes the previous FILIAL row's parameter recordset before opening the next one.
            If Not RPrFil Is Nothing Then
                RPrFil.Close()
                RPrFil = Nothing
            End If
            RPrFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
            ' IFil advances for every FILIAL row, even one without parameter rows. For such a row,
            ' vtFil and its vtPrFil columns stay empty.
            IFil = IFil + 1
            I = 0
            Do While Not RPrFil.EOF
                ' Written inside the inner loop, so vtFil(IFil) holds the row number only when at
                ' least one parameter row was found.
                vtFil(IFil) = RFil("FilNroFilial").Value
                ' Sequences map to fixed columns: 20 to 28 go to columns 1 to 9, 29 to 32 to
                ' columns 11 to 14, 33 to 34, 34 to 35, and 50 to 68 to column sequence minus 35
                ' (e.g. 52 goes to 17). Sequences 35 to 49 match no Case and are skipped. Because
                ' If() short-circuits, a DBNull value becomes "" without reaching Trim.
                Select Case RPrFil("parFilNroSequencial").Value
                    Case 20
                        vtPrFil(IFil, 1) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(IFil, 1)) Then
                        End If
                        I = I + 1
                    Case 21
                        vtPrFil(IFil, 2) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(IFil, 2)) Then
                        End If
                        I = I + 1
                    Case 22
                        vtPrFil(IFil, 3) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(IFil, 3)) Then
                        End If
                        I = I + 1
                    Case 23
                        vtPrFil(IFil, 4) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(IFil, 4)) Then
                        End If
                        I = I + 1
                    Case 24
                        ' Flag-style values from sequences 24, 28 and 29 to 33 are uppercased
                        ' after trimming, so a stored "s" is kept as "S".
                        vtPrFil(IFil, 5) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", UCase(Trim(RPrFil("parFilConteudoParam").Value)))
                        If vtPrFil(IFil, 5) <> "S" And vtPrFil(IFil, 5) <> "N" Then
                        End If
                        I = I + 1
                    Case 25
                        vtPrFil(IFil, 6) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 26
                        vtPrFil(IFil, 7) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 27
                        vtPrFil(IFil, 8) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                        If vtPrFil(IFil, 8) <> "1" And vtPrFil(IFil, 8) <> "2" Then
                        End If
                        I = I + 1
                    Case 28
                        vtPrFil(IFil, 9) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", UCase(Trim(RPrFil("parFilConteudoParam").Value)))
                        If vtPrFil(IFil, 9) <> "S" And vtPrFil(IFil, 9) <> "N" Then
                        End If
                        I = I + 1
                    Case 29
                        vtPrFil(IFil, 11) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", UCase(Trim(RPrFil("parFilConteudoParam").Value)))
                        If vtPrFil(IFil, 11) <> "S" And vtPrFil(IFil, 11) <> "N" Then
                        End If
                        I = I + 1
                    Case 30
                        vtPrFil(IFil, 12) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", UCase(Trim(RPrFil("parFilConteudoParam").Value)))
                        If vtPrFil(IFil, 12) <> "S" And vtPrFil(IFil, 12) <> "N" Then
                        End If
                        I = I + 1
                    Case 31
                        vtPrFil(IFil, 13) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", UCase(Trim(RPrFil("parFilConteudoParam").Value)))
                        If vtPrFil(IFil, 13) <> "S" And vtPrFil(IFil, 13) <> "N" Then
                        End If
                        I = I + 1
                    Case 32
                        vtPrFil(IFil, 14) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", UCase(Trim(RPrFil("parFilConteudoParam").Value)))
                        If vtPrFil(IFil, 14) <> "S" And vtPrFil(IFil, 14) <> "N" Then
                        End If
                        I = I + 1
                    Case 33
                        vtPrFil(IFil, 34) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", UCase(Trim(RPrFil("parFilConteudoParam").Value))) 'Não Exibir Relatórios do CORPORERM
                        If vtPrFil(IFil, 34) <> "S" And vtPrFil(IFil, 34) <> "N" Then
                        End If
                    Case 34
                        ' Sequence 34 is uppercased and lands in the last column, 35; later
                        ' comparisons against "00" to "06" are string comparisons, not numeric
                        ' ones.
                        vtPrFil(IFil, 35) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", UCase(Trim(RPrFil("parFilConteudoParam").Value))) 'Cód. Padrões de Layout
                        If vtPrFil(IFil, 35) < "00" Or vtPrFil(IFil, 35) > "06" Then
                        End If
                        I = I + 1
                    Case 50
                        vtPrFil(IFil, 15) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 51
                        vtPrFil(IFil, 16) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 52
                        vtPrFil(IFil, 17) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 53
                        vtPrFil(IFil, 18) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 54
                        vtPrFil(IFil, 19) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 55
                        vtPrFil(IFil, 20) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 56
                        vtPrFil(IFil, 21) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 57
                        vtPrFil(IFil, 22) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 58
                        vtPrFil(IFil, 23) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 59
                        vtPrFil(IFil, 24) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                        If Trim(vtPrFil(IFil, 24)) <> "" Then
                            If Not VBLibrary.VB6Methods.IsDate6(vtPrFil(IFil, 24)) Then
                            End If
                        End If
                    Case 60
                        ' Sequences 60, 62, 64 and 66 keep only the first 14 characters of the
                        ' trimmed text; e.g. a 20-character value is cut to its first 14.
                        vtPrFil(IFil, 25) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", VB.Left(Trim(RPrFil("parFilConteudoParam").Value), 14))
                    Case 61
                        vtPrFil(IFil, 26) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 62
                        vtPrFil(IFil, 27) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", VB.Left(Trim(RPrFil("parFilConteudoParam").Value), 14))
                    Case 63
                        vtPrFil(IFil, 28) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 64
                        vtPrFil(IFil, 29) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", VB.Left(Trim(RPrFil("parFilConteudoParam").Value), 14))
                    Case 65
                        vtPrFil(IFil, 30) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 66
                        vtPrFil(IFil, 31) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", VB.Left(Trim(RPrFil("parFilConteudoParam").Value), 14))
                    Case 67
                        vtPrFil(IFil, 32) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                    Case 68
                        vtPrFil(IFil, 33) = If(IsDBNull(RPrFil("parFilConteudoParam").Value), "", Trim(RPrFil("parFilConteudoParam").Value))
                End Select
                ' The cursor must advance or the inner loop would never reach EOF.
                RPrFil.MoveNext()
            Loop
            RFil.MoveNext()
        Loop
        '
        If Achou = 0 Then
            ' IFil counts the rows of the listing query and NroFil comes from the count query. A
            ' difference means the FILIAL rows changed between the two queries. In that case,
            ' message 297 is shown and the result is True.
            If IFil <> NroFil Then
                n = CR77Lib.oErr.CR_Msg(297, vbInformation, "Rais")
                fPesqPrRaisFil = True
            End If
        End If
' Reached both after normal completion and from the error handler. It closes whichever recordsets
' are still open and releases both references.
TrataErro2:
        '
        If Not RFil Is Nothing Then
            RFil.Close()
        End If
        If Not RPrFil Is Nothing Then
            RPrFil.Close()
        End If
        RFil = Nothing
        RPrFil = Nothing
Exit Function
        '
TrataErro:
        ' CR_TrataErros decides the handling. A result of 4 re-executes the failing statement, 5
        ' continues with the statement after it, and anything else marks the result True and jumps
        ' to the cleanup label.
        n = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração Rais: Parâm. Filial")
        Select Case n
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrRaisFil = True
        '
        Resume TrataErro2
Exit Function
    End Function
End Class
