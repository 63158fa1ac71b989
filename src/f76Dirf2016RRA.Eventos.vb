' Holds a branch-parameter lookup and the event handlers for this form. fPesqPrDirfFil reads every
' branch of the selected company, or of all companies in tbEmpUnif when unified processing is
' checked. It fills vtRegRec and vtSitEst, indexed by branch number, from branch parameters 14 and
' 15. The other handlers enable or clear the event date, take a group picked in PL1, turn the
' reference year into first-day and last-day strings, check CPF entries on Enter, and format
' amount boxes with two decimals. Validation failures show numbered messages through
' CR77Lib.oErr.CR_Msg and return focus to the box that failed.
Partial Friend Class f76Dirf2016RRA
	Inherits VBLibrary.VB6Form
	
	'**********************************************************************************
	' Objetivo..........: Pesquisa parâmetros gerais de uma filial
	'**********************************************************************************
    Private Function fPesqPrDirfFil() As Short
        Dim oRs, oRsPrmFil As ADODB.Recordset
        ' ind and indSit are Short flags, so True stores -1 and False stores 0, and the later "=
        ' True" tests compare with -1.
        Dim Cont, Cont1, wErro, ind, indSit As Short
        Dim vrRegRec, vrSitEst As String
        On Error GoTo TrataErro

        ' The function returns 0 on success. Every failure path assigns True, which becomes -1 as
        ' a Short, so callers should test for nonzero.
        ind = 0
        indSit = 0
        vrRegRec = ""
        vrSitEst = ""
        fPesqPrDirfFil = 0

        'Dimensiona os vetores RegRec e SitEst
        Sql = "SELECT Max(filNroFilial) AS M"
        ' The highest branch number sizes both arrays, so branch numbers index them directly. With
        ' companies A and B unified, the filter reads (filCodEmpresa = 'A' OR filCodEmpresa = 'B'
        ' ).
        Sql = Sql & " FROM FILIAL WHERE"
        If CBool(chkProcUnif.Value) = False Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            ' The unified list is read from index 1 to its upper bound, so element 0 of tbEmpUnif
            ' is not used. Single quotes are doubled to keep each code inside its SQL literal.
            Cont1 = VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For Cont = 1 To Cont1
                If Cont = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(Cont), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(Cont), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        ' If there are no rows or the maximum is null, message 149 is shown and the function fails
        ' before either array is sized.
        If Not oRs.EOF AndAlso Not IsDBNull(oRs.Fields("M").Value) Then
            ReDim vtRegRec(oRs.Fields("M").Value)
            ReDim vtSitEst(oRs.Fields("M").Value)
        Else
            wErro = CR77Lib.oErr.CR_Msg(149, 16, "Crítica")
            fPesqPrDirfFil = True
            GoTo FIM_Renamed
        End If

        'Lê todas as filiais
        Sql = "SELECT *"
        ' Uses the same filter as the sizing query but returns whole rows, ordered by company and
        ' then branch. When companies are unified, equal branch numbers share one array slot, and
        ' the later company overwrites it.
        Sql = Sql & " FROM FILIAL WHERE"
        If CBool(chkProcUnif.Value) = False Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            Cont1 = VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For Cont = 1 To Cont1
                If Cont = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(Cont), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(Cont), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        Do While oRs.EOF = False
            'Abre recordset com os parâmetros da filial
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(CStr(oRs.Fields("filCodEmpresa").Value), "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & oRs.Fields("FilNroFilial").Value
            ' Fetches only parameter sequences 14 (read into vrRegRec) and 15 (read into vrSitEst)
            ' for this branch.
            Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"

            ' Closes the previous branch's parameter recordset before replacing it.
            If Not oRsPrmFil Is Nothing AndAlso oRsPrmFil.State <> ADODB.ObjectStateEnum.adStateClosed Then oRsPrmFil.Close()
            oRsPrmFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

            ' A missing parameter is fatal only when the option that needs it is selected:
            ' opRegRec(1) shows message 295 and opSitEst(3) shows 296. Otherwise the jump to
            ' PROXIMO lands on the inner Loop, whose EOF test ends it.
            If oRsPrmFil.EOF = True Then
                If opRegRec(1).Value = True Then
                    wErro = CR77Lib.oErr.CR_Msg(295, 64, "DIRF  " & "Empresa: " & oRs.Fields("filCodEmpresa").Value & " Filial: " & oRs.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = True
                    ' Clearing the flags keeps the summary after the loop from showing a second
                    ' message.
                    ind = False
                    indSit = False
                    Exit Do
                ElseIf opSitEst(3).Value = True Then
                    wErro = CR77Lib.oErr.CR_Msg(296, 64, "DIRF  " & "Empresa: " & oRs.Fields("filCodEmpresa").Value & " Filial: " & oRs.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = True
                    ind = False
                    indSit = False
                    Exit Do
                Else
                    GoTo PROXIMO
                End If
            End If

            Do While oRsPrmFil.EOF = False
                ' If a sequence appears in more than one row, the last row read wins.
                Select Case oRsPrmFil.Fields("parFilNroSequencial").Value
                    Case 14 : vrRegRec = Trim(oRsPrmFil.Fields("parFilConteudoParam").Value)
                    Case 15 : vrSitEst = Trim(oRsPrmFil.Fields("parFilConteudoParam").Value)
                End Select

                oRsPrmFil.MoveNext()
                VBLibrary.VB6Methods.DoEvents6()
PROXIMO:
            Loop

            ' A blank or non-numeric parameter 14 stops the scan. For example, "3" stores 3 in
            ' vtRegRec at this branch's number.
            If opRegRec(1).Value = True Then
                If vrRegRec = "" Or VBLibrary.VB6Methods.IsNumeric6(vrRegRec) = False Then
                    ind = True
                    Exit Do
                End If
                vtRegRec(oRs.Fields("FilNroFilial").Value) = Val(vrRegRec)
            End If
            If opSitEst(3).Value = True Then
                ' Only O, R, E and N are accepted. E is stored as R, so vtSitEst never holds E.
                If vrSitEst <> "O" And vrSitEst <> "R" And vrSitEst <> "E" And vrSitEst <> "N" Then
                    indSit = True
                    Exit Do
                End If
                If vrSitEst = "E" Then
                    vtSitEst(oRs.Fields("FilNroFilial").Value) = "R"
                Else
                    vtSitEst(oRs.Fields("FilNroFilial").Value) = vrSitEst
                End If
            End If
            ' Resets the values so a branch without parameters cannot inherit the previous
            ' branch's values.
            vrRegRec = ""
            vrSitEst = ""
            oRs.MoveNext()
            VBLibrary.VB6Methods.DoEvents6()
        Loop

        ' Messages for failures flagged inside the loop are shown here, without the company and
        ' branch detail.
        If ind = True Or indSit = True Then
            If ind = True Then
                wErro = CR77Lib.oErr.CR_Msg(295, 64, "DIRF")
            End If
            If indSit = True Then
                wErro = CR77Lib.oErr.CR_Msg(296, 64, "DIRF")
            End If
            fPesqPrDirfFil = True
        End If

FIM_Renamed:
        ' Cleanup runs on every exit path, including the one from the error handler.
        oRs = Nothing
        If Not oRsPrmFil Is Nothing AndAlso oRsPrmFil.State <> ADODB.ObjectStateEnum.adStateClosed Then oRsPrmFil.Close()
        oRsPrmFil = Nothing
        Exit Function

TrataErro:
        ' A handler result of 4 retries the failing statement and 5 skips it. Any other result
        ' marks failure and goes to cleanup.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmFilial")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrDirfFil = True
        Resume FIM_Renamed
    End Function
	
	Private Sub opSitDecl_Click(ByRef Index As Short)
		' Index 0 clears and disables the event date. Indexes 1 to 3 only enable it, keeping any
		' date already typed.
		Select Case Index
			Case 0
				txeDataEvento.Text = ""
				txeDataEvento.Enabled = False
			Case 1
				txeDataEvento.Enabled = True
			Case 2
				txeDataEvento.Enabled = True
			Case 3
				txeDataEvento.Enabled = True
		End Select
	End Sub
	
    ''' <summary>
    ''' Only picklist index 4 is handled. With Status False the group code and description are
    ''' reset. With Status True, Retorno1 becomes the code via Val, Retorno2 the description, and
    ''' opGrupo(1) is selected. The mouse pointer is restored for every index.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        If Not Status Then
            If Indice = 4 Then
                vrCodGrupo = 0
                txDenomGrupo.Text = ""
            End If
        Else
            Select Case Indice
                Case 4
                    vrCodGrupo = Val(PL1.Retorno1)
                    txDenomGrupo.Text = PL1.Retorno2
                    opGrupo(1).Value = True
            End Select
        End If
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub
	
    ''' <summary>
    ''' Reports the picklist error with style 16 and restores the pointer, as PL1_Change does.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub
	
	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        ' Applies a four-digit mask while the year is being edited.
        txeAnoRef.Mask = "####"
	End Sub
	
	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
		' For year 2016 this gives dtInicio "01/01/2016" and DtFinal "31/12/2016". An empty year
		' clears both.
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
			dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			dtInicio = VBLibrary.VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
			DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			DtFinal = VBLibrary.VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
		Else
			dtInicio = ""
			DtFinal = ""
		End If
	End Sub
	
	Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
		txeCPF.Mask = CPFMask
		txeCPF.Format = ""
	End Sub
	
    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
        Dim Cpf As String = ""
        ' On Enter, only an 11-character value that CR_fCalcDgCPF accepts passes. Anything else
        ' shows message 275 and keeps focus here.
        If KeyCode = System.Windows.Forms.Keys.Return Then
            Cpf = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
            If VBLibrary.VB6Methods.Len6(Cpf) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(Cpf) Then
                    CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            Else
                CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                txeCPF.SetFocus()
            End If
        End If
    End Sub
	
	Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
		txeCpfRespEst.Mask = CPFMask
		txeCpfRespEst.Format = ""
	End Sub
	
    ''' <summary>
    ''' Performs the same Enter check as txeCPF_KeyDown, for the responsible person's CPF.
    ''' </summary>
    Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
        Dim Cpf As String = ""
        If KeyCode = System.Windows.Forms.Keys.Return Then
            Cpf = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
            If VBLibrary.VB6Methods.Len6(Cpf) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(Cpf) Then
                    CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            Else
                CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                txeCpfRespEst.SetFocus()
            End If
        End If
    End Sub
	
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        ' On Enter, a numeric amount gets grouping and two decimals; for example, 1234.5 becomes
        ' 1,234.50 with comma grouping. Non-numeric text shows message 24 and keeps focus.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
                txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
            Else
                CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box applies the same format, but non-numeric text is left unchanged without a
    ''' message.
    ''' </summary>
    Private Sub txVal_LostFocus() Handles txVal.LostFocus
		If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
			txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If
	End Sub
	
    ''' <summary>
    ''' Handles Enter the same way as txVal_KeyPress, for the annual minimum.
    ''' </summary>
    Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If VBLibrary.VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
                txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
            Else
                CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
                txValAnualMinimo.SetFocus()
            End If
        End If
    End Sub
	
    ''' <summary>
    ''' Formats silently on leaving, the same way as txVal_LostFocus.
    ''' </summary>
    Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
		If VBLibrary.VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
			txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
		End If
	End Sub
End Class
