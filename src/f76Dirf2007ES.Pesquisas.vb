' Looks up branch and company parameter data and handles several input controls of the form.
' fPesqFil fills the shared nomeFilial, cpfRespCNPJ, address, phone and fax variables for one
' branch. In unified mode it falls back through the companies in tbEmpUnif. fPesqPrDirfEmp reads
' company parameter 25 into filial_resp, and fPesqPrDirfFil fills vtRegRec and vtSitEst per branch
' number from branch parameters 14 and 15. The three functions return a nonzero Short on failure,
' close their recordsets at Final, and pass runtime errors to oErr.CR_TrataErros, which can retry,
' skip or abort.
Imports VBLibrary
Imports CRLib80

Partial Class f76Dirf2007ES
    Inherits VBLibrary.VB6Form

    ''Parâmetros de filial

    Private Function fPesqFil(ByRef PNroFilial As Object) As Short
        '#Abstract: Pesquisar os dados de uma filial.
        '#Param: PNroFilial -> IN: Nro. da filial.
        '#Return: True -> Função falhou. False -> Função encerrou com êxito.

        Dim Sql As String = ""
        ' fPesqFil returns -1 (True) when the branch is missing, its phone or fax fails
        ' validation, or an error is aborted, and 0 when it leaves the loop normally, so callers
        ' must test for nonzero rather than for 1.
        Dim iCrErrMsgRet As Short, iCrErrMsgFatal As Short
        Dim iLoop As Short
        Dim rsFil As ADODB.Recordset
        Dim sDDD As String = ""
        Dim sFax As String = ""
        Dim nPosTraco As Object
        Dim sCodEmpFil As String

        On Error GoTo TrataErro

        ' The shared fields are reset first, so a failure before the row is read leaves blanks for
        ' text and "0" for numeric parts instead of a previous branch's data.
        nomeFilial = " "
        cpfRespCNPJ = " "
        rua = " "
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cidade = " "
        estado = " "
        dddtelef = "0"
        Telefone = "0"
        Fax = "0"

        sCodEmpFil = sCodEmp

        ' With iLoop at 0 the first query uses sCodEmp itself; each miss in unified mode advances
        ' to tbEmpUnif(iLoop) from index 1, so with UBound(tbEmpUnif) = 3 up to four queries run
        ' before the missing-branch message.
        iLoop = 0
        Do
            Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmpFil, "'", "''") & "'"
            ' PNroFilial is appended as a bare number, without quotes.
            Sql = Sql & " AND filNroFilial = " & PNroFilial
            rsFil = HSIS.BDConexao.Execute(Sql)

            If rsFil.EOF Then
                If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                    MsgBox("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpFil & "-" & PNroFilial, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                    fPesqFil = True
                    GoTo Final
                Else
                    ' The empty recordset is closed before the variable is reused; GoTo Loop1
                    ' lands on Loop Until False, which always repeats, so the next pass queries
                    ' the next unified company.
                    iLoop = iLoop + 1
                    If iLoop <= UBound(tbEmpUnif) Then
                        rsFil.Close()
                        rsFil = Nothing
                        sCodEmpFil = tbEmpUnif(iLoop)
                        GoTo Loop1
                    Else
                        MsgBox("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpFil & "-" & PNroFilial, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                        fPesqFil = True
                        GoTo Final
                    End If
                End If
            End If

            nomeFilial = Trim(rsFil.Fields("filNomeFilial").Value)

            cpfRespCNPJ = Trim(rsFil.Fields("filCPFNumero").Value)

            ' rua prefixes the street with the text CR_fGetCodPteCarac returns for
            ' filCodTipoLogradouro under "TPLOGRAD".
            rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rsFil.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & rsFil.Fields("filEndRua").Value
            numero = rsFil.Fields("filEndNumero").Value

            complem = rsFil.Fields("filEndComplem").Value

            bairro = rsFil.Fields("filEndBairro").Value

            cep = rsFil.Fields("filEndCEP").Value

            cidade = rsFil.Fields("filEndCidade").Value

            estado = rsFil.Fields("filEndEstado").Value

            ' filTelefone must read as area code, dash, number with both sides numeric:
            ' "11-5551234" gives nPosTraco = 3, dddtelef "11" and Telefone "5551234"; no dash or a
            ' non-numeric side shows message 374 and fails.
            sDDD = Trim(rsFil.Fields("filTelefone").Value)

            nPosTraco = InStr(sDDD, "-")
            If nPosTraco = 0 Then
                iCrErrMsgRet = oErr.CR_Msg(374, 16, "DIRF")
                fPesqFil = True
                GoTo Final
            ElseIf Not IsNumeric(Mid(sDDD, 1, CInt(nPosTraco) - 1)) Then
                iCrErrMsgRet = oErr.CR_Msg(374, 16, "DIRf")
                fPesqFil = True
                GoTo Final
            ElseIf Not IsNumeric(Mid(sDDD, CInt(nPosTraco) + 1, Len(sDDD))) Then
                iCrErrMsgRet = oErr.CR_Msg(374, 16, "DIRF")
                fPesqFil = True
                GoTo Final
            Else
                dddtelef = Mid(sDDD, 1, nPosTraco - 1)
                Telefone = Mid(sDDD, nPosTraco + 1, Len(sDDD))
            End If

            ' Fax is optional and a DBNull leaves Fax at "0"; when present it must pass the same
            ' dash checks, reporting message 375, and only the part after the dash is kept, so
            ' "11-5559876" sets Fax to "5559876" and drops its area code.
            If Not IsDBNull(rsFil.Fields("filFax").Value) Then
                sFax = Trim(rsFil.Fields("filFax").Value)

                nPosTraco = InStr(sFax, "-")
                If nPosTraco = 0 Then
                    iCrErrMsgRet = oErr.CR_Msg(375, 16, "DIRF")
                    fPesqFil = True
                    GoTo Final

                ElseIf Not IsNumeric(Mid(sFax, 1, CInt(nPosTraco) - 1)) Then
                    iCrErrMsgRet = oErr.CR_Msg(375, 16, "DIRf")
                    fPesqFil = True
                    GoTo Final

                ElseIf Not IsNumeric(Mid(sFax, CInt(nPosTraco) + 1, Len(sFax))) Then
                    iCrErrMsgRet = oErr.CR_Msg(375, 16, "DIRF")
                    fPesqFil = True
                    GoTo Final
                Else
                    Fax = Mid(sFax, nPosTraco + 1, Len(sFax))
                End If
            End If
            ' A found and valid row ends the loop; only a miss in unified mode repeats it.
            Exit Do

Loop1:
        Loop Until False

        fPesqFil = False

Final:
        ' Every path, including the error handler, ends here so the recordset is closed once;
        ' rsFil is still Nothing if the error struck before the first Execute returned.
        If Not rsFil Is Nothing Then
            rsFil.Close()
        End If
        rsFil = Nothing

        Sql = ""
        Exit Function

TrataErro:
        ' CR_TrataErros picks the recovery: 4 re-executes the failing statement, 5 continues after
        ' it, and any other result marks the lookup failed and jumps to cleanup.
        iCrErrMsgFatal = oErr.CR_TrataErros(Err().Number, Err.Description, 0, "PesquisaFilial: " & PNroFilial)
        Select Case iCrErrMsgFatal
            Case 4  ' Reiniciar
                Resume
            Case 5  ' Continuar
                Resume Next
        End Select
        fPesqFil = True
        Resume Final
    End Function

    ''' <summary>
    ''' fPesqPrDirfEmp reads parameter sequence 25 of the current company into filial_resp and fails
    ''' with message 376 when it is absent or blank. The WHERE clause already filters on 25, so the
    ''' Select Case matches only that case, and if several rows came back the last one wins.
    ''' </summary>
    Private Function fPesqPrDirfEmp() As Short
        '#Abstract: Pesquisa CNPJ matriz nos parâmetros de empresa.
        '#Param:  -> IN:
        '#Return: True -> Função falhou. False -> Função encerrou com êxito.

        Dim Sql As String = ""
        Dim rs As ADODB.Recordset
        Dim iCrErrMsgFatal As Short, iCrErrMsgRet As Short

        On Error GoTo TrataErro

        filial_resp = ""

        Sql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parEmpNroSequencial = " & "25"

        rs = HSIS.BDConexao.Execute(Sql)

        Do While Not rs.EOF
            Select Case rs.Fields("parEmpNroSequencial").Value

                Case 25
                    filial_resp = Trim(rs.Fields("parEmpConteudoParam").Value)

            End Select
            rs.MoveNext()
        Loop

        If filial_resp = "" Then
            iCrErrMsgRet = oErr.CR_Msg(376, 16, "DIRF")
            fPesqPrDirfEmp = True
            GoTo Final
        End If

        fPesqPrDirfEmp = False

Final:

        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Sql = ""
        Exit Function

TrataErro:
        iCrErrMsgFatal = oErr.CR_TrataErros(Err().Number, Err.Description, 0, "PesquisaParâmEmpresa")
        Select Case iCrErrMsgFatal
            Case 4  ' Reiniciar
                Resume
            Case 5  ' Continuar
                Resume Next
        End Select
        fPesqPrDirfEmp = True
        Resume Final

    End Function

    ''' <summary>
    ''' fPesqPrDirfFil loads, for each branch of the company or of all unified companies, parameter
    ''' 14 into vtRegRec and parameter 15 into vtSitEst, both indexed by filNroFilial. The checks
    ''' apply only to the selected option: opRegRec(1) needs a numeric parameter 14, and opSitEst(3)
    ''' needs a parameter 15 of O, R, E or N.
    ''' </summary>
    Private Function fPesqPrDirfFil() As Short
        '#Abstract: Pesquisa parâmetros de filial.
        '#Param:  -> IN:
        '#Return: True -> Função falhou. False -> Função encerrou com êxito.

        Dim iCrErrMsgFatal As Short, iCrErrMsgRet As Short
        Dim rsMaxNroFil As ADODB.Recordset
        Dim rsFil As ADODB.Recordset
        Dim rsParamFil As ADODB.Recordset
        Dim iLoop As Short
        Dim iLoop2 As Short
        Dim auxempfil As Short, auxempest As Short
        Dim AuxRegRec As String, AuxSitEst As String

        On Error GoTo TrataErro

        auxempfil = False
        auxempest = False
        AuxRegRec = ""
        AuxSitEst = ""

        fPesqPrDirfFil = False

        ' The highest branch number sizes both arrays so index M exists; a NULL maximum means no
        ' branch row matched and fails with message 149.
        Sql = "SELECT Max(filNroFilial) AS M"
        Sql = Sql & " FROM FILIAL WHERE"

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            ' In unified mode the condition becomes "(filCodEmpresa = 'A' OR filCodEmpresa = 'B'
            ' )" over tbEmpUnif(1) to its upper bound; index 0 is not included.
            For iLoop = 1 To UBound(tbEmpUnif)
                If iLoop = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iLoop), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iLoop), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If

        rsMaxNroFil = HSIS.BDConexao.Execute(Sql)

        If Not rsMaxNroFil.EOF Then
            If Not IsDBNull(rsMaxNroFil.Fields("M").Value) Then
                ReDim vtRegRec(CInt(rsMaxNroFil.Fields("M").Value))
                ReDim vtSitEst(CInt(rsMaxNroFil.Fields("M").Value))
            Else
                iCrErrMsgRet = oErr.CR_Msg(149, 16, "Crítica")
                fPesqPrDirfFil = True
                GoTo Final
            End If
        End If

        Sql = "SELECT *"
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For iLoop = 1 To UBound(tbEmpUnif)
                If iLoop = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iLoop), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iLoop), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        ' The arrays are keyed by branch number alone, so in unified mode a branch number shared
        ' by two companies ends up with the values of the company processed last.
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        rsFil = HSIS.BDConexao.Execute(Sql)

        Do While Not rsFil.EOF
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(CStr(rsFil.Fields("filCodEmpresa").Value), "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & rsFil.Fields("FilNroFilial").Value
            Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"

            ' The previous branch's parameter recordset is closed before the next query;
            ' rsParamFil starts as Nothing, so the first pass skips this.
            If Not rsParamFil Is Nothing Then
                rsParamFil.Close()
                rsParamFil = Nothing
            End If
            rsParamFil = HSIS.BDConexao.Execute(Sql)

            ' A branch with neither parameter fails at once with message 295 or 296 only if the
            ' option needing it is selected; otherwise its array slots keep their defaults.
            If rsParamFil.EOF Then
                If opRegRec(1).Value Then   'Empresa à qual a matriz está unificada
                    iCrErrMsgRet = oErr.CR_Msg(295, 64, "DIRF")
                    fPesqPrDirfFil = True
                    auxempfil = False
                    auxempest = False
                    GoTo Final
                End If

                If opSitEst(3).Value Then
                    iCrErrMsgRet = oErr.CR_Msg(296, 64, "DIRF")
                    fPesqPrDirfFil = True
                    auxempfil = False
                    auxempest = False
                    GoTo Final
                End If
            Else
                Do While Not rsParamFil.EOF

                    Select Case rsParamFil.Fields("parFilNroSequencial").Value
                        Case 14
                            AuxRegRec = Trim(rsParamFil.Fields("parFilConteudoParam").Value)
                        Case 15
                            AuxSitEst = Trim(rsParamFil.Fields("parFilConteudoParam").Value)
                    End Select

                    rsParamFil.MoveNext()
                    VB6Methods.DoEvents6()
                Loop

                ' An invalid value only sets a flag and leaves the outer loop, and the message is
                ' shown after the loop; a valid value is stored through Val, so "12" becomes 12.
                If opRegRec(1).Value Then
                    If AuxRegRec = "" Or Not IsNumeric(AuxRegRec) Then
                        auxempfil = True
                        Exit Do
                    End If
                    vtRegRec(CInt(rsFil.Fields("FilNroFilial").Value)) = Val(AuxRegRec)
                End If

                If opSitEst(3).Value Then
                    If AuxSitEst <> "O" And AuxSitEst <> "R" And AuxSitEst <> "E" And AuxSitEst <> "N" Then    ' Crítica
                        auxempest = True
                        Exit Do
                    End If
                    ' "E" is stored as "R", so the array holds only O, R or N.
                    If AuxSitEst = "E" Then AuxSitEst = "R"
                    vtSitEst(CInt(rsFil.Fields("FilNroFilial").Value)) = AuxSitEst
                End If
            End If

            ' Reset so a branch whose rows lack one of the two sequences does not inherit the
            ' previous branch's value.
            AuxRegRec = ""
            AuxSitEst = ""

            rsFil.MoveNext()
            VB6Methods.DoEvents6()
        Loop

        If (auxempfil = True) Or (auxempest = True) Then
            If auxempfil = True Then
                iCrErrMsgRet = oErr.CR_Msg(295, 64, "DIRF")
            End If
            If auxempest = True Then
                iCrErrMsgRet = oErr.CR_Msg(296, 64, "DIRF")
            End If
            fPesqPrDirfFil = True
        End If

Final:
        If Not rsMaxNroFil Is Nothing Then
            rsMaxNroFil.Close()
        End If
        rsMaxNroFil = Nothing
        If Not rsFil Is Nothing Then
            rsFil.Close()
        End If
        rsFil = Nothing
        If Not rsParamFil Is Nothing Then
            rsParamFil.Close()
        End If
        rsParamFil = Nothing
        Exit Function

TrataErro:
        iCrErrMsgFatal = oErr.CR_TrataErros(Err().Number, Err.Description, 0, "PesquisaParâmFilial")
        Select Case iCrErrMsgFatal
            Case 4  ' Reiniciar
                Resume
            Case 5  ' Continuar
                Resume Next
        End Select
        fPesqPrDirfFil = True
        Resume Final

    End Function

    ''' <summary>
    ''' Index 0 clears and disables the event date; indexes 1 to 3 enable it and keep whatever was
    ''' typed.
    ''' </summary>
    Private Sub opSitDecl_Click(ByRef Index As Short)
        If Index = 0 Then
            txeDataEvento.Text = ""
            txeDataEvento.Enabled = False
        ElseIf Index = 1 Then
            txeDataEvento.Enabled = True
        ElseIf Index = 2 Then
            txeDataEvento.Enabled = True
        ElseIf Index = 3 Then
            txeDataEvento.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' For picklist index 4 (group code), a cleared selection resets vrCodGrupo to 0 and the
    ''' description; a chosen one stores Retorno1 as the code, Retorno2 as its name and selects
    ''' opGrupo(1).
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        If Status = False Then
            Select Case Indice
                Case 4
                    vrCodGrupo = 0
                    txDenomGrupo.Text = ""
            End Select
        Else
            Select Case Indice
                Case 4  ''Código Grupo
                    vrCodGrupo = CShort(Val(PL1.Retorno1))
                    txDenomGrupo.Text = PL1.Retorno2
                    opGrupo(1).Value = True  'e seleciona a opção indicanto que Grupo está selecionado
            End Select
        End If
        MousePointer = VBRUN.MousePointerConstants.vbDefault 'Cursor padrão
    End Sub

    ''' <summary>
    ''' Picklist errors go through the shared handler with style 16, and the cursor is restored in
    ''' case it was left busy.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        Call oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    ''' <summary>
    ''' The "####" mask limits entry to four digits while the box has focus.
    ''' </summary>
    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        txeAnoRef.Mask = "####"
    End Sub

    ''' <summary>
    ''' The reference year yields the whole calendar year: "2007" gives dtInicio "01/01/2007" and
    ''' DtFinal "31/12/2007"; an empty box clears both.
    ''' </summary>
    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
        If CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            dtInicio = "01/01/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If

    End Sub

    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
        txeCPF.Mask = CPFMask
        txeCPF.Format = ""
    End Sub

    ''' <summary>
    ''' On Enter the CPF must have 11 characters and pass CR_fCalcDgCPF; otherwise message 275 is
    ''' shown and focus returns to the box. Other keys do nothing here.
    ''' </summary>
    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
        Dim sCPF As String = ""
        If KeyCode = System.Windows.Forms.Keys.Return Then
            sCPF = CRBiblioteca.GetTextBoxValue(txeCPF)
            If Len(sCPF) = 11 Then
                If Not oLib.CR_fCalcDgCPF(sCPF) Then
                    Call oErr.CR_Msg(275, 64, "Crítica")
                    txeCPF.SetFocus()
                End If
            Else
                Call oErr.CR_Msg(275, 64, "Crítica")
                txeCPF.SetFocus()
            End If
        End If
    End Sub

    Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
        txeCpfRespEst.Mask = CPFMask
        txeCpfRespEst.Format = ""
    End Sub

    ''' <summary>
    ''' Same Enter-key CPF check as txeCPF, applied to the responsible person's CPF.
    ''' </summary>
    Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
        Dim sCPF As String = ""
        If KeyCode = System.Windows.Forms.Keys.Return Then
            sCPF = CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
            If Len(sCPF) = 11 Then
                If Not oLib.CR_fCalcDgCPF(sCPF) Then
                    Call oErr.CR_Msg(275, 64, "Crítica")
                    txeCpfRespEst.SetFocus()
                End If
            Else
                Call oErr.CR_Msg(275, 64, "Crítica")
                txeCpfRespEst.SetFocus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) rejects non-numeric text with message 24 and keeps focus; numeric text is
    ''' reformatted to two decimals, e.g. 1234.5 becomes "1,234.50" where the locale groups with
    ''' commas.
    ''' </summary>
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        If KeyAscii = 13 Then
            If Not IsNumeric(txVal.Text) Then
                Call oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
                Exit Sub
            End If
            txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box applies the same formatting without a message; non-numeric text is left as
    ''' typed.
    ''' </summary>
    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        If VB6Methods.IsNumeric6(txVal.Text) Then
            txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub
End Class
