' Code-behind for a form that loads per-branch settings and checks input fields. fPesqPrDirfFil
' builds two arrays indexed by branch number: vtRegRec and vtSitEst. It fills them from
' PARAMETRO_FILIAL rows with sequence 14 or 15, for either the single company sCodEmp or every
' company in tbEmpUnif, depending on chkProcUnif. The setting for each array is read only when its
' option button (opRegRec(1) or opSitEst(3)) is selected. The remaining handlers set masks, check
' CPF entries on Enter, format money fields, turn the year field into dtInicio/DtFinal, and take
' the chosen group from picklist PL1.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class f76Dirf2017RRA
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' The function is declared Short, so assigning True stores -1 and False stores 0. Callers
	''' therefore get 0 on success and -1 when processing was aborted, a message was shown, or an
	''' error was handled.
	''' </summary>
	Private Function fPesqPrDirfFil() As Short
		
		Dim I As Short
		Dim codErro As Short
		Dim iRes1 As Short
		Dim iRes2 As Short
        Dim rsTMP As Recordset
        Dim rsParamFil As Recordset

		Dim ParamRegRec As String
		Dim ParamSitEst As String
		

		On Error GoTo PesquisaParâmFilial_Erro

		iRes2 = 0
		iRes1 = 0
		ParamRegRec = ""
		ParamSitEst = ""
		fPesqPrDirfFil = False
		
		' The arrays are indexed directly by filNroFilial, so they are sized by the highest branch
		' number. For example, branches 1, 3 and 7 give M = 7 and arrays with slots 0 to 7, and
		' slots with no branch keep their default value.
		Sql = "SELECT Max(filNroFilial) AS M"
		Sql = Sql & " FROM FILIAL WHERE"
        If Me.chkProcUnif.Value = 0 Then
            Sql = Sql & "  filCodEmpresa = '" & VB.Replace(Me.sCodEmp, "'", "''") & "'"
        Else
            ' Builds "(filCodEmpresa = 'A' OR filCodEmpresa = 'B' )" from element 1 onward.
            ' Apostrophes are doubled so a company code stays a literal.
            For I = 1 To VBLibrary.VB6ArrayMethods.UBound6(Me.tbEmpUnif, 1)
                If I = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & VB.Replace(Me.tbEmpUnif(I), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & VB.Replace(Me.tbEmpUnif(I), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        rsTMP = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

		With rsTMP
			' If no branch exists, or the maximum is NULL, message 149 is shown and the function
			' returns -1 before anything is sized.
			If Not .EOF AndAlso Not IsDBNull(.Fields("M").Value) Then
				ReDim Me.vtRegRec(.Fields("M").Value)
				ReDim Me.vtSitEst(.Fields("M").Value)
			Else
				codErro = CR77Lib.oErr.CR_Msg(149, 16, "Crítica")
				fPesqPrDirfFil = True
				GoTo PesquisaParâmFilial_Fim
			End If
		End With

		' Same company filter as above, now fetching every branch ordered by company and then
		' branch number.
		Sql = "SELECT *"
		Sql = Sql & " FROM FILIAL WHERE"
        If Me.chkProcUnif.Value = 0 Then
            Sql = Sql & "  filCodEmpresa = '" & VB.Replace(Me.sCodEmp, "'", "''") & "'"
        Else
            For I = 1 To VBLibrary.VB6ArrayMethods.UBound6(Me.tbEmpUnif, 1)
                If I = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & VB.Replace(Me.tbEmpUnif(I), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & VB.Replace(Me.tbEmpUnif(I), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
		Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
        rsTMP.Close()
        rsTMP = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

		Do While Not rsTMP.EOF
			Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & VB.Replace(rsTMP.Fields("filCodEmpresa").Value & "", "'", "''") & "'"
			Sql = Sql & " AND parFilNroFilial = " & rsTMP.Fields("FilNroFilial").Value
			Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
            ' Closes the previous branch's recordset before the handle is reused.
            If rsParamFil IsNot Nothing AndAlso rsParamFil.State <> ObjectStateEnum.adStateClosed Then rsParamFil.Close()
            rsParamFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
			
			' A branch with no rows aborts the run only when one of the two options is selected.
			' Otherwise the code jumps past the validation to the next branch. The two holder
			' strings are still empty at that point, because they were cleared at the end of the
			' previous pass.
			If rsParamFil.EOF Then
				If Me.opRegRec(1).Value Then
                    ' This message names the company and branch, and iRes1 and iRes2 are zeroed so
                    ' the generic message after the loop does not also appear.
                    codErro = CR77Lib.oErr.CR_Msg(295, 64, "DIRF  Empresa: " & rsTMP.Fields("filCodEmpresa").Value & " Filial: " & rsTMP.Fields("FilNroFilial").Value)
					fPesqPrDirfFil = True
					iRes1 = 0
					iRes2 = 0
					Exit Do
				ElseIf Me.opSitEst(3).Value Then 
                    codErro = CR77Lib.oErr.CR_Msg(296, 64, "DIRF  Empresa: " & rsTMP.Fields("filCodEmpresa").Value & " Filial: " & rsTMP.Fields("FilNroFilial").Value)
					fPesqPrDirfFil = True
					iRes1 = 0
					iRes2 = 0
					Exit Do
				Else
					GoTo PesquisaParâmFilial_ProximoReg
				End If
			Else
				' If several rows share a sequence number, the last one read wins.
				Do While Not rsParamFil.EOF
					Select Case rsParamFil.Fields("parFilNroSequencial").Value
						Case 14
							ParamRegRec = VB.Trim(rsParamFil.Fields("parFilConteudoParam").Value)
						Case 15
							ParamSitEst = VB.Trim(rsParamFil.Fields("parFilConteudoParam").Value)
					End Select
					rsParamFil.MoveNext()
					VBLibrary.VB6Methods.DoEvents6()
				Loop 
			End If
			
			If Me.opRegRec(1).Value Then
                ' An empty or non-numeric sequence-14 value sets iRes1 and stops the loop. Message
                ' 295 is shown once, after the loop.
                If ParamRegRec = "" Or Not VBLibrary.VB6Methods.IsNumeric6(ParamRegRec) Then
                    iRes1 = -1
                    Exit Do
                Else
                    Me.vtRegRec(rsTMP.Fields("FilNroFilial").Value) = Val(ParamRegRec)
                End If
			End If
			
			If Me.opSitEst(3).Value Then
                ' Only O, R, E and N are accepted, and E is stored as R. For example, "E" for
                ' branch 5 gives vtSitEst(5) = "R".
                If ParamSitEst <> "O" And ParamSitEst <> "R" And ParamSitEst <> "E" And ParamSitEst <> "N" Then
                    iRes2 = -1
                    Exit Do
                Else
                    If ParamSitEst = "E" Then
                        Me.vtSitEst(rsTMP.Fields("FilNroFilial").Value) = "R"
                    Else
                        Me.vtSitEst(rsTMP.Fields("FilNroFilial").Value) = ParamSitEst
                    End If
                End If
			End If
			
			' Reset so a branch that has only one of the two sequences does not inherit the other
			' value from the previous branch.
			ParamRegRec = ""
			ParamSitEst = ""
PesquisaParâmFilial_ProximoReg: 
			
			' DoEvents6 lets the form repaint during long branch lists.
			rsTMP.MoveNext()
            VBLibrary.VB6Methods.DoEvents6()
		Loop 
		
		If iRes1 = -1 Or iRes2 = -1 Then
			If iRes1 = -1 Then
                codErro = CR77Lib.oErr.CR_Msg(295, 64, "DIRF")
            End If

            If iRes2 = -1 Then
                codErro = CR77Lib.oErr.CR_Msg(296, 64, "DIRF")
            End If
            fPesqPrDirfFil = True
		End If
		
' Every exit path reaches this point: success, early abort, and the error handler. Recordsets
' still open are closed here.
PesquisaParâmFilial_Fim: 
		
        If rsTMP IsNot Nothing AndAlso rsTMP.State <> ObjectStateEnum.adStateClosed Then rsTMP.Close()
        If rsParamFil IsNot Nothing AndAlso rsParamFil.State <> ObjectStateEnum.adStateClosed Then rsParamFil.Close()
        rsTMP = Nothing
        rsParamFil = Nothing
		
		Exit Function
		
PesquisaParâmFilial_Erro: 
		
        ' A result of 4 retries the failing statement and 5 continues after it. Any other result
        ' ends the function with -1 through the cleanup.
        codErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmFilial")
        If codErro = 4 Then
            Resume
        ElseIf codErro = 5 Then 
            Resume Next
        End If
		
		fPesqPrDirfFil = True
		Resume PesquisaParâmFilial_Fim
	End Function
	
	''' <summary>
	''' Option 0 clears and disables the event date, and options 1 to 3 enable it without clearing
	''' it.
	''' </summary>
	Private Sub opSitDecl_Click(ByRef index As Short)
		Select Case index
			Case 0
                Me.txeDataEvento.Text = ""
                Me.txeDataEvento.Enabled = False
			Case 1
                Me.txeDataEvento.Enabled = True
			Case 2
                Me.txeDataEvento.Enabled = True
			Case 3
                Me.txeDataEvento.Enabled = True
		End Select
	End Sub
	
	''' <summary>
	''' Only picklist index 4 is handled. A selection stores the code from Retorno1 and the name
	''' from Retorno2, then selects opGrupo(1). A cancel clears both. The cursor is reset in every
	''' case.
	''' </summary>
	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
		If Status Then
			Select Case Indice
				Case 4
                    Me.vrCodGrupo = Val(PL1.Retorno1)
                    Me.txDenomGrupo.Text = PL1.Retorno2
                    Me.opGrupo(1).Value = True
			End Select
		Else
			If Indice = 4 Then
                Me.vrCodGrupo = 0
                Me.txDenomGrupo.Text = ""
			End If
		End If
		
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	''' <summary>
	''' Picklist errors go to the shared handler with style 16, and its return value is not used.
	''' </summary>
	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		Dim ret As Short
        ret = CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub	

	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        Me.txeAnoRef.Mask = "####"
	End Sub
	
	''' <summary>
	''' Builds the first and last day of the entered year, so 2017 gives "01/01/2017" and
	''' "31/12/2017". An empty field clears both variables.
	''' </summary>
	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
        If CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeAnoRef) <> "" Then
            dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeAnoRef)
            dtInicio = VBLibrary.VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeAnoRef)
            DtFinal = VBLibrary.VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If
	End Sub
	
	''' <summary>
	''' The CPF mask is applied only while the field has focus, and the display format is cleared so
	''' the raw digits show.
	''' </summary>
	Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
        Me.txeCPF.Mask = Me.CPFMask
        Me.txeCPF.Format = ""
	End Sub
	
	Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
		Dim CPF As String
		CPF = ""
		
		' Only Enter triggers the check. The value must be 11 characters long and pass
		' CR_fCalcDgCPF; otherwise message 275 appears and focus returns to the field.
		If KeyCode = System.Windows.Forms.Keys.Return Then
            CPF = CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCPF)
            If VBLibrary.VB6Methods.Len6(CPF) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(CPF) Then
                    CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                    Me.txeCPF.SetFocus()
                End If
            Else
                CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                Me.txeCPF.SetFocus()
            End If
		End If
	End Sub
	
	Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
        Me.txeCpfRespEst.Mask = Me.CPFMask
        Me.txeCpfRespEst.Format = ""
	End Sub
	
	''' <summary>
	''' Applies the same 11-character and check-digit rules as txeCPF_KeyDown.
	''' </summary>
	Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
		Dim CPF As String
		CPF = ""
		
		If KeyCode = System.Windows.Forms.Keys.Return Then
            CPF = CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCpfRespEst)
            If VBLibrary.VB6Methods.Len6(CPF) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(CPF) Then
                    CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                    Me.txeCpfRespEst.SetFocus()
                End If
            Else
                CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                Me.txeCpfRespEst.SetFocus()
            End If
		End If
	End Sub
	
	Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        ' KeyAscii 13 is Enter. Non-numeric text raises message 24 and keeps focus; numeric text
        ' is reformatted with grouping and two decimals, so 1234.5 becomes 1,234.50 under
        ' period-decimal settings.
        If KeyAscii = 13 Then
            If Not VBLibrary.VB6Methods.IsNumeric6(Me.txVal.Text) Then
                CR77Lib.oErr.CR_Msg(24, vbCritical, "Crítica")
                Me.txVal.SetFocus()
            Else
                Me.txVal.Text = VBLibrary.VB6Methods.Format6(Me.txVal.Text, "#,##0.00", 0, 0)
            End If
        End If
	End Sub
	
	Private Sub txVal_LostFocus() Handles txVal.LostFocus
        ' On leaving the field, numeric text is reformatted silently and non-numeric text is left
        ' as typed.
        If VBLibrary.VB6Methods.IsNumeric6(Me.txVal.Text) Then
            Me.txVal.Text = VBLibrary.VB6Methods.Format6(Me.txVal.Text, "#,##0.00", 0, 0)
        End If
	End Sub
	
	''' <summary>
	''' Uses the same Enter validation and formatting as txVal.
	''' </summary>
	Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
        If KeyAscii = 13 Then
            If Not VBLibrary.VB6Methods.IsNumeric6(Me.txValAnualMinimo.Text) Then
                CR77Lib.oErr.CR_Msg(24, vbCritical, "Crítica")
                Me.txValAnualMinimo.SetFocus()
            Else
                Me.txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(Me.txValAnualMinimo.Text, "#,##0.00", 0, 0)
            End If
        End If
	End Sub
	
	Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
        If VBLibrary.VB6Methods.IsNumeric6(Me.txValAnualMinimo.Text) Then
            Me.txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(Me.txValAnualMinimo.Text, "#,##0.00", 0, 0)
        End If
	End Sub
End Class
