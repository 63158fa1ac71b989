' Rows from the dsethea recordset are grouped by branch, retention code and beneficiary
' identifier. fGrvDirfExt adds each row's monthly amounts from vtDirf into the group accumulator
' vtDirfGlo. When the key changes, or on a flush call, it normalises the group, totals it, applies
' minimum-value rules, may call fGravaRegDirf, and then starts a new group from the current row.
' The previous-group keys (filialAnt, codRetAnt, identifAnt) and both arrays are form-level state
' that persists between calls, so rows must arrive ordered by that key. The form load hooks oDrf
' and oDrfOcor to the login connection, and fPesqCgcCompl looks up a branch's CGC or CPF,
' optionally across the unified company list.
Option Strict Off
Option Explicit On

Imports VBLibrary
Imports System
Imports System.Management

Partial Friend Class f76Dirf2012ES
	Inherits VBLibrary.VB6Form

	' DECLARACAO DAS VARIAVEIS LOCAIS

	Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		' Returns 0 when the row is merged or the group is handled, and -1 when fGravaRegDirf
		' fails or an unrecovered error occurs. pPtGrv = 0 is a normal row; any other value skips
		' the key comparison and forces the pending group to be evaluated.
		On Error GoTo Trata_Erro

		Dim i, j As Short
		Dim l_Registro As Short

		If pPtGrv = 0 Then
			If (opRegRec(0).Value) Then
				' When opRegRec(0) is not selected, the branch number is remapped through
				' vtRegRec, so grouping uses the mapped value.
				filialAtu = dsethea.Fields("behNroFilial").Value
			Else
				filialAtu = vtRegRec(CInt(dsethea.Fields("behNroFilial").Value))
			End If
			If pTpPess = 1 Then
				If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
					identifAtu = ""
				Else
					'UPGRADE_WARNING: Couldn't resolve default property of object dsethea!behCPF.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					identifAtu = dsethea.Fields("behCPF").Value
				End If
			Else
				If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
					identifAtu = ""
				Else
					'UPGRADE_WARNING: Couldn't resolve default property of object dsethea!behCGC.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					identifAtu = dsethea.Fields("behCGC").Value
				End If
			End If

			' Same branch, retention code and identifier as the pending group means the row only
			' accumulates; nothing is written and the keys stay unchanged.
			If filialAtu = filialAnt Then
				'UPGRADE_WARNING: Couldn't resolve default property of object dsethea!behCodRetencao.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
					If identifAtu = identifAnt Then
						For i = 1 To 13
							For j = 1 To 7
								vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
							Next j
							For j = 21 To 30
								vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
							Next j
							' Column 4 is first summed, then replaced by the current row's value
							' when that value is positive, so it holds the latest positive amount.
							' For example, an accumulated 100 and a current 150 give 150, not 250.
							If vtDirf(i, 4) > 0 Then vtDirfGlo(i, 4) = vtDirf(i, 4)
							vtDirf(i, 4) = 0
							vtDirf(i, 1) = 0
							vtDirf(i, 2) = 0
							vtDirf(i, 3) = 0
							vtDirf(i, 4) = 0
							vtDirf(i, 5) = 0 : vtDirf(i, 6) = 0
							vtDirf(i, 7) = 0

							vtDirf(i, 21) = 0
							vtDirf(i, 22) = 0
							vtDirf(i, 23) = 0
							vtDirf(i, 24) = 0
							vtDirf(i, 25) = 0
							vtDirf(i, 26) = 0
							vtDirf(i, 27) = 0
							vtDirf(i, 28) = 0
							vtDirf(i, 29) = 0
							vtDirf(i, 30) = 0
						Next i

						' These per-row totals are cleared on every path that consumes vtDirf.
						RendSal = 0
						RendFer = 0
						RendPL = 0
						fGrvDirfExt = 0
						Exit Function
					End If
				End If
			End If
		End If

		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		'----------------------------------------------------------------------
		' TRECHO ACRESCENTADO OBEDECENDO AO MZ-7014
		If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
			' For CST0041 and CST0057, each column is clamped at zero independently.
			For i = 1 To 13
				'autonomos(sr,mr,re,dpd.dh)
				If vtDirfGlo(i, 1) < 0 Then vtDirfGlo(i, 1) = 0
				If vtDirfGlo(i, 2) < 0 Then vtDirfGlo(i, 2) = 0
				If vtDirfGlo(i, 3) < 0 Then vtDirfGlo(i, 3) = 0
				If vtDirfGlo(i, 4) < 0 Then vtDirfGlo(i, 4) = 0
				If vtDirfGlo(i, 5) < 0 Then vtDirfGlo(i, 5) = 0
				If vtDirfGlo(i, 6) < 0 Then vtDirfGlo(i, 6) = 0
				If vtDirfGlo(i, 7) < 0 Then vtDirfGlo(i, 7) = 0
				'pessoas juridicas (RTrib,Ir.Ret,Comp)
				If vtDirfGlo(i, 11) < 0 Then vtDirfGlo(i, 11) = 0
				If vtDirfGlo(i, 14) < 0 Then vtDirfGlo(i, 14) = 0
				If vtDirfGlo(i, 16) < 0 Then vtDirfGlo(i, 16) = 0
				If vtDirfGlo(i, 21) < 0 Then vtDirfGlo(i, 21) = 0
				If vtDirfGlo(i, 22) < 0 Then vtDirfGlo(i, 22) = 0
				If vtDirfGlo(i, 23) < 0 Then vtDirfGlo(i, 23) = 0
				If vtDirfGlo(i, 24) < 0 Then vtDirfGlo(i, 24) = 0
				If vtDirfGlo(i, 25) < 0 Then vtDirfGlo(i, 25) = 0
				If vtDirfGlo(i, 26) < 0 Then vtDirfGlo(i, 26) = 0
				If vtDirfGlo(i, 27) < 0 Then vtDirfGlo(i, 27) = 0
				If vtDirfGlo(i, 28) < 0 Then vtDirfGlo(i, 28) = 0
				If vtDirfGlo(i, 29) < 0 Then vtDirfGlo(i, 29) = 0
				If vtDirfGlo(i, 30) < 0 Then vtDirfGlo(i, 30) = 0
			Next i
		Else
			' For other customers, a non-positive column 1 zeroes the whole 1–7 block for that
			' month. Columns 11, 14 and 16 are zeroed only when column 11 is also non-positive.
			' Columns 21–30 are always clamped individually.
			For i = 1 To 13
				If vtDirfGlo(i, 1) <= 0 Then
					vtDirfGlo(i, 1) = 0
					vtDirfGlo(i, 2) = 0
					vtDirfGlo(i, 3) = 0
					vtDirfGlo(i, 4) = 0
					vtDirfGlo(i, 5) = 0
					vtDirfGlo(i, 6) = 0
					vtDirfGlo(i, 7) = 0
					If vtDirfGlo(i, 11) <= 0 Then
						vtDirfGlo(i, 11) = 0
						vtDirfGlo(i, 14) = 0
						vtDirfGlo(i, 16) = 0
					End If
				End If
				If vtDirfGlo(i, 21) < 0 Then vtDirfGlo(i, 21) = 0
				If vtDirfGlo(i, 22) < 0 Then vtDirfGlo(i, 22) = 0
				If vtDirfGlo(i, 23) < 0 Then vtDirfGlo(i, 23) = 0
				If vtDirfGlo(i, 24) < 0 Then vtDirfGlo(i, 24) = 0
				If vtDirfGlo(i, 25) < 0 Then vtDirfGlo(i, 25) = 0
				If vtDirfGlo(i, 26) < 0 Then vtDirfGlo(i, 26) = 0
				If vtDirfGlo(i, 27) < 0 Then vtDirfGlo(i, 27) = 0
				If vtDirfGlo(i, 28) < 0 Then vtDirfGlo(i, 28) = 0
				If vtDirfGlo(i, 29) < 0 Then vtDirfGlo(i, 29) = 0
				If vtDirfGlo(i, 30) < 0 Then vtDirfGlo(i, 30) = 0
			Next i
		End If

		' TOTALIZADORES DIRF POR TP.PESSOA => 14
		For i = 1 To 13
			' Row 14 receives annual totals of columns 1–7 and 21–30 only. It starts from zero
			' because the whole array is cleared at each group restart.
			For j = 1 To 7
				vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(i, j)
			Next j
			vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(i, 21)
			vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(i, 22)
			vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(i, 23)
			vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(i, 24)
			vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(i, 25)
			vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(i, 26)
			vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(i, 27)
			vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(i, 28)
			vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(i, 29)
			vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(i, 30)
		Next i

		' TRATAMENTO DO VALOR ANUAL MINIMO P/ DIRF
		If vtDirfGlo(14, 22) < 3 * CDbl(txValAnualMinimo.Text) Then
			For j = 1 To 14
				vtDirfGlo(j, 22) = 0
			Next j
		End If
		If vtDirfGlo(14, 26) < 3 * CDbl(txValAnualMinimo.Text) Then
			For j = 1 To 14
				vtDirfGlo(j, 26) = 0
			Next j
		End If
		If vtDirfGlo(14, 27) < 3 * CDbl(txValAnualMinimo.Text) Then
			For j = 1 To 14
				vtDirfGlo(j, 27) = 0
			Next j
		End If
		If vtDirfGlo(14, 28) < 3 * CDbl(txValAnualMinimo.Text) Then
			For j = 1 To 14
				vtDirfGlo(j, 28) = 0
			Next j
		End If

		'ANALISA O CODIGO DE RET. P/ DECIDIR SE GERA OU NAO O REGISTRO DE PJ
		'ANALISA O TOTAL DE RENDIMENTOS ISENTOS
		TotRendIsentos = 0
		' The exempt total is taken after the threshold zeroing, so dropped columns no longer
		' count.
		For j = 1 To 10
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, j + 20)
		Next
		' codRetAnt is the code of the group being flushed, not of the current row. A positive
		' column 3 always writes. Without chkExigSusp, a column 1 below the minimum writes only
		' when exempt income exists; with chkTratamAbono it must also exceed column 23. The empty
		' Then branch means fall through to writing.
		If codRetAnt = "0561" Then
			If vtDirfGlo(14, 3) > 0 Then GoTo Grava_Dirf
			If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
				If vtDirfGlo(14, 1) < CDbl(txValAnualMinimo.Text) Then
					If chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
						If Not TotRendIsentos = 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
						Else
							GoTo Pula_Grava_Dirf
						End If
					Else
						If TotRendIsentos = 0 Then GoTo Pula_Grava_Dirf
					End If
				End If
			Else
				If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) < CDbl(txValAnualMinimo.Text) Then
					If vtDirfGlo(14, 11) <= 0 Then GoTo Pula_Grava_Dirf
				End If
			End If
		ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
			If vtDirfGlo(14, 3) > 0 Then GoTo Grava_Dirf
			If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
				If vtDirfGlo(14, 1) <= CDbl(txVal.Text) Then
					If TotRendIsentos = 0 Then GoTo Pula_Grava_Dirf
				End If
			Else
				If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) <= CDbl(txVal.Text) Then
					If vtDirfGlo(14, 11) <= 0 Then GoTo Pula_Grava_Dirf
				End If
			End If
		Else
			' Other codes write when column 3 or column 1 is positive, or when any exempt income
			' remains.
			If vtDirfGlo(14, 3) > 0 Then GoTo Grava_Dirf
			If vtDirfGlo(14, 1) > 0 Then GoTo Grava_Dirf
			If TotRendIsentos = 0 Then GoTo Pula_Grava_Dirf
		End If

Grava_Dirf: 
		' TRECHO ALTERADO OBEDECENDO AO MZ-7014 - REGRA NOVA SOMENTE CST0041 - POST114=1
		If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			For i = 1 To 13
				vtDirfGlo(i, 1) = 0
				vtDirfGlo(i, 2) = 0
				vtDirfGlo(i, 3) = 0
				vtDirfGlo(i, 4) = 0
				vtDirfGlo(i, 5) = 0
				vtDirfGlo(i, 6) = 0
				vtDirfGlo(i, 7) = 0

				vtDirfGlo(i, 21) = 0
				vtDirfGlo(i, 22) = 0
				vtDirfGlo(i, 23) = 0
				vtDirfGlo(i, 24) = 0
				vtDirfGlo(i, 25) = 0
				vtDirfGlo(i, 26) = 0
				vtDirfGlo(i, 27) = 0
				vtDirfGlo(i, 28) = 0
				vtDirfGlo(i, 29) = 0
				vtDirfGlo(i, 30) = 0
			Next i
		End If

		' A group with no identifier is never written, but the reset below still runs.
		If identifAnt = "" Then
			GoTo Pula_Grava_Dirf
		End If

		' vtDirfAux is cleared before each write. If fGravaRegDirf fails, the function returns
		' without resetting the accumulators or advancing the keys.
		For i = 1 To 14
			For j = 1 To 30
				vtDirfAux(i, j) = 0
			Next j
		Next i

		If Not fGravaRegDirf(pTpPess) Then
			fGrvDirfExt = -1
			Exit Function
		End If

		' Lets the UI process messages between records.
		VB6Methods.DoEvents6()

Pula_Grava_Dirf: 
		' APENAS "ACERTA" ACUMULADORES PARA O PROXIMO TOMADOR
		If pPtGrv = 1 Then
			Exit Function
		End If
		' The current row becomes the new pending key. matrExtAnt and filialAnt feed the error
		' message below.
		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("behCodRetencao").Value
		codPesAnt = dsethea.Fields("behCodBenefExt").Value
		nomeAnt = dsethea.Fields("behNomeBenef").Value
		matrExtAnt = codPesAnt
		If pTpPess = 1 Then
			If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
				identifAnt = ""
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object dsethea!behCPF.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				identifAnt = dsethea.Fields("behCPF").Value
			End If
		Else
			If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
				identifAnt = ""
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object dsethea!behCGC.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				identifAnt = dsethea.Fields("behCGC").Value
			End If
		End If
		' identifAtu is kept in step with the new key.
		identifAtu = identifAnt

		' The whole accumulator, including row 14, is cleared. It is then seeded with this row's
		' amounts, and vtDirf is zeroed for the next row. Column 4 is copied here, not replaced by
		' the latest value.
		For i = 1 To 14
			For j = 1 To 30
				vtDirfGlo(i, j) = 0
			Next j
		Next i

		For i = 1 To 13
			For j = 1 To 7
				vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
			Next j
			For j = 21 To 30
				vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
			Next j
			vtDirf(i, 1) = 0 : vtDirf(i, 2) = 0
			vtDirf(i, 3) = 0 : vtDirf(i, 4) = 0
			vtDirf(i, 5) = 0 : vtDirf(i, 6) = 0
			vtDirf(i, 7) = 0

			vtDirf(i, 21) = 0 : vtDirf(i, 22) = 0
			vtDirf(i, 23) = 0 : vtDirf(i, 24) = 0
			vtDirf(i, 25) = 0 : vtDirf(i, 26) = 0
			vtDirf(i, 27) = 0 : vtDirf(i, 28) = 0
			vtDirf(i, 29) = 0 : vtDirf(i, 30) = 0

		Next i

		RendSal = 0
		RendFer = 0
		RendPL = 0
		fGrvDirfExt = 0

Ultima_Instrucao: 
		Exit Function

Trata_Erro: 

		' CR_TrataErros decides recovery: 4 retries the failing statement, 5 continues after it,
		' and anything else returns -1.
		l_Registro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & CStr(matrExtAnt))
		Select Case l_Registro
			Case 4 : Resume
			Case 5 : Resume Next
		End Select
		fGrvDirfExt = -1
		Resume Ultima_Instrucao
	End Function


	''' <summary>
	''' Only the "SAI" toolbar key is handled; it unloads the form.
	''' </summary>
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
		On Error GoTo Trata_Erro

		Select Case button.Key
			Case "SAI" 'Abandona o form
				VB6Methods.Unload6(Me)
		End Select

		Exit Sub

Trata_Erro: 

		Dim cr77tmp As Short
		cr77tmp = CShort(CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0))
	End Sub


	Private Sub Form_Activate() Handles Me.Activate
		' Fills CPFMask and CPFFormat from edit mask 6 of the "global" set. A positive return
		' shows message 32, and txeCPF takes the format on every activation.
		If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then CR77Lib.oErr.CR_Msg(32, 16, "Crítica")

		' ALTERADO PARA CRIPTOGRAFAR NR DO CPF - MZ.10037
		txeCPF.Format = CPFFormat
	End Sub


	Private Sub Form_Load() Handles MyBase.Load
		CR77Lib.setaHelpContextID(Me)

		'Coloca o form no canto superior esquerdo do MDI Form
		Me.Top = 45
		Me.Left = 45

		Me.Icon = CR77LibView.FMDI.Icon
		CRTBAR1.CR_MostraTitulo((CR77LibLogin.HSIS.MostraTituloTBar))
		CRTBAR1.CR_SetBarra("0000000")

		If CR77Lib.oSegMgr.CR_Restricao = 0 Then
			chkGlobal.Enabled = True
		Else
			chkGlobal.Enabled = False
		End If
		chkGlobal.Enabled = False

		sCodEmp = CR77LibLogin.HSIS.CodEmpresa

		oDrf.BD = CR77LibLogin.HSIS.BDConexao
		oDrf.TipoBanco = CR77LibLogin.HSIS.BDClasse

		oDrfOcor.BD = CR77LibLogin.HSIS.BDConexao
		oDrfOcor.TipoBanco = CR77LibLogin.HSIS.BDClasse

		' The checkbox is shown only for these customers, yet its value still steers fGrvDirfExt
		' for all of them.
		If CR77LibLogin.HSIS.CustomID = "CST0037" Or CR77LibLogin.HSIS.CustomID = "DMS0000" Then
			chkExigSusp.Visible = True
		Else
			chkExigSusp.Visible = False
		End If

		Report1 = New CRRelMgr80.CRGerenciadorRelatorios
		CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

		CR77Lib.oAudit.CR_Registra("DIRF")

		' This counter is decremented in Form_Unload; the two must stay paired.
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1
	End Sub


	Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
		' Resume Next lets each close and clear step run even if a recordset was never opened.
		On Error Resume Next

		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

		ChDrive(CR77LibLogin.HSIS.Drive)

		dsethea.Close()
		'UPGRADE_NOTE: Object dsethea may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		dsethea = Nothing
		dsetdet.Close()
		'UPGRADE_NOTE: Object dsetdet may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		dsetdet = Nothing
		Sql = ""

		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
	End Sub

	''' <summary>
	''' Returns the branch's full CGC or CPF number, or "-1" when the branch is not found or an
	''' error occurs. When opTpProc(0) is off, tipoFilial is set to "1" for a CGC and "2" for a CPF.
	''' </summary>
	Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String
		On Error GoTo Trata_Erro

		Dim Sql As String
		Dim icodEmp As Short
		Dim l_Registro As Short

		Dim rsFil As ADODB.Recordset
		Dim codEmp As String
		fPesqCgcCompl = ""
		tipoFilial = ""
		codEmp = sCodEmp
		icodEmp = 0
		Do While True
			' Quotes in the company code are doubled. CLng raises an error if the branch number is
			' not numeric.
			Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(codEmp, "'", "''") & "' and  filNroFilial = " & CLng(PNroFilial)
			rsFil = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
			If rsFil.EOF Then
				If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
					VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & codEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
					fPesqCgcCompl = "-1"
				Else
					' Each miss advances icodEmp by one and jumps to the loop end to query again.
					' Index 0 is skipped, and once icodEmp passes UBound the body does not run.
					' For example, with tbEmpUnif(1..2), two misses try entries 1 and 2, and a
					' third miss reports the error.
					For icodEmp = icodEmp + 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
						rsFil.Close()
						rsFil = Nothing
						codEmp = tbEmpUnif(icodEmp)
						GoTo Referencia
					Next
					VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & codEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
					fPesqCgcCompl = "-1"
				End If
			Else
				' In that mode, sTpEmpresa alone picks the column. Otherwise filCGCCompleto wins
				' when it is non-empty.
				If opTpProc(0).Value Then
					If Trim(sTpEmpresa) = "1" Then
						fPesqCgcCompl = rsFil.Fields("filCGCCompleto").Value
					Else
						fPesqCgcCompl = rsFil.Fields("filCPFNumero").Value
					End If
				Else
					If Not IsDBNull(rsFil.Fields("filCGCCompleto").Value) AndAlso Trim(rsFil.Fields("filCGCCompleto").Value) <> "" Then
						fPesqCgcCompl = rsFil.Fields("filCGCCompleto").Value
						tipoFilial = "1"
					Else
						fPesqCgcCompl = rsFil.Fields("filCPFNumero").Value
						tipoFilial = "2"
					End If
				End If
			End If
			' Both outcomes leave the loop; only the GoTo above repeats it.
			Exit Do
Referencia: 
		Loop

Ultima_Instrucao: 
		' rsFil may be Nothing here on the error path, hence the check.
		If Not rsFil Is Nothing Then
			rsFil.Close()
		End If
		'UPGRADE_NOTE: Object rsFil may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		rsFil = Nothing
		Sql = ""

		Exit Function

Trata_Erro: 

		' Same recovery codes as in fGrvDirfExt: 4 retries, 5 continues, and otherwise the result
		' is "-1".
		l_Registro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
		Select Case l_Registro
			Case 4 : Resume
			Case 5 : Resume Next
		End Select
		fPesqCgcCompl = "-1"
		Resume Ultima_Instrucao

	End Function
End Class
