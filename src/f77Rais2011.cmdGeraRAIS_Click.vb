' Generates the RAIS output file: after validating the form and asking for a path, it runs four
' phases for one company, or for every company in the user's restriction list. Phases 1 and 2 save
' oRaisTrab work rows from external registrations and from movement history. Phase 3 turns each
' work row into one oRais record per distinct link code and adds negative records for branches
' with no workers. Phase 4 reads the records back and writes them through fGeraReg0, fGeraReg1 and
' fGeraReg2, with fGeraReg9 at the end. Past 4500 lines, non-microcomputer output moves to a new
' part, and every exit passes through GeraRAIS2011_SaiErro, which closes the file.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f77Rais2011
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Runs the whole generation inside the click handler; the DoEvents6 calls inside the loops
	''' keep the form and the progress bar responsive while it works.
	''' </summary>
	Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click
		
		' Progress step per row. Each phase sets it to 100 divided by that phase's row count, and
		' the bar shows vtPorc * iPorc; with 250 rows the step is 0.4, so after 100 rows the bar
		' reads 40.
		Dim iPorc As Single
		Dim vtPorc As Integer
		' Holds where the diskette-switch block must jump back to. Phase 4 pushes 1 before going
		' to GeraRAIS2011_TrocaDiskette, and GeraRAIS2011_RetTroca pops it to resume at TestaIni.
		Dim vrNivelPilha As New System.Collections.Generic.Stack(Of Integer)
		Dim retCRRep As Short
		Dim retorno As Short
		Dim iInd As Short
		Dim i As Short
		Dim iNroTipoPessoa As Short
		Dim xTipoPessoa As String = ""
		Dim sProc As String = ""
		Dim iQuebra As Short
		Dim dSalContr As Double
		Dim sCtps As String = ""
		Dim sSql As String = ""
		Dim Op_Arq As Short
		Dim imp As Short
		Dim NumArq As Short
		Dim iCont As Integer
		Dim sComando As String = ""
		Dim bEncontrou1 As Boolean
		Dim sCpf As String = ""
		Dim sParam As String = ""
		Dim iIndVinc As Short
		Dim iNumVinc As Short
		Dim vrDtEntrada As Object = Nothing
		Dim vrDtSaida As Object = Nothing
		Dim bBuscaHistPessoa As Boolean
		Dim sLotEntrada As String = ""
		Dim sLotSaida As String = ""
		Dim dtAdmTrab As Object = Nothing
		Dim dtRescis As Object = Nothing
		Dim xVarDtDemis As String = ""
		Dim iMesDesligVincAdic As Short
		Dim iMesAdmVincAdic As Short
		Dim DtCorte As Object = Nothing
		Dim bHistAf As Boolean
		Dim maxDiaAfast As Short
		Dim maxAfast As Short
		Dim feriasIndeniz As Double
		Dim NomSind As String = ""
		Dim ContAssoc1 As Double
		Dim Sind2 As String = ""
		' Fixed 52-character buffer: assigning the trimmed name to it pads or cuts the name to 52
		' characters before accents are removed.
		Dim sNomeFixo As New VBLibrary.VB6FixedString(52)
		Dim sNomeSemAcento As String = ""
		Dim sAno As String = ""
		Dim iPos1 As Short
		Dim xFil As Short
		Dim lFil As Short
		Dim Indice As Short
		Dim totSitAfa As Short
		Dim iTam As Short
		' True when vtVincRais already has an entry for the current branch and link inscription.
		Dim bVinc5SM As Boolean
		Dim sEmpAnt As String
		Dim iFilAnt As Short
		
		' Every runtime error jumps to GeraRAIS2011_Err, which can start over from Verifica,
		' resume, or leave through the cleanup label; the labels inside the loops are plain GoTo
		' targets.
		On Error GoTo GeraRAIS2011_Err
		
		'Verifica preenchimento dos parâmetros ................................
		If Val(txeAnoRef.Text) < 2011 Or Val(txeAnoRef.Text) > 9999 Then 
			' A reference year below 2011 or above 9999 stops here with focus on the year field; a
			' blank or non-numeric entry also fails, since Val then gives 0.
			retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			Me.SSTab1.Tab = 0
			Me.txeAnoRef.SetFocus()
			Exit Sub
		End If
		
		' A rectification run (second opRaisRetif option) needs a valid date in txeDtRetif; an
		' ordinary run skips this check.
		If opRaisRetif(1).Value = True Then
			If VB6Methods.IsDate6(txeDtRetif.Text) = False Then 
				retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				Me.SSTab1.Tab = 0
				Me.txeDtRetif.SetFocus()
				Exit Sub
			End If
		End If
		
		' One of the two PAT participation options must be chosen, because opPartPAT(0) later
		' decides whether the 5 S.M. tally covers every record or only people flagged through
		' global parameter 8.
		If opPartPAT.Item(0).Value = False And opPartPAT.Item(1).Value = False Then 
			VB6Methods.MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", MsgBoxStyle.Information, "Crítica")
			Me.SSTab1.Tab = 0
			Exit Sub
		End If
		
		'Faixa de parâmetro obrigatório
		'Checa se foi digitado um valor válido
		If (VB6Methods.IsNumeric6(txVal.Text) = False) Or (Val(txVal.Text) = 0) Then
			retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			Me.SSTab1.Tab = 0
			Me.txVal.SetFocus()
			Exit Sub
		End If
		' Lim5SM is five times the value typed in txVal; with 545 typed it becomes 2725, and in
		' phase 3 any record whose contractual salary exceeds it is counted as above the limit.
		Lim5SM = CDbl(txVal.Text) * 5
		
		' With opGrupo(1) a group description is mandatory; focus goes to the cmdPLst(4) picker
		' rather than to the text box.
		If opGrupo.Item(1).Value = True Then 
			If Trim(txDenomGrupo.Text) = "" Then 
				retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				Me.SSTab1.Tab = 0
				Me.cmdPLst(4).SetFocus()
				Exit Sub
			End If
		End If
		
		' Choosing opGrupo(0) sets the shared vrCodGrupo to 8; with opGrupo(1) the value already
		' held is left as it is.
		If opGrupo.Item(0).Value = True Then 
			vrCodGrupo = 8
		End If
		
		'    Check preenchimento dos Tipos de Pessoa ..................................
		
		iNroTipoPessoa = 0
		' Each selected list entry contributes the text before its first hyphen, stored from index
		' 1 in vtTpPess, so 'AB-xyz' yields 'AB'. These codes become the pesTipoPessoa filter of
		' phases 1 and 2, which is why at least one must be picked. An entry without a hyphen
		' makes Left receive length -1, which raises and lands in GeraRAIS2011_Err.
		For iInd = 0 To lstTpPes.ListCount - 1
			If lstTpPes.Selected(iInd) Then 
				xTipoPessoa = lstTpPes.List(iInd)
				i = InStr(xTipoPessoa, "-")
				xTipoPessoa = VB.Left(xTipoPessoa, i - 1)
				
				iNroTipoPessoa = iNroTipoPessoa + 1
				vtTpPess(iNroTipoPessoa) = xTipoPessoa
			End If
		Next iInd
		
		If iNroTipoPessoa = 0 Then 
			retCRRep = CR77Lib.oErr.CR_Msg(264, 64, "Crítica")
			Me.SSTab1.Tab = 1
			Exit Sub
		End If
		
		' The generation date must parse as a date before any file is opened.
		If VB6Methods.IsDate6(Trim(Me.txeDtGeracao.Text)) = False Then 
			retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			Me.SSTab1.Tab = 1
			Me.txeDtGeracao.SetFocus()
			Exit Sub
		End If
		
		'    Check informações do Responsável ..................................
		'*** 1ª crítica : Preenchimento do Tipo de Inscrição do Responsável.
		
		If opTpPess.Item(0).Value = False And opTpPess.Item(1).Value = False And opTpPess.Item(2).Value = False Then 
			VB6Methods.MsgBox6("Selecione o tipo de inscrição do responsável!", MsgBoxStyle.Information, "Crítica")
			Me.SSTab1.Tab = 2
			Exit Sub
		Else
			' The inscription type decides which of txeCGC, txeCEI or txeCPF must be filled; only
			' the CPF choice also runs the check-digit test.
			If opTpPess.Item(0).Value = True Then
				If CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCGC) = "" Then
					retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
					Me.SSTab1.Tab = 2
					Me.txeCGC.SetFocus()
					Exit Sub
				End If				
			ElseIf opTpPess.Item(1).Value = True Then				
				If CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCEI) = "" Then
					retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
					Me.SSTab1.Tab = 2
					Me.txeCEI.SetFocus()
					Exit Sub
				End If				
			Else				
				If CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCPF) = "" Then
					retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
					Me.SSTab1.Tab = 2
					Me.txeCPF.SetFocus()
					Exit Sub
				Else					
					sCpf = CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCPF)
					' An 11-digit CPF goes through CR_fCalcDgCPF. A failed check, or any other
					' length, asks for confirmation, and answering Yes keeps the value and lets
					' validation continue.
					If VB6Methods.Len6(sCpf) = 11 Then 
						If CR77Lib.oLib.CR_fCalcDgCPF(sCpf) = False Then 
							If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
								Me.SSTab1.Tab = 2
								Me.txeCPF.SetFocus()
								Exit Sub
							End If
						End If
					Else
						If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
							Me.SSTab1.Tab = 2
							Me.txeCPF.SetFocus()
							Exit Sub
						End If
					End If
				End If
				
			End If
		End If
		
		
		'*** 2ª crítica : Preenchimento do Nome do Responsável.
		
		If Trim(Me.txNomeResp.Text) = "" Then
			retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			Me.SSTab1.Tab = 2
			Me.txNomeResp.SetFocus()
			Exit Sub
		End If
		
		'*** 3ª crítica : Preenchimento do Nome da rua do responsável.
		If Trim(Me.txEndRua.Text) = "" Then
			retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			Me.SSTab1.Tab = 2
			Me.txEndRua.SetFocus()
			Exit Sub
		End If
		
		'*** 4ª crítica : Preenchimento do Nome do estado do responsável.
		If Trim(Me.txEndEstado.Text) <> "" Then
			' The state is upper-cased in the box itself before the ESTADO lookup, so the check
			' and the stored value use the same case; a blank state passes unchecked.
			Me.txEndEstado.Text = UCase(Me.txEndEstado.Text)
			If CR77Lib.oModObj.CR_fGetDescrCarac("ESTADO", Me.txEndEstado.Text) = "" Then
				retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				Me.SSTab1.Tab = 2
				Me.txEndEstado.SetFocus()
				Exit Sub
			End If
		End If
		
		'*** 5ª crítica : Preenchimento do Telefone do Responsável.
		iPos1 = InStr(Me.txTelefone.Text, "-")
		' The phone must be area code, hyphen, number, with both parts numeric: '011-12345678'
		' gives DDDTelefone '011' and NroTelefone '12345678'. Mid with the full text length simply
		' takes everything after the hyphen.
		If iPos1 = 0 Then
			retCRRep = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
			Me.SSTab1.Tab = 2
			Me.txTelefone.SetFocus()
			Exit Sub
		Else
			If VB6Methods.IsNumeric6(Mid(Me.txTelefone.Text, 1, iPos1 - 1)) Then
				If VB6Methods.IsNumeric6(Mid(Me.txTelefone.Text, iPos1 + 1, VB6Methods.Len6(Me.txTelefone.Text))) Then
					DDDTelefone = Mid(Me.txTelefone.Text, 1, iPos1 - 1)
					NroTelefone = Mid(Me.txTelefone.Text, iPos1 + 1, VB6Methods.Len6(Me.txTelefone.Text))
				Else
					retCRRep = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
					Me.SSTab1.Tab = 2
					Me.txTelefone.SetFocus()
					Exit Sub
				End If
			Else
				retCRRep = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
				Me.SSTab1.Tab = 2
				Me.txTelefone.SetFocus()
				Exit Sub
			End If
		End If
		
		'*** 6ª crítica : Preenchimento do CPF do Responsável pela Entrega.
		If CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCpfRespEntrega) = "" Then
			retCRRep = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			Me.SSTab1.Tab = 2
			Me.txeCpfRespEntrega.SetFocus()
			Exit Sub
		Else
			sCpf = CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCpfRespEntrega)
			' Same rule as the responsible's CPF: eleven digits are checked, and anything else
			' needs a Yes to go on.
			If VB6Methods.Len6(sCpf) = 11 Then 
				If CR77Lib.oLib.CR_fCalcDgCPF(sCpf) = False Then 
					If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
						Me.SSTab1.Tab = 2
						Me.txeCpfRespEntrega.SetFocus()
						Exit Sub
					End If
				End If
			Else
				If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
					Me.SSTab1.Tab = 2
					Me.txeCpfRespEntrega.SetFocus()
					Exit Sub
				End If
			End If
		End If
		
		'*** 7ª crítica : Preenchimento da data de nascimento do Responsável pela Entrega.
		If VB6Methods.IsDate6(txeDtNascResp.FormattedText) = False Then
			retCRRep = CR77Lib.oErr.CR_Msg(22, 64, "Crítica")
			Me.SSTab1.Tab = 2
			Me.txeDtNascResp.SetFocus()
			Exit Sub
		End If
		
		' In global mode the restriction list gets a trailing comma, so the company loop finds a
		' comma after every code, including the last one.
		If Me.chkGlobal.Value = 1 Then
			sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.pcrTodosDados)
			sListaEmp = sListaEmp & ","
		End If
		
' Re-entry point: GeraRAIS2011_Err resumes here after a not-ready or missing-path error on the
' first part. The dialog, file opening, table clearing and every counter reset below then run
' again.
Verifica: 
		
		'*** Escolha do arquivo para magnético, cartucho ou disketes ..........
		
		Op_Arq = 0
		oCmDialog.DialogTitle = "Salva arquivo RAIS como"
		oCmDialog.Filter = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeAnoRef)
		oCmDialog.FileName = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeAnoRef)
		oCmDialog.InitDir = ""
		' CancelError makes a cancelled dialog raise error 32755, which GeraRAIS2011_Err catches;
		' Action 2 shows the Save As dialog.
		oCmDialog.CancelError = True
		oCmDialog.Action = 2
		VB6Methods.DoEvents6()
		Me.Refresh()
		
		' sProc keeps the full chosen path; later parts for opMgDest(1) are derived from it.
		sProc = oCmDialog.FileName
		
		' sAno is the first character of the chosen path, its drive letter for a local path. The
		' opMgDest(0) and opMgDest(1) destinations reject drives A and B, while opMgDest(2), the
		' option that later asks for a new diskette, requires one of them.
		sAno = VB.Left(sProc, 1)
		If Me.opMgDest(0).Value = True Or Me.opMgDest(1).Value = True Then
			If sAno = "A" Or sAno = "B" Then
				retCRRep = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
				Exit Sub
			End If
		End If
		
		If Me.opMgDest(2).Value = True Then
			If sAno <> "A" And sAno <> "B" Then
				retCRRep = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
				Exit Sub
			End If
		End If
		
		If sProc = "" Then
			Exit Sub
		End If
		
		' For opMgDest(1) the first part gets the suffix .001; the diskette-switch block later
		' replaces the last three characters with the next part number.
		If Me.opMgDest(1).Value = True Then
			sProc = sProc & ".001"
		End If
		
		NumArq = 1
		
		ArqMagto = VB6FileMethods.FreeFile6(0)
		VB6FileMethods.FileOpen6(ArqMagto, sProc, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
		' Op_Arq = -1 marks the file as open, so the cleanup and error paths know they must close
		' it.
		Op_Arq = -1
		MyBase.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		' vtVincRais holds one 5 S.M. tally per branch and link inscription. It is reset once per
		' run, not per company, so in global mode the tallies of earlier companies stay in it.
		ReDim vtVincRais(0)
		' When chkProcUnif is set, later code reads tbEmpUnif, tbEmp, tbFil, tbFilUni and
		' sCodEmpUnif to merge companies and branches. A -1 from fMontaProcUnif ends the run
		' through the cleanup label.
		If Me.chkProcUnif.Value = 1 Then 
			retorno = fMontaProcUnif()
			If retorno = -1 Then 
				GoTo GeraRAIS2011_SaiErro
			End If
		End If
		
		' In global mode Exclui(1) is called once on both work objects, before any company is
		' processed; in single mode each pass instead sets CodEmpresa and calls Exclui(0).
		If Me.chkGlobal.Value = 1 Then 
			oRaisTrab.Exclui(1)
			oRais.Exclui(1)
		End If
		
		' iIndEmp is the scan position in sListaEmp and iNrEmpProc counts the companies handled.
		' The totals, the sequence and line counters and the IdReg0 flag start at zero for the
		' whole run.
		iIndEmp = 0
		iNrEmpProc = 0
		
		vr_Tp1_Tot = 0
		vr_Tp2_Tot = 0
		
		vrNrSeq = 0
		vrRegDisq = 0
		imp = 0
		IdReg0 = 0
		IdReg9 = 0
		
		' One pass per company. In single mode the Loop While test is false after the first pass;
		' in global mode the loop ends only through Exit Do, once no comma is left after the scan
		' position.
		Do 
			
			If Me.chkGlobal.Value = 1 Then 
				' Parsing example for '001,002,': pass one scans from 1, finds the comma at 4,
				' takes '001' and leaves iIndEmp at 4. Pass two scans from 5, finds 8 and takes
				' '002'. Pass three scans from 9, finds nothing and exits.
				iIndEmp = iIndEmp + 1
				iPos1 = InStr(iIndEmp, sListaEmp, ",")
				If iPos1 = 0 Then 
					Exit Do
				Else
					sCodEmp = Mid(sListaEmp, iIndEmp, iPos1 - iIndEmp)
					iNrEmpProc = iNrEmpProc + 1
					iIndEmp = iPos1
				End If
			Else
				iNrEmpProc = iNrEmpProc + 1
				sCodEmp = CR77LibLogin.HSIS.CodEmpresa
			End If
			
			retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
			
			If Me.chkGlobal.Value = 0 Then 
				With oRaisTrab
					.CodEmpresa = sCodEmp
					.Exclui(0)
				End With
			End If
			
			If Me.chkGlobal.Value = 0 Then 
				With oRais
					.CodEmpresa = sCodEmp
					.Exclui(0)
				End With
			End If
			
			'verifica parâmetro de filial  ..............................................
			
			retorno = fPesqPrRaisFil()
			
			' A -1 from fPesqPrRaisFil aborts the run. The NroFil, vtFil and vtPrFil branch
			' lookups below are read after this call.
			If retorno = -1 Then 
				GoTo GeraRAIS2011_SaiErro
			End If
			
			'    .. selecionar da tabela de movimentacao os colaboradores que se enquad
			'       realizadas ao longo do período
			'       - tipo de marca = Trabalhando ou Faltando ................................
			
			sComando = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC," & " PESSOA_PESS"
			' Phase 1 filter: external registrations of this company, or of every company in
			' tbEmpUnif when unified, for people with pffRAISPartcipa = 1. The contract must have
			' started by DtFinal, the person must not have been dismissed before dtInicio, and the
			' type must be one of those chosen. Codes have their quotes doubled before being
			' embedded in the SQL.
			If Me.chkProcUnif.Value = 0 Then 
				sComando = sComando & " WHERE mteCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			Else
				For iInd = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
					If iInd = 1 Then
						sComando = sComando & " WHERE (mteCodEmpresa = '" & Replace(tbEmpUnif(iInd), "'", "''") & "'"
					Else
						sComando = sComando & " OR mteCodEmpresa = '" & Replace(tbEmpUnif(iInd), "'", "''") & "'"
					End If
				Next iInd
				sComando = sComando & ")"
			End If
			sComando = sComando & " AND mteCodPessoa = pesCodPessoa"
			sComando = sComando & " AND pesCodPessoa = pfuCodPessoa"
			sComando = sComando & " AND pfuCodPessoa = pffCodPessoa"
			sComando = sComando & " AND pffRAISPartcipa = 1"
			
			sComando = sComando & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
			sComando = sComando & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
			sComando = sComando & " OR  pffDtRescisao is Null)"
			For i = 1 To iNroTipoPessoa
				If i = 1 Then
					sComando = sComando & " AND (pesTipoPessoa = '" & Replace(vtTpPess(i), "'", "''") & "'"
				Else
					sComando = sComando & " OR pesTipoPessoa = '" & Replace(vtTpPess(i), "'", "''") & "'"
				End If
			Next i
			sComando = sComando & ")"
			
			iCont = 0
			
			' A count query with the same FROM and WHERE sizes the progress step. With no rows the
			' step keeps its previous value, which does no harm because the loop then does
			' nothing.
			sSql = "SELECT Count(*) AS C" & sComando
			dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
			iCont = dset.Fields("c").Value
			
			If iCont > 0 Then 
				iPorc = 100 / iCont
				vtPorc = 0
			End If
			
			sSql = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno"
			sSql = sSql & sComando
			sSql = sSql & " ORDER BY mteNroFilial, mteCodPessoa ASC"
			' Rows come ordered by branch and person; each row is handled on its own, so the order
			' only affects the sequence of processing.
			dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
			
			retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
			
			While Not dset.EOF
				
				' With opSitEst(1) chosen, each row's branch must exist in vtFil (single mode) or
				' as a company/branch pair in tbEmp and tbFil (unified). An unknown branch stops
				' the whole run with a message, and a branch whose vtPrFil column 9 is 'N' is
				' skipped.
				If Me.opSitEst.Item(1).Value = True Then
					If Me.chkProcUnif.Value = 0 Then
						For xFil = 1 To NroFil
							If vtFil(xFil) = dset.Fields("mteNroFilial").Value Then Exit For
						Next xFil
						' An unmatched For leaves xFil one past the end, which is what this test
						' detects.
						If xFil > NroFil Then
							VB6Methods.MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
							GoTo GeraRAIS2011_SaiErro
						End If
						If vtPrFil(xFil, 9) = "N" Then GoTo ProxEmp
					Else
						For xFil = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
							If dset.Fields("MteCodEmpresa").Value = tbEmp(xFil) And dset.Fields("mteNroFilial").Value = tbFil(xFil) Then Exit For
						Next xFil
						If xFil > VB6ArrayMethods.UBound6(tbEmp, 1) Then
							VB6Methods.MsgBox6("Filial Inexistente! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
							GoTo GeraRAIS2011_SaiErro
						End If
						If vtPrFil(xFil, 9) = "N" Then GoTo ProxEmp
					End If
				End If
				
				' ... selecionar da tabela HIST_MOVIMENTAC ......
				' ... se tiver admisão na tabela hist_movto sem demissão nem afastamento
				' ... descartar o funcionário
				
TestaAdmis: 
				
				' TestaAdmis: a person with any CE, FE, IE or TE movement dated after DtFinal in
				' this company and branch is skipped, so phase 1 writes no work row for them.
				sComando = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value
				If Me.chkProcUnif.Value = 0 Then 
					sComando = sComando & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
				Else
					sComando = sComando & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
					bEncontrou1 = False
					' In unified mode the history is stored under sCodEmpUnif, so the
					' registration's company/branch pair is translated to its unified branch
					' through tbFilUni; a pair with no mapping aborts the run.
					For xFil = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
						If dset.Fields("MteCodEmpresa").Value = tbEmp(xFil) And dset.Fields("mteNroFilial").Value = tbFil(xFil) Then 
							sComando = sComando & " AND hmvNroFilial = " & CStr(tbFilUni(xFil))
							bEncontrou1 = True
						End If
					Next xFil
					If bEncontrou1 = False Then 
						VB6Methods.MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
						GoTo GeraRAIS2011_SaiErro
					End If
				End If
				sComando = sComando & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
				sComando = sComando & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
				sComando = sComando & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
				
				sComando = sComando & " ORDER BY hmvDataMovimentacao DESC"
				dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sComando, , 0)
				
				'Se não encontrar admissão na hist_movimentacao no período ......................
				'Testa se é empresa de filiais sem movimento de admissão ....................
				
				If Not dsetvt.EOF Then 
					GoTo ProxEmp
				End If
				
EmpFilPesq: 
				
				'* Empresa e filial proveniente de Matrícula Externa
				With oRaisTrab
					' Phase 1 work row: the company is always the current sCodEmp, even in unified
					' mode, while the branch is either the registration's own or its unified
					' translation. Origem 'C' marks rows from this phase.
					.CodEmpresa = sCodEmp
					If Me.chkProcUnif.Value = 0 Then 
						.NroFilial = dset.Fields("mteNroFilial").Value
					Else
						bEncontrou1 = False
						For xFil = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
							If dset.Fields("MteCodEmpresa").Value = tbEmp(xFil) And dset.Fields("mteNroFilial").Value = tbFil(xFil) Then 
								.NroFilial = tbFilUni(xFil)
								bEncontrou1 = True
							End If
						Next xFil
						If bEncontrou1 = False Then 
							VB6Methods.MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
							GoTo GeraRAIS2011_SaiErro
						End If
					End If
					.CodPessoa = dset.Fields("mteCodPessoa").Value
					.Origem = "C"
					.Salva()
					If .Retorno <> 0 Then 
						GoTo GeraRAIS2011_SaiErro
					End If
				End With
' Skipped rows also jump here, so the progress bar advances once per fetched row whether or not a
' work row was written.
ProxEmp: 
				'...ATUALIZA STATUS NA BARRA DE ANDAMENTO ........................................
				
				vtPorc = vtPorc + 1
				retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/4", vtPorc * iPorc)
				
				dset.MoveNext()
				VB6Methods.DoEvents6()
				
			End While 
			
			'...SELECIONAR VIA tabela HIST_MOVIMEN......
			'...buscando os colaboradores admitidos em data > data final + demitidos/afastados
			
			sComando = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
			sComando = sComando & " PESSOA_PESS"
			If Me.chkProcUnif.Value = 0 Then 
				sComando = sComando & " WHERE hmvCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			Else
				sComando = sComando & " WHERE hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
			End If
			sComando = sComando & " AND hmvCodPessoa = pesCodPessoa"
			sComando = sComando & " AND pesCodPessoa = pfuCodPessoa"
			sComando = sComando & " AND pfuCodPessoa = pffCodPessoa"
			sComando = sComando & " AND pffRAISPartcipa = 1"
			
			sComando = sComando & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
			sComando = sComando & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
			sComando = sComando & " OR  pffDtRescisao is Null)"
			sComando = sComando & " AND ((hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
			sComando = sComando & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
			sComando = sComando & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"
			sComando = sComando & " OR (hmvDataMovimentacao >=" & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
			sComando = sComando & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
			sComando = sComando & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"
			
			For i = 1 To iNroTipoPessoa
				If i = 1 Then
					sComando = sComando & " AND (pesTipoPessoa = '" & Replace(vtTpPess(i), "'", "''") & "'"
				Else
					sComando = sComando & " OR pesTipoPessoa = '" & Replace(vtTpPess(i), "'", "''") & "'"
				End If
			Next i
			sComando = sComando & ")"
			
			iCont = 0
			
			sSql = "SELECT Count(*) AS C" & sComando
			dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
			iCont = dset.Fields("c").Value
			
			If iCont > 0 Then 
				iPorc = 100 / iCont
				vtPorc = 0
			End If
			
			sSql = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna"
			sSql = sSql & sComando
			sSql = sSql & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"
			dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
			
			retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
			
			While Not dset.EOF
				
				' Branch check as in phase 1, but only against vtFil and with the history branch
				' number as stored, with no unified translation.
				If Me.opSitEst.Item(1).Value = True Then
					For xFil = 1 To NroFil
						If vtFil(xFil) = dset.Fields("hmvNroFilial").Value Then Exit For
					Next xFil
					If xFil > NroFil Then
						VB6Methods.MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields("hmvNroFilial").Value & " (Matr." & dset.Fields("pesMatrExterna").Value & ")", MsgBoxStyle.Critical, "RAIS")
						GoTo GeraRAIS2011_SaiErro
					End If
					If vtPrFil(xFil, 9) = "N" Then GoTo ProxEmp2
				End If
				
				' Dates are compared as yyyy/mm/dd strings, whose text order matches date order,
				' so '2010/12/20' < '2011/01/01'. Only movements before dtInicio get the
				' later-entry check; movements inside the period go straight to the work row.
				If VB6Methods.Format6(dset.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then 
TestAdmis2: 
					
					' TestAdmis2: if the person has another CE, FE, IE or TE movement later than
					' this one, the row is skipped. The search filters by company only, not by
					' branch.
					sComando = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value
					If Me.chkProcUnif.Value = 0 Then 
						sComando = sComando & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
					Else
						sComando = sComando & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
					End If
					sComando = sComando & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(CStr(dset.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
					sComando = sComando & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
					sComando = sComando & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
					
					sComando = sComando & " ORDER BY hmvDataMovimentacao DESC"
					dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sComando, , 0)
					
					'Se não encontrar admissão na hist_movimentacao no período ......................
					'Testa se é empresa de filiais sem movimento de admissão ....................
					
					If Not dsetvt.EOF Then 
						GoTo ProxEmp2
					End If
					
				End If
				
EmpFilPesq1: 
				
				'* Empresa e filial proveniente de Histórico de Movimentação
				With oRaisTrab
					' The phase 2 work row uses the history branch as stored. RegJaExiste keeps it
					' from duplicating a row already saved by phase 1 or by an earlier movement of
					' the same person. Origem 'H' marks these rows.
					.CodEmpresa = sCodEmp
					.NroFilial = dset.Fields("hmvNroFilial").Value
					.CodPessoa = dset.Fields("hmvCodPessoa").Value
					If .RegJaExiste() = False Then 
						.Origem = "H"
						.Salva()
						If .Retorno <> 0 Then 
							GoTo GeraRAIS2011_SaiErro
						End If
					End If
				End With
				
ProxEmp2: 
				'...ATUALIZA STATUS NA BARRA DE ANDAMENTO ........................................
				
				vtPorc = vtPorc + 1
				retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/4", vtPorc * iPorc)
				
				dset.MoveNext()
				
			End While 
			
			'...Fim da seleção do histórico de movimentação ..............................
			
			'... Gera o arquivo de trabalho a partir dos avulsos:
			
			sComando = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
			sComando = sComando & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
			sComando = sComando & " WHERE  ratCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			sComando = sComando & " AND ratCodPessoa = pesCodPessoa"
			sComando = sComando & " AND pesCodPessoa = pfuCodPessoa"
			sComando = sComando & " AND pfuCodPessoa = pffCodPessoa"
			sComando = sComando & " AND pffCodPessoa = pfiCodPessoa"
			sComando = sComando & " AND pffCodHorario = H.CodHorario"
			sComando = sComando & " AND H.CodEmpresa = '000'"
			sComando = sComando & " AND H.CodEmpresa = GH.CodEmpresa"
			sComando = sComando & " AND H.CodGrupo = GH.CodGrupo"
			sComando = sComando & " AND ratCodEmpresa = empCodEmpresa"
			sComando = sComando & " AND ratCodEmpresa = filCodEmpresa"
			sComando = sComando & " AND ratNroFilial = filNroFilial"
			
			iCont = 0
			
			sSql = "SELECT Count(*) AS C" & sComando
			dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
			iCont = dsetrat.Fields("c").Value
			
			If iCont > 0 Then 
				iPorc = 100 / iCont
				vtPorc = 0
			End If
			
			sSql = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
			sSql = sSql & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
			sSql = sSql & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
			sSql = sSql & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
			sSql = sSql & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
			sSql = sSql & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
			sSql = sSql & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
			sSql = sSql & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
			sSql = sSql & " pffRacaCor,"
			sSql = sSql & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
			sSql = sSql & sComando
			sSql = sSql & " ORDER BY ratNroFilial, ratCodPessoa ASC"
			dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
			
			' vtFilEx marks, for each branch number from 1 to 9999, whether phase 3 met a worker
			' there; branches left at 0 get a negative record in TrataFilEx. Branch numbers are
			' used directly as indexes, so they must stay within that range.
			For iInd = 1 To 9999
				'* Preenche com 0 (zero), que significa que não foi visitado para ser dado
				'* baixa se não tiver mais colaboradores. Obs.: Baixa no PDV sem colas.
				vtFilEx(iInd) = 0
			Next iInd
			retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
			While Not dsetrat.EOF
				
				' -- MONTA VETOR COM AS ALTERACOES DE SALARIO E A REMUNERACAO DO PERIODO
				retorno = fGetRemun()
				' fGetRemun runs once per work row, and a -1 from it aborts the run. The link loop
				' below reads iNroVincDif, vtVinc, the vtVincDif arrays and vtRaisGlo after this
				' call.
				If retorno = -1 Then 
					GoTo GeraRAIS2011_SaiErro
				End If
				' The branch is marked as visited even when the person ends up with no link to
				' write.
				vtFilEx(dsetrat.Fields("ratNroFilial").Value) = 1
				
				iIndVinc = 0
				' One oRais record per distinct link code: iIndVinc runs from 1 to iNroVincDif,
				' and when iNroVincDif is zero the person gets no record. Month m belongs to link
				' k when vtVinc(m) equals vtVincDifCod(k), and most fields below are summed or
				' copied only over those months.
				While True
					iIndVinc = iIndVinc + 1
					If iIndVinc > iNroVincDif Then Exit While 
					
					With oRais
						
						.CodEmpresa = sCodEmp
						.NroFilial = dsetrat.Fields("ratNroFilial").Value
						.CodPessoa = dsetrat.Fields("ratCodPessoa").Value
						.Negativa = 0
						
						' PIS here, and CPF below, fall back to eleven zeros when null and are
						' otherwise zero-padded to eleven digits.
						.PisPasep = If(IsDBNull(dsetrat.Fields("pfiPISNumeroDigito").Value), "00000000000", VB6Methods.Format6(dsetrat.Fields("pfiPISNumeroDigito").Value, "00000000000", 0, 0))
						
						'       ... retira os acentos do nome ............................
						
						sNomeFixo.Value = Trim(dsetrat.Fields("pesNomeExtenso").Value)
						
						' The name is trimmed, forced to 52 characters by the fixed buffer,
						' stripped of accents, trimmed again and cut to 52 characters.
						sNomeSemAcento = CR77Lib.oLib.CR_fEliminaAcentos(sNomeFixo.Value, False)
						
						.Nome = Mid(Trim(sNomeSemAcento), 1, 52)
						
						' Birth date in ddmmyyyy form: 5 March 1980 becomes '05031980'.
						.DtNasc = VB6Methods.Format6(Day(CDate(dsetrat.Fields("pfiDataNascim").Value)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dsetrat.Fields("pfiDataNascim").Value)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(dsetrat.Fields("pfiDataNascim").Value)), "0000", 0, 0)
						
						' Nationality defaults to '00'. The arrival year is written only when the
						' nationality is null or not '10' and an arrival date exists; otherwise it
						' is '0000'.
						.Nacion = If(IsDBNull(dsetrat.Fields("pfiNacionalidade").Value), "00", dsetrat.Fields("pfiNacionalidade").Value)
						If IsDBNull(dsetrat.Fields("pfiNacionalidade").Value) OrElse Trim(dsetrat.Fields("pfiNacionalidade").Value) <> "10" Then
							If Not IsDBNull(dsetrat.Fields("pfiDtChegada").Value) Then
								.AnoCheg = VB6Methods.Format6(Year(CDate(dsetrat.Fields("pfiDtChegada").Value)), "0000", 0, 0)
							Else
								.AnoCheg = "0000"
							End If
						Else
							.AnoCheg = "0000"
						End If
						
						' The education level is translated through fGetCodRAIS with table
						' GRAUINST; a null source or an empty translation gives '0'. Salary type,
						' link type and disability type follow the same pattern with their own
						' tables.
						If Not IsDBNull(dsetrat.Fields("pfiGrauInstrucao").Value) Then 
							vrCodRAIS = fGetCodRAIS("GRAUINST", dsetrat.Fields("pfiGrauInstrucao").Value)
							If Trim(vrCodRAIS) = "" Then
								.GrauInstr = "0"
							Else
								.GrauInstr = vrCodRAIS
							End If
						Else
							.GrauInstr = "0"
						End If
						
						.CPF = If(IsDBNull(dsetrat.Fields("pfiCPFNumeroDigito").Value), "00000000000", VB6Methods.Format6(dsetrat.Fields("pfiCPFNumeroDigito").Value, "00000000000", 0, 0))
						
						' -- CTPS e Série ............................................................
						If Not IsDBNull(dsetrat.Fields("pfiCTPSNumero").Value) Then
							' Val keeps only the leading numeric part and drops leading zeros, so
							' '0012345' becomes 12345 and is padded back to '00012345'; more than
							' eight digits keeps the first eight. The series uses the same rule
							' with five digits.
							sCtps = Val(dsetrat.Fields("pfiCTPSNumero").Value)
							iTam = VB6Methods.Len6(sCtps)
							If iTam > 8 Then
								.NumCart = VB.Left(sCtps, 8)
							Else
								.NumCart = VB.Right("00000000" & sCtps, 8)
							End If
						Else
							.NumCart = "00000000"
						End If
						
						If Not IsDBNull(dsetrat.Fields("pfiCTPSSerie").Value) Then
							sCtps = Val(dsetrat.Fields("pfiCTPSSerie").Value)
							iTam = VB6Methods.Len6(sCtps)
							If iTam > 5 Then
								.SerieCart = VB.Left(sCtps, 5)
							Else
								.SerieCart = VB.Right("00000" & sCtps, 5)
							End If
						Else
							.SerieCart = "00000"
						End If
						
						' -- Admissão ............................
						If vtVincDifInscr(iIndVinc) = VB6Methods.String6(14, "0") Then
							' The admission date comes from fGetDtEntr for a link whose
							' inscription is fourteen zeros and for the first link; for any other
							' link it is derived from the first month that carries the link code.
							retorno = fGetDtEntr()
						ElseIf iIndVinc = 1 Then
							retorno = fGetDtEntr()
						Else
							' For a later link, its first month m gives vrDtEntrada, the last day
							' of m, and the person's history at that date supplies dtAdmTrab. An
							' admission on or after the first of m is used; otherwise the first of
							' m is. For 2011 with m = 7, dtAdmTrab 15/07/2011 gives '15072011' and
							' 10/03/2011 gives '01072011'. TpAdm is '04' in every case.
							iNumVinc = 0
							For iInd = 1 To 12
								If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
									iNumVinc = iInd
									Exit For
								End If
							Next iInd
							If iNumVinc <> 0 Then 
								vrDtEntrada = VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iNumVinc, CShort(Me.txeAnoRef.Text)) & "/" & VB6Methods.Format6(iNumVinc, "0#", 0, 0) & "/" & Me.txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
								bBuscaHistPessoa = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vrDtEntrada, sLotEntrada, sLotSaida, dtAdmTrab)
								If bBuscaHistPessoa = True And dtAdmTrab <> "" Then
									vrDtEntrada = VB6Methods.Format6("01/" & VB6Methods.Format6(iNumVinc, "0#", 0, 0) & "/" & Me.txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
									If VB6Methods.Format6(dtAdmTrab, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(vrDtEntrada, "yyyy/mm/dd", 0, 0) Then
										.dtAdm = VB6Methods.Format6(Day(CDate(dtAdmTrab)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dtAdmTrab)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(dtAdmTrab)), "0000", 0, 0)
										.TpAdm = "04"
										.CodEmpresaAnt = sCodEmp
										.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
									Else
										.dtAdm = "01" & VB6Methods.Format6(Month(CDate(vrDtEntrada)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(vrDtEntrada)), "0000", 0, 0)
										.TpAdm = "04"
										.CodEmpresaAnt = sCodEmp
										.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
									End If
								Else
									.dtAdm = "01" & VB6Methods.Format6(Month(CDate(vrDtEntrada)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(vrDtEntrada)), "0000", 0, 0)
									.TpAdm = "04"
									.CodEmpresaAnt = sCodEmp
									.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
								End If
							Else
								retorno = fGetDtEntr()
							End If
						End If
						If retorno = -1 Then
							GoTo GeraRAIS2011_SaiErro
						End If
						
						' -- Tipo de Salário ...................
						If Not IsDBNull(dsetrat.Fields("pffRAISTpSalario").Value) Then
							vrCodRAIS = fGetCodRAIS("TPSLRAIS", dsetrat.Fields("pffRAISTpSalario").Value)
							If Trim(vrCodRAIS) = "" Then
								.TipoSal = "0"
							Else
								.TipoSal = vrCodRAIS
							End If
						Else
							.TipoSal = "0"
						End If
						
						' -- Carga horária de trabalho ...................
						If IsDBNull(dsetrat.Fields("CHSemanal").Value) Then
							' Weekly hours come from the schedule group's CHSemanal, formatted to
							' two digits, or '00' when null.
							.Horas = "00"
						Else
							.Horas = VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrat.Fields("CHSemanal").Value), "00", 0, 0)
						End If
						
						' -- Vínculo Empregatício ...................
						If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
							vrCodRAIS = fGetCodRAIS("VINCRAIS", dsetrat.Fields("pffRAISTpVinculo").Value)
							If Trim(vrCodRAIS) = "" Then
								.VincEmpr = "00"
							Else
								.VincEmpr = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
							End If
						Else
							.VincEmpr = "00"
						End If
						
						' -- Opção/Mês/Ano opção  ...................
						If Not IsDBNull(dsetrat.Fields("pffFGTSDtOpcao").Value) Then
							' A filled FGTS option date gives option '1' with its month and year;
							' without it the option is '2' and the month and year are zeros.
							.Opcao = "1"
							.MesOpcao = VB6Methods.Format6(Month(CDate(dsetrat.Fields("pffFGTSDtOpcao").Value)), "00", 0, 0)
							.AnoOpcao = VB6Methods.Format6(Year(CDate(dsetrat.Fields("pffFGTSDtOpcao").Value)), "0000", 0, 0)
						Else
							.Opcao = "2"
							.MesOpcao = "00"
							.AnoOpcao = "0000"
						End If
						
						' -- Data de desligamento ...................
						If vtVincDifInscr(iIndVinc) = VB6Methods.String6(14, "0") Then
							' The dismissal date comes from fGetDtDeslg for the fourteen-zero
							' inscription and for the last link; earlier links end in their last
							' month.
							retorno = fGetDtDeslg()
						ElseIf iIndVinc = iNroVincDif Then
							retorno = fGetDtDeslg()
						Else
							' For an earlier link, the loop keeps the last month m that carries
							' the code, and history is read as of the first day of m+1. A
							' rescission later than the first of m gives the day before it, so
							' 20/06 with m = 6 gives '1906'; otherwise the last day of m is used,
							' '3006'. Cause '31' is set in every case.
							iNumVinc = 0
							For iInd = 1 To 12
								If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
									iNumVinc = iInd
								End If
							Next iInd
							If iNumVinc <> 0 Then 
								vrDtSaida = VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iNumVinc, CShort(Me.txeAnoRef.Text)) & "/" & VB6Methods.Format6(iNumVinc, "0#", 0, 0) & "/" & Me.txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
								vrDtSaida = VB6VariantMethods.DateAdd6("d", 1, vrDtSaida)
								bBuscaHistPessoa = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, CStr(vrDtSaida), sLotEntrada, sLotSaida, dtRescis)
								If bBuscaHistPessoa = True And dtRescis <> "" Then
									vrDtSaida = VB6Methods.Format6("01/" & VB6Methods.Format6(iNumVinc, "0#", 0, 0) & "/" & Me.txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
									If VB6Methods.Format6(dtRescis, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(vrDtSaida, "yyyy/mm/dd", 0, 0) Then
										dtRescis = VB6VariantMethods.DateAdd6("d", -1, dtRescis)
										.DtDeslig = VB6Methods.Format6(Day(CDate(dtRescis)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dtRescis)), "00", 0, 0)
										.CausaDeslig = "31"
									Else
										.DtDeslig = VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iNumVinc, CShort(Me.txeAnoRef.Text)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vrDtSaida)), "00", 0, 0)
										.CausaDeslig = "31"
									End If
								Else
									.DtDeslig = VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iNumVinc, CShort(Me.txeAnoRef.Text)), "00", 0, 0) & VB6Methods.Format6(iNumVinc, "00", 0, 0)
									.CausaDeslig = "31"
								End If
							Else
								retorno = fGetDtDeslg()
							End If
						End If
						If retorno = -1 Then
							GoTo GeraRAIS2011_SaiErro
						End If
						
						' -- Remunerações ...................
						
						If vtVincDifInscr(iIndVinc) = VB6Methods.String6(14, "0") Then
							' The contractual salary is sought as of dtSaida for the fourteen-zero
							' inscription and for the last link, and as of the last day of the
							' link's last month otherwise; salContr is read below after this call.
							retorno = fGetSalContr(dtSaida)
						ElseIf iIndVinc = iNroVincDif Then
							retorno = fGetSalContr(dtSaida)
						Else
							iNumVinc = 0
							For iInd = 1 To 12
								If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
									iNumVinc = iInd
								End If
							Next iInd
							If iNumVinc <> 0 Then 
								vrDtSaida = VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iNumVinc, CShort(Me.txeAnoRef.Text)) & "/" & VB6Methods.Format6(iNumVinc, "0#", 0, 0) & "/" & Me.txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
								retorno = fGetSalContr(vrDtSaida)
							Else
								retorno = fGetSalContr(dtSaida)
							End If
						End If
						If retorno = -1 Then
							GoTo GeraRAIS2011_SaiErro
						End If
						
						'... Totaliza os dias de afastamento
						If vtVincDifInscr(iIndVinc) = VB6Methods.String6(14, "0") Then
							' Absences for the fourteen-zero inscription are searched from the
							' later of dtEntrada and dtInicio up to dtSaida. Other links cover the
							' first day of their first month to the last day of their last month,
							' or the whole period when no month carries the code.
							If VB6Methods.Format6(dtEntrada, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
								bHistAf = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, dtSaida)
							Else
								bHistAf = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtEntrada, dtSaida)
							End If
						Else
							
							iMesAdmVincAdic = 0
							iMesDesligVincAdic = 0
							For iInd = 1 To 12
								If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
									If iMesAdmVincAdic = 0 Then
										iMesAdmVincAdic = iInd
									End If
									iMesDesligVincAdic = iInd
								End If
							Next iInd
							If iMesAdmVincAdic <> 0 And iMesDesligVincAdic <> 0 Then 
								
								DtCorte = VB6Methods.Format6("01/" & VB6Methods.Format6(iMesAdmVincAdic, "0#", 0, 0) & "/" & Me.txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
								
								vrDtSaida = VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesDesligVincAdic, CShort(Me.txeAnoRef.Text)) & "/" & VB6Methods.Format6(iMesDesligVincAdic, "0#", 0, 0) & "/" & Me.txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
								
								bHistAf = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, DtCorte, vrDtSaida)
								
							Else
								bHistAf = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, DtFinal)
							End If
						End If
						
						' All three absence slots and the day total are cleared first, so a record
						' with no absence history carries zeros instead of the previous record's
						' values.
						.MotAf1 = "00"
						.DtIniAf1 = "0000"
						.DtFimAf1 = "0000"
						.MotAf2 = "00"
						.DtIniAf2 = "0000"
						.DtFimAf2 = "0000"
						.MotAf3 = "00"
						.DtIniAf3 = "0000"
						.DtFimAf3 = "0000"
						.QtdeDiasAf = 0
						
						If bHistAf = True Then
							' Up to three absences are copied in array order into the slots as
							' reason, start ddmm and end ddmm.
							If VB6ArrayMethods.UBound6(vt_RaisAfast, 1) < 4 Then
								For i = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
									If i = 1 Then
										.MotAf1 = vt_RaisAfast(i).MotvoAfa
										.DtIniAf1 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(i).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(i).DtIniAfa)), "00", 0, 0)
										.DtFimAf1 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(i).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(i).DtFimAfa)), "00", 0, 0)
									ElseIf i = 2 Then 
										.MotAf2 = vt_RaisAfast(i).MotvoAfa
										.DtIniAf2 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(i).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(i).DtIniAfa)), "00", 0, 0)
										.DtFimAf2 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(i).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(i).DtFimAfa)), "00", 0, 0)
									ElseIf i = 3 Then 
										.MotAf3 = vt_RaisAfast(i).MotvoAfa
										.DtIniAf3 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(i).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(i).DtIniAfa)), "00", 0, 0)
										.DtFimAf3 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(i).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(i).DtFimAfa)), "00", 0, 0)
									End If
								Next i
							Else
								' With four or more, three passes each mark the unmarked absence
								' with the most days, ties going to the lower index; the marked
								' ones are then written in array order. Days 10, 40, 5, 30, 20
								' mark entries 2, 4 and 5.
								For i = 1 To 3
									maxDiaAfast = 0
									maxAfast = 0
									For Indice = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
										If vt_RaisAfast(Indice).SituaAfa = "" Then
											If vt_RaisAfast(Indice).QtDiaAfa > maxDiaAfast Then
												maxDiaAfast = vt_RaisAfast(Indice).QtDiaAfa
												maxAfast = Indice
											End If
										End If
									Next Indice
									vt_RaisAfast(maxAfast).SituaAfa = "1"
								Next i
								totSitAfa = 0
								For Indice = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
									If vt_RaisAfast(Indice).SituaAfa = "1" Then
										totSitAfa = totSitAfa + 1
										If totSitAfa = 1 Then
											.MotAf1 = vt_RaisAfast(Indice).MotvoAfa
											.DtIniAf1 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(Indice).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(Indice).DtIniAfa)), "00", 0, 0)
											.DtFimAf1 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(Indice).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(Indice).DtFimAfa)), "00", 0, 0)
										ElseIf totSitAfa = 2 Then 
											.MotAf2 = vt_RaisAfast(Indice).MotvoAfa
											.DtIniAf2 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(Indice).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(Indice).DtIniAfa)), "00", 0, 0)
											.DtFimAf2 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(Indice).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(Indice).DtFimAfa)), "00", 0, 0)
										ElseIf totSitAfa = 3 Then 
											.MotAf3 = vt_RaisAfast(Indice).MotvoAfa
											.DtIniAf3 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(Indice).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(Indice).DtIniAfa)), "00", 0, 0)
											.DtFimAf3 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(Indice).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vt_RaisAfast(Indice).DtFimAfa)), "00", 0, 0)
										End If
									End If
								Next Indice
							End If
							' The day total is taken from iTotDiasAfast as it stands after
							' fGetAfast, not counted from the slots.
							.QtdeDiasAf = iTotDiasAfast
						End If
						
						' -- CBO ...................
						' -- Melhoria no processamento da CBO conforme tabela CBO do MTE
						.CBO = If(IsDBNull(cboColab), "000000", VB.Right(VB6Methods.Format6(cboColab, "000000", 0, 0), 6))
						
						' -- Remuneração na data de admissão, desligamento
						'        ou superveniencia de dtAfast
						dSalContr = 0
						' Contractual salary is salContr, plus vlrDiretor for link type '80', plus
						' totComis when pffRAISComissao is 1 or 2; 3000 with a commission of 500
						' gives 3500. This sum is also what the 5 S.M. test compares with Lim5SM.
						dSalContr = salContr
						
						If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
							If dsetrat.Fields("pffRAISTpVinculo").Value = "80" Then
								dSalContr = dSalContr + vlrDiretor
							End If
						End If
						
						If dsetrat.Fields("pffRAISComissao").Value = 1 Or dsetrat.Fields("pffRAISComissao").Value = 2 Then
							dSalContr = dSalContr + totComis
						End If
						.salContr = dSalContr
						
						' -- Valor das remunerações ...................
						
						If vtVinc(1) = vtVincDifCod(iIndVinc) Then
							.RemJan = vtRaisGlo(1, 1)
						Else
							.RemJan = 0
						End If
						
						If vtVinc(2) = vtVincDifCod(iIndVinc) Then
							.RemFev = vtRaisGlo(2, 1)
						Else
							.RemFev = 0
						End If
						
						If vtVinc(3) = vtVincDifCod(iIndVinc) Then
							.RemMar = vtRaisGlo(3, 1)
						Else
							.RemMar = 0
						End If
						
						If vtVinc(4) = vtVincDifCod(iIndVinc) Then
							.RemAbr = vtRaisGlo(4, 1)
						Else
							.RemAbr = 0
						End If
						
						If vtVinc(5) = vtVincDifCod(iIndVinc) Then
							.RemMai = vtRaisGlo(5, 1)
						Else
							.RemMai = 0
						End If
						
						If vtVinc(6) = vtVincDifCod(iIndVinc) Then
							.RemJun = vtRaisGlo(6, 1)
						Else
							.RemJun = 0
						End If
						
						If vtVinc(7) = vtVincDifCod(iIndVinc) Then
							.RemJul = vtRaisGlo(7, 1)
						Else
							.RemJul = 0
						End If
						
						If vtVinc(8) = vtVincDifCod(iIndVinc) Then
							.RemAgo = vtRaisGlo(8, 1)
						Else
							.RemAgo = 0
						End If
						
						If vtVinc(9) = vtVincDifCod(iIndVinc) Then
							.RemSet = vtRaisGlo(9, 1)
						Else
							.RemSet = 0
						End If
						
						If vtVinc(10) = vtVincDifCod(iIndVinc) Then
							.RemOut = vtRaisGlo(10, 1)
						Else
							.RemOut = 0
						End If
						
						If vtVinc(11) = vtVincDifCod(iIndVinc) Then
							.RemNov = vtRaisGlo(11, 1)
						Else
							.RemNov = 0
						End If
						
						If vtVinc(12) = vtVincDifCod(iIndVinc) Then
							.RemDez = vtRaisGlo(12, 1)
						Else
							.RemDez = 0
						End If
						
						' The 13th-salary advance (column 2) and the 13th salary (column 3) are
						' summed over this link's months.
						totAdt13 = 0
						tot13Sal = 0
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								totAdt13 = totAdt13 + vtRaisGlo(iInd, 2)
								tot13Sal = tot13Sal + vtRaisGlo(iInd, 3)
							End If
						Next iInd
						
						.RemAd13 = totAdt13
						.Rem13Sal = tot13Sal
						
						' Advance month: the person's pffRAISMesAdt13Sal when set and non-zero,
						' otherwise the module value mesAdt13; '00' when no advance was paid.
						If totAdt13 <> 0 Then
							If Not IsDBNull(dsetrat.Fields("pffRAISMesAdt13Sal").Value) Then
								If dsetrat.Fields("pffRAISMesAdt13Sal").Value <> 0 Then
									.MesAd13 = VB6Methods.Format6(Trim(dsetrat.Fields("pffRAISMesAdt13Sal").Value), "00", 0, 0)
								Else
									.MesAd13 = VB6Methods.Format6(mesAdt13, "00", 0, 0)
								End If
							Else
								.MesAd13 = VB6Methods.Format6(mesAdt13, "00", 0, 0)
							End If
						Else
							.MesAd13 = VB6Methods.String6(2, "0")
						End If
						
						' Parameter 24 decides whether the 13th-salary month becomes '99'. For the
						' fourteen-zero inscription it comes from the branch; otherwise from the
						' link's GRPS group, falling back to the branch. CR_CodEmpresa is set
						' before each lookup.
						If vtVincDifInscr(iIndVinc) = VB6Methods.String6(14, "0") Then
							CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
							xVarDtDemis = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
						Else
							CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
							xVarDtDemis = CR77Lib.oModObj.CR_fPesqPrGrp(vtVincCodGRPS(iIndVinc), 24)
							If Trim(xVarDtDemis) = "" Then
								xVarDtDemis = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
							End If
						End If
						
						' 13th-month precedence: the person's non-zero pffRAISMes13Sal, then '99'
						' when parameter 24 is 'S', then the module variable mes13Sal (the bare
						' name, not the With member .mes13Sal).
						If tot13Sal <> 0 Then
							If Not IsDBNull(dsetrat.Fields("pffRAISMes13Sal").Value) Then
								If dsetrat.Fields("pffRAISMes13Sal").Value <> 0 Then
									.mes13Sal = VB6Methods.Format6(Trim(dsetrat.Fields("pffRAISMes13Sal").Value), "00", 0, 0)
								ElseIf UCase(xVarDtDemis) = "S" Then
									.mes13Sal = "99"
								Else
									.mes13Sal = VB6Methods.Format6(mes13Sal, "00", 0, 0)
									
									'Ajuste para o caso da empresa ter antecipação do 13 juntamente
									'com as ferias e pagamento no mês seguinte, na RAIS a informação não tem que ser
									'lançada no mês em que o funcionário saiu de férias, mas sim um mes antes.
									If CR77LibLogin.HSIS.CustomID = "CST0027" Then
										' The advance month moves back one when it equals the
										' default 13th month, so both '12' give 11. A non-zero
										' person month never reaches this adjustment.
										If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
											.MesAd13 = Val(.MesAd13) - 1
											If .MesAd13 < 0 Then
												.MesAd13 = 0
											End If
										End If
									End If
									
								End If
							ElseIf UCase(xVarDtDemis) = "S" Then
								.mes13Sal = "99"
							Else
								.mes13Sal = VB6Methods.Format6(mes13Sal, "00", 0, 0)
								
								'Ajuste para o caso da empresa ter antecipação do 13 juntamente
								'com as ferias e pagamento no mês seguinte, na RAIS a informação não tem que ser
								'lançada no mês em que o funcionário saiu de férias, mas sim um mes antes.
								If CR77LibLogin.HSIS.CustomID = "CST0027" Then
									If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
										.MesAd13 = Val(.MesAd13) - 1
										If .MesAd13 < 0 Then
											.MesAd13 = 0
										End If
									End If
								End If
								
							End If
						Else
							.mes13Sal = VB6Methods.String6(2, "0")
						End If
						
						' Race/colour: a stored '0' becomes '1', any other stored value keeps its
						' last character, a null falls back to the last character of txRacaCor,
						' and a blank form field gives a space.
						If Not IsDBNull(dsetrat.Fields("pffRacaCor").Value) Then
							If Trim(dsetrat.Fields("pffRacaCor").Value) = "0" Then
								.RacaCor = "1"
							Else
								.RacaCor = VB.Right(Trim(dsetrat.Fields("pffRacaCor").Value), 1)
							End If
						ElseIf Me.txRacaCor.Text <> "" Then
							.RacaCor = VB.Right(Trim(Me.txRacaCor.Text), 1)
						Else
							.RacaCor = Space(1)
						End If
						
						' -- Defic.Fís. / Tp. Defic ...................
						If Not IsDBNull(dsetrat.Fields("pfiDeficFisico").Value) Then
							
							' Source values 2 and 5 map to 6, and 0, 3 and 4 map to 0. Any other
							' value is translated from pfiTipoDeficiencia through TPDEFIC, giving
							' a space when that is null or untranslated. A null source gives '0'.
							Select Case dsetrat.Fields("pfiDeficFisico").Value
								Case 2, 5
									.DeficFisico = 6
								Case 0, 3, 4
									.DeficFisico = 0
								Case Else
									If Not IsDBNull(dsetrat.Fields("pfiTipoDeficiencia").Value) Then 
										vrTipoDefic = fGetCodRAIS("TPDEFIC", dsetrat.Fields("pfiTipoDeficiencia").Value)
										If Trim(vrTipoDefic) = "" Then
											.DeficFisico = Space(1)
										Else
											.DeficFisico = vrTipoDefic
										End If
									Else
										.DeficFisico = Space(1)
									End If
							End Select
						Else
							.DeficFisico = "0"
						End If
						
						' Global parameter 9 names a user field. The flag is '1' only when the
						' parameter is numeric, the person has the field and its text is 'S' in
						' any case; otherwise it is '2'. Parameters 20 to 28, 47 and 8 below use
						' the same lookup through oEstCUs.
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(9)
						If VB6Methods.IsNumeric6(Trim(sParam)) = False Then ' Código do parametro não num.
							.IndAlvara = "2"
						ElseIf oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
							If UCase(oEstCUs.VcuString) = "S" Then
								.IndAlvara = "1"
							Else
								.IndAlvara = "2"
							End If
						Else
							.IndAlvara = "2"
						End If
						
						' pfiSexo 0 gives '2'; any other value gives '1'.
						If dsetrat.Fields("pfiSexo").Value = 0 Then
							.Sexo = "2"
						Else
							.Sexo = "1"
						End If
						
						' Notice pay totals column 6 over the link's months; AvisoPrevio is a
						' shared variable that is reset here for each record.
						AvisoPrevio = 0
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								AvisoPrevio = AvisoPrevio + vtRaisGlo(iInd, 6)
							End If
						Next iInd
						.AvPrevioInd = AvisoPrevio
						
						' -- Férias Indenizadas
						feriasIndeniz = 0
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 7)
							End If
						Next iInd
						
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(20) ' Férias indenizadas
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								feriasIndeniz = oEstCUs.VcuValorDbl
							End If
						End If
						.ResFerias = feriasIndeniz
						
						' -- HoraExtras
						feriasIndeniz = 0
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 8)
							End If
						Next iInd
						
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(21) ' Horas Extras $
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								feriasIndeniz = oEstCUs.VcuValorDbl
							End If
						End If
						.ResHorExtras = feriasIndeniz
						
						' The count fields (parameters 22, 24 and 26) have no vtRaisGlo column;
						' they stay zero unless the user field supplies an integer.
						feriasIndeniz = 0
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(22) ' Horas Extras Qtd.
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								feriasIndeniz = oEstCUs.VcuValorInt
							End If
						End If
						.ResHorExtrasM = feriasIndeniz
						
						' -- Acrésc.Salarial
						feriasIndeniz = 0
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 9)
							End If
						Next iInd
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(23) ' Acrésc.Salarial
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								feriasIndeniz = oEstCUs.VcuValorDbl
							End If
						End If
						.ResAcrSalar = feriasIndeniz
						
						feriasIndeniz = 0
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(24) ' Qtd.Acrésc Salarial
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								feriasIndeniz = oEstCUs.VcuValorInt
							End If
						End If
						.ResAcrSalarM = feriasIndeniz
						
						' -- Outros Acrésc. Salariais
						feriasIndeniz = 0
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 10)
							End If
						Next iInd
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(25) ' Outr.Acrésc.Salariais
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								feriasIndeniz = oEstCUs.VcuValorDbl
							End If
						End If
						.ResOutrAcrSalar = feriasIndeniz
						
						feriasIndeniz = 0
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(26) ' Qtd.Out.Acrésc.Salariais
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								feriasIndeniz = oEstCUs.VcuValorInt
							End If
						End If
						.ResOutrAcrSalarM = feriasIndeniz
						
						' -- Multa FGTS
						feriasIndeniz = 0
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 11)
							End If
						Next iInd
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(27) ' Multa FGTS
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								feriasIndeniz = oEstCUs.VcuValorDbl
							End If
						End If
						.ResMultaFGTS = feriasIndeniz
						
						' -- Tot. de Desc. Contr. Assoc. de Empregados
						feriasIndeniz = 0
						' Associative contributions (column 12) are split by union. Months of the
						' first union met go to slot 1; months of every other union go to slot 2,
						' whose CNPJ is that of the second union met. Jan U1 10, Feb U2 15, Mar U3
						' 5, Apr U1 10 give slot 1 = 20 for U1 and slot 2 = 20 under U2's CNPJ. A
						' slot with no union gets fourteen zeros.
						ContAssoc1 = 0
						NomSind = ""
						Sind2 = ""
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								If vtRaisGlo(iInd, 12) <> 0 Then
									If NomSind = "" Then
										NomSind = vtVincSind(iInd)
										feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 12)
									ElseIf NomSind = vtVincSind(iInd) Then
										feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 12)
									ElseIf Sind2 = "" Then
										Sind2 = vtVincSind(iInd)
										ContAssoc1 = ContAssoc1 + vtRaisGlo(iInd, 12)
									Else
										ContAssoc1 = ContAssoc1 + vtRaisGlo(iInd, 12)
									End If
								End If
							End If
						Next iInd
						
						.ValorContrAssociativa1 = feriasIndeniz
						If NomSind <> "" Then
							.CNPJContrAssociativa1 = CR77Lib.oModObj.CR_fGetCNPJSind(NomSind)
						Else
							.CNPJContrAssociativa1 = VB6Methods.String6(14, "0")
						End If
						
						.ValorContrAssociativa2 = ContAssoc1
						If Sind2 <> "" Then
							.CNPJContrAssociativa2 = CR77Lib.oModObj.CR_fGetCNPJSind(Sind2)
						Else
							.CNPJContrAssociativa2 = VB6Methods.String6(14, "0")
						End If
						
						' -- Tot. de Contr. Sobd. Salário dos colaboradores
						feriasIndeniz = 0
						NomSind = ""
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 13)
								If vtRaisGlo(iInd, 13) <> 0 Then
									If NomSind = "" Then
										NomSind = vtVincSind(iInd)
									End If
								End If
							End If
						Next iInd
						
						.ValorContrSindical = feriasIndeniz
						If NomSind <> "" Then
							.CNPJContrSindical = CR77Lib.oModObj.CR_fGetCNPJSind(NomSind)
						Else
							.CNPJContrSindical = VB6Methods.String6(14, "0")
						End If
						
						' -- VALOR DA CONTRIBUIÇÃO ASSISTENCIAL ...................
						feriasIndeniz = 0
						NomSind = ""
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 14)
								If vtRaisGlo(iInd, 14) <> 0 Then
									If NomSind = "" Then
										NomSind = vtVincSind(iInd)
									End If
								End If
							End If
						Next iInd
						
						.ValorContrAssistencial = feriasIndeniz
						If NomSind <> "" Then
							.CNPJContrAssistencial = CR77Lib.oModObj.CR_fGetCNPJSind(NomSind)
						Else
							.CNPJContrAssistencial = VB6Methods.String6(14, "0")
						End If
						
						' -- VALOR DA CONTRIBUIÇÃO CONFEDERATIVA ...................
						feriasIndeniz = 0
						NomSind = ""
						For iInd = 1 To 12
							If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
								feriasIndeniz = feriasIndeniz + vtRaisGlo(iInd, 15)
								If vtRaisGlo(iInd, 15) <> 0 Then
									If NomSind = "" Then
										NomSind = vtVincSind(iInd)
									End If
								End If
							End If
						Next iInd
						
						.ValorContrConfederativa = feriasIndeniz
						If NomSind <> "" Then
							.CNPJContrConfederativa = CR77Lib.oModObj.CR_fGetCNPJSind(NomSind)
						Else
							.CNPJContrConfederativa = VB6Methods.String6(14, "0")
						End If
						
						'Código do Município do local de trabalho
						'Esse Campo deve ser preenchido somente para os colaboradores da empresa que estejam
						'trabalhando fora do municipio configurado como sede da empresa (PARGLO_EMP = 14).
						
						.CodMunicipioTrabalho = VB6Methods.String6(7, "0")
						
						' The default of seven zeros set above is replaced only by a non-empty
						' user field named by global parameter 28.
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(28) ' Paramêtro de Indicação de Local de trabalho.
						If VB6Methods.IsNumeric6(Trim(sParam)) Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								If oEstCUs.VcuString <> "" Then 'Se algum código tiver sido lançado como parâmetro de colaborador, sobrepõe. Do contrário, considera o lançado via configuração RAIS.
									.CodMunicipioTrabalho = oEstCUs.VcuString
								End If
							End If
						End If
						
						' -- Horas trabalhadas por mês ...................
						
						If vtVinc(1) = vtVincDifCod(iIndVinc) Then
							' Hours (column 16) round up only when the fraction, formatted to two
							' decimals, exceeds 0.5: 176.75 gives 177, while 176.50 and 176.49
							' give 176. Months that do not carry the link get 0.
							If VB6Methods.Format6(vtRaisGlo(1, 16) - Int(vtRaisGlo(1, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabJan = Int(vtRaisGlo(1, 16)) + 1
							Else
								.HorasTrabJan = Int(vtRaisGlo(1, 16))
							End If
						Else
							.HorasTrabJan = 0
						End If
						
						If vtVinc(2) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(2, 16) - Int(vtRaisGlo(2, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabFev = Int(vtRaisGlo(2, 16)) + 1
							Else
								.HorasTrabFev = Int(vtRaisGlo(2, 16))
							End If
						Else
							.HorasTrabFev = 0
						End If
						
						If vtVinc(3) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(3, 16) - Int(vtRaisGlo(3, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabMar = Int(vtRaisGlo(3, 16)) + 1
							Else
								.HorasTrabMar = Int(vtRaisGlo(3, 16))
							End If
						Else
							.HorasTrabMar = 0
						End If
						
						If vtVinc(4) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(4, 16) - Int(vtRaisGlo(4, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabAbr = Int(vtRaisGlo(4, 16)) + 1
							Else
								.HorasTrabAbr = Int(vtRaisGlo(4, 16))
							End If
						Else
							.HorasTrabAbr = 0
						End If
						
						If vtVinc(5) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(5, 16) - Int(vtRaisGlo(5, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabMai = Int(vtRaisGlo(5, 16)) + 1
							Else
								.HorasTrabMai = Int(vtRaisGlo(5, 16))
							End If
						Else
							.HorasTrabMai = 0
						End If
						
						If vtVinc(6) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(6, 16) - Int(vtRaisGlo(6, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabJun = Int(vtRaisGlo(6, 16)) + 1
							Else
								.HorasTrabJun = Int(vtRaisGlo(6, 16))
							End If
						Else
							.HorasTrabJun = 0
						End If
						
						If vtVinc(7) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(7, 16) - Int(vtRaisGlo(7, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabJul = Int(vtRaisGlo(7, 16)) + 1
							Else
								.HorasTrabJul = Int(vtRaisGlo(7, 16))
							End If
						Else
							.HorasTrabJul = 0
						End If
						
						If vtVinc(8) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(8, 16) - Int(vtRaisGlo(8, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabAgo = Int(vtRaisGlo(8, 16)) + 1
							Else
								.HorasTrabAgo = Int(vtRaisGlo(8, 16))
							End If
						Else
							.HorasTrabAgo = 0
						End If
						
						If vtVinc(9) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(9, 16) - Int(vtRaisGlo(9, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabSet = Int(vtRaisGlo(9, 16)) + 1
							Else
								.HorasTrabSet = Int(vtRaisGlo(9, 16))
							End If
						Else
							.HorasTrabSet = 0
						End If
						
						If vtVinc(10) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(10, 16) - Int(vtRaisGlo(10, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabOut = Int(vtRaisGlo(10, 16)) + 1
							Else
								.HorasTrabOut = Int(vtRaisGlo(10, 16))
							End If
						Else
							.HorasTrabOut = 0
						End If
						
						If vtVinc(11) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(11, 16) - Int(vtRaisGlo(11, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabNov = Int(vtRaisGlo(11, 16)) + 1
							Else
								.HorasTrabNov = Int(vtRaisGlo(11, 16))
							End If
						Else
							.HorasTrabNov = 0
						End If
						
						If vtVinc(12) = vtVincDifCod(iIndVinc) Then
							If VB6Methods.Format6(vtRaisGlo(12, 16) - Int(vtRaisGlo(12, 16)), "#,##0.00", 0, 0) > 0.5 Then
								.HorasTrabDez = Int(vtRaisGlo(12, 16)) + 1
							Else
								.HorasTrabDez = Int(vtRaisGlo(12, 16))
							End If
						Else
							.HorasTrabDez = 0
						End If
						
						' -- Indicação de sindicalizado ...................
						
						If Me.opSindical(0).Value = True Then
							.IndSindicalizado = "1"
						Else
							.IndSindicalizado = "2"
						End If
						
						sParam = CR77Lib.oModObj.CR_fGetParamGlobal(47) ' Paramêtro de Indicação de Sindicalizado
						If VB6Methods.IsNumeric6(Trim(sParam)) = True Then
							If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
								If UCase(oEstCUs.VcuString) = "S" Then
									.IndSindicalizado = "1"
								Else
									.IndSindicalizado = "2"
								End If
							End If
						End If
						
						.MATRIC = dsetrat.Fields("pesMatrExterna").Value
						.CodVinc = vtVincDifCod(iIndVinc)
						
						' A Inscrição Principal é uma informação por filial. Os 7 primeiros dígitos
						' do CNPJ(se empresa) ou CEI(se empreiteira) nº identifica a empresa
						' OBS.: 0, se matriz. 1, se filial A; 2, 3, 4, 5 ... filiais B, C, D, E ....
						
						If dsetrat.Fields("empTipoEmpresa").Value = "1" Then
							.InscrPrinc = VB6Methods.Format6(dsetrat.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
						Else
							.InscrPrinc = VB6Methods.Format6(dsetrat.Fields("filCEINumero").Value, "00000000000000", 0, 0)
						End If
						
						' The link inscription and GRPS code come from the same link index as
						' CodVinc.
						.InscrVinc = vtVincDifInscr(iIndVinc)
						.CodGRPS = vtVincCodGRPS(iIndVinc)
						
						' Problema de calçulo do parâmetro de limite de 5 S.M.(Patronal) ......
						' foi modificado neste ponto........................
						
Testa5SM: 
						' With opPartPAT(0) every record is tallied; otherwise only people whose
						' user field from global parameter 8 is 'S'. The tally finds the
						' vtVincRais entry for this branch and inscription. When none matches, the
						' For leaves iInd one past the end and ReDim Preserve appends the new
						' entry there.
						If opPartPAT.Item(0).Value = True Then 'Patronal
TestaPat: 
							bVinc5SM = False
							For iInd = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
								If vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(iInd).InscrVinc = vtVincDifInscr(iIndVinc) Then
									bVinc5SM = True
									Exit For
								End If
							Next iInd
							If bVinc5SM = False Then
								ReDim Preserve vtVincRais(iInd)
								vtVincRais(iInd).FilialPrinc = CShort(dsetrat.Fields("ratNroFilial").Value)
								vtVincRais(iInd).InscrVinc = vtVincDifInscr(iIndVinc)
							End If
							' A salary above Lim5SM counts in VincAc5SM and flags the record
							' IdVincAc5SM = 1; otherwise it counts in Vinc5SM with IdVinc5SM = 1.
							' With Lim5SM at 2725, a salary of 3500 is above and 2725 itself is
							' within.
							If dSalContr > Lim5SM Then 
								vtVincRais(iInd).VincAc5SM = vtVincRais(iInd).VincAc5SM + 1
								' Remuneração acima do teto ou Complementar
								.IdVincAc5SM = 1
								.IdVinc5SM = 0
							Else
								vtVincRais(iInd).Vinc5SM = vtVincRais(iInd).Vinc5SM + 1
								' Remuneração dentro do Teto
								.IdVincAc5SM = 0
								.IdVinc5SM = 1
							End If
						Else
							' When the parameter is not numeric, the person lacks the field, or
							' the field is not 'S', neither tally is changed for this record.
							sParam = CR77Lib.oModObj.CR_fGetParamGlobal(8)
							If VB6Methods.IsNumeric6(Trim(sParam)) Then
								If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParam))) = True Then
									If UCase(oEstCUs.VcuString) = "S" Then
Testa5SM_Principal:  
										bVinc5SM = False
										For iInd = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
											If vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(iInd).InscrVinc = vtVincDifInscr(iIndVinc) Then
												bVinc5SM = True
												Exit For
											End If
										Next iInd
										If bVinc5SM = False Then
											ReDim Preserve vtVincRais(iInd)
											vtVincRais(iInd).FilialPrinc = CShort(dsetrat.Fields("ratNroFilial").Value)
											vtVincRais(iInd).InscrVinc = vtVincDifInscr(iIndVinc)
										End If
										If dSalContr > Lim5SM Then 
											vtVincRais(iInd).VincAc5SM = vtVincRais(iInd).VincAc5SM + 1
											.IdVincAc5SM = 1
											.IdVinc5SM = 0
										Else
											vtVincRais(iInd).Vinc5SM = vtVincRais(iInd).Vinc5SM + 1
											' Remuneração dentro do Teto
											.IdVincAc5SM = 0
											.IdVinc5SM = 1
										End If
									End If
								End If
							End If
						End If
						
						' Fim da modificação para problema de cálculo de 5 S.M........
						
						'    .. verifica se chave pré-existe. inclui registro .............................
						
						retCRRep = .BuscaChave()
						' BuscaChave runs on the filled key before Salva(1), and its result is
						' kept only in retCRRep; a non-zero Retorno after saving aborts the run.
						.Salva(1)
						If .Retorno <> 0 Then 
							GoTo GeraRAIS2011_SaiErro
						End If
					End With
					VB6Methods.DoEvents6()
					
				End While 
				
' Progress here counts work rows, not link records.
ProxEmp3: 
				
				'...ATUALIZA STATUS NA BARRA DE ANDAMENTO ........................................
				
				vtPorc = vtPorc + 1
				retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/4", vtPorc * iPorc)
				
				dsetrat.MoveNext()
				
			End While 
			
TrataFilEx: 
			
			'... Gera registro negativo para empresas com mais de uma filial sem record
			'... de afastamento, no segundo nivel.
			If Me.chkProcUnif.Value = 0 Then 
				' TrataFilEx, single mode: each branch in vtFil that phase 3 never visited and
				' whose vtPrFil column 9 is 'S' gets a negative record, with person 0, Negativa 1,
				' link 1, the branch number as inscription and a fourteen-zero link inscription.
				For xFil = 1 To NroFil
					If vtFilEx(vtFil(xFil)) = 0 Then
						For lFil = 1 To NroFil
							If vtFil(lFil) = xFil Then Exit For
						Next lFil
						If vtPrFil(xFil, 9) = "S" Then
							With oRais
								.CodEmpresa = sCodEmp
								.NroFilial = vtFil(xFil)
								.CodPessoa = 0
								.Negativa = 1
								.CodEmpresaAnt = sCodEmp
								.NroFilialAnt = vtFil(xFil)
								.CodVinc = 1
								.InscrPrinc = CStr(vtFil(xFil))
								.InscrVinc = VB6Methods.String6(14, "0")
								.CodGRPS = 0
								.IdVinc5SM = 0
								.IdVincAc5SM = 0
								retCRRep = .BuscaChave()
								.Salva(1)
								If .Retorno <> 0 Then 
									GoTo GeraRAIS2011_SaiErro
								End If
							End With
						End If
					End If
					VB6Methods.DoEvents6()
				Next xFil
			Else
				' In unified mode the loop walks the tbEmp entries, tests the unified branch
				' tbFilUni, and marks it visited after writing, so several entries sharing one
				' unified branch yield a single negative record.
				For xFil = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
					If vtFilEx(tbFilUni(xFil)) = 0 Then
						For lFil = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
							If vtFil(lFil) = xFil Then Exit For
						Next lFil
						If vtPrFil(xFil, 9) = "S" Then
							With oRais
								.CodEmpresa = sCodEmp
								.NroFilial = tbFilUni(xFil)
								.CodPessoa = 0
								.Negativa = 1
								.CodEmpresaAnt = sCodEmp
								.NroFilialAnt = tbFilUni(xFil)
								.CodVinc = 1
								.InscrPrinc = CStr(vtFil(xFil))
								.InscrVinc = VB6Methods.String6(14, "0")
								.CodGRPS = 0
								.IdVinc5SM = 0
								.IdVincAc5SM = 0
								retCRRep = .BuscaChave()
								.Salva(1)
								If .Retorno <> 0 Then 
									GoTo GeraRAIS2011_SaiErro
								End If
							End With
							vtFilEx(tbFilUni(xFil)) = 1
						End If
					End If
					VB6Methods.DoEvents6()
				Next xFil
			End If
			
			' Totals and counters are reset per company only in single mode; in global mode they
			' carry over from company to company.
			If Me.chkGlobal.Value = 0 Then 
				vr_Tp1_Tot = 0
				vr_Tp2_Tot = 0
				vrNrSeq = 0
				vrRegDisq = 0
				imp = 0
			End If
			
			'8.............inserção do registro totalizador no arquivo de DEMISSÕES
			sComando = " FROM EMPRESA, FILIAL, RAIS"
			' Phase 4 reads back every RAIS record of this company through its branches. With
			' none, a message is shown and the pass jumps to GeraRAIS2011_FÁ, skipping output for
			' this company.
			sComando = sComando & " WHERE empCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "' AND"
			sComando = sComando & " empCodEmpresa = filCodEmpresa"
			sComando = sComando & " AND filCodEmpresa = raiCodEmpresa"
			sComando = sComando & " AND filNroFilial = raiNroFilial"
			
			iCont = 0
			
			sSql = "SELECT Count(raiCodPessoa) AS C" & sComando
			dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
			iCont = dsetrai.Fields("c").Value
			
			If iCont = 0 Then
				retCRRep = CR77Lib.oErr.CR_Msg(289, 64, "Crítica")
				GoTo GeraRAIS2011_FÁ
			End If
			
			If iCont > 0 Then 
				iPorc = 100 / iCont
				vtPorc = 0
			End If
			
			sSql = "SELECT * " & sComando
			' Sorting by company, branch, link inscription and PIS is what lets the break logic
			' below emit a new record 1 whenever the branch or the inscription changes.
			sSql = sSql & " ORDER BY raiCodEmpresa, raiNroFilial, "
			sSql = sSql & " raiInscrVinc, raiPisPasep ASC"
			dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
			
			retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "", 0)
			
			' iQuebra is reset for each company, so the company's first record always writes a
			' record 1; iNroPrefixo restarts at -1 and sVincAnt is cleared.
			iQuebra = 0
			iNroPrefixo = -1
			sVincAnt = ""
			
			filial_ant = 0
			While Not dsetrai.EOF
				
				' Break logic: the first record writes records 0 and 1. A later branch change
				' restarts iNroPrefixo and writes a new record 1, and an inscription change within
				' the same branch writes a new record 1 without that restart.
				If iQuebra = 0 Then
					iQuebra = 1 ' p/ tratar a quebra e deixar mais legível
					'...Cabeçalho 0-Tipo Admin/Dir/Prefeitura
					If Me.chkGlobal.Value = 1 Then
						' In global mode IdReg0 lets record 0 be written only once for the whole
						' file; in single mode it is written at the start of the company's output.
						If IdReg0 = 0 Then ' zera a flag de impressão do reg.0
							retorno = fGeraReg0()
							If retorno = -1 Then
								GoTo GeraRAIS2011_SaiErro
							Else
								IdReg0 = 1
							End If
						End If
					Else
						retorno = fGeraReg0()
						If retorno = -1 Then
							GoTo GeraRAIS2011_SaiErro
						End If
					End If
					'...Cabeçalho 1-Tipo Empresa
					retorno = fGeraReg1()
					If retorno = -1 Then
						GoTo GeraRAIS2011_SaiErro
					End If
					'... movimenta as vars para poder saber qdo houver quebras
					filial_ant = dsetrai.Fields("raiNroFilial").Value
					sEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
					iFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
					sVincAnt = dsetrai.Fields("raiInscrVinc").Value
				ElseIf dsetrai.Fields("raiNroFilial").Value <> filial_ant Then ' qdo houver alteração do nro. de filial
					'esta parte trata as quebras corretamente reutilizando o
					'cab. para o proprio registro
					iNroPrefixo = -1 'reinicia o nro_de prefixo
					'...MOVIMENTA O REG-1 COM DADOS DE OUTRA FILIAL DO MESMO VINCULO
					retorno = fGeraReg1()
					If retorno = -1 Then
						GoTo GeraRAIS2011_SaiErro
					End If
					filial_ant = dsetrai.Fields("raiNroFilial").Value
					sEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
					iFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
					sVincAnt = dsetrai.Fields("raiInscrVinc").Value
				ElseIf dsetrai.Fields("raiInscrVinc").Value <> sVincAnt Then 'qdo houver alteração do cnpj
					'...MOVIMENTA O REG-1 COM DADOS DE OUTRO VINCULO
					retorno = fGeraReg1()
					If retorno = -1 Then
						GoTo GeraRAIS2011_SaiErro
					End If
					sEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
					iFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
					sVincAnt = dsetrai.Fields("raiInscrVinc").Value
				End If
				
				' Before a detail record, UltTipo 2 with more than 4500 lines in the current part,
				' on any destination but the microcomputer, closes the part with record 9 and
				' switches files. The pushed 1 makes the switch return to TestaIni.
				If UltTipo = 2 Then
					If Me.opMgDest(0).Value = False Then 'Não é MicroComputador
						If vrRegDisq > 4500 Then
							retorno = fGeraReg9()
							If retorno = -1 Then
								GoTo GeraRAIS2011_SaiErro
							End If
							vrNivelPilha.Push(1)
							GoTo GeraRAIS2011_TrocaDiskette
						Else
							GoTo TestaReg2
						End If
					Else
						GoTo TestaReg2
					End If
				Else
					GoTo TestaReg2
				End If
				
TestaIni: 
				' TestaIni: imp = -1 means the user cancelled the diskette prompt, so generation
				' stops; otherwise the new part starts with records 0 and 1 before the pending
				' detail.
				If imp = -1 Then
					GoTo GeraRAIS2011_SaiErro
				End If
Mov2: 
				retorno = fGeraReg0()
				If retorno = -1 Then
					GoTo GeraRAIS2011_SaiErro
				End If
				retorno = fGeraReg1()
				If retorno = -1 Then
					GoTo GeraRAIS2011_SaiErro
				End If
				
TestaReg2: 
				' Negative records write no record 2, but they still trigger the record 1 written
				' by the break logic above.
				If dsetrai.Fields("raiNegativa").Value = 0 Then
					retorno = fGeraReg2()
					If retorno = -1 Then
						GoTo GeraRAIS2011_SaiErro
					End If
				End If
				
GeraRAIS2011_ProxRegTrab: 
				
				'...ATUALIZA STATUS NA BARRA DE ANDAMENTO ........................................
				
				vtPorc = vtPorc + 1
				retCRRep = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "Fase 4/4", vtPorc * iPorc)
				
				dsetrai.MoveNext()
				VB6Methods.DoEvents6()
				
			End While 
			
' End of one company's pass; the zero-record case also jumps here.
GeraRAIS2011_FÁ: 
			
		Loop While Me.chkGlobal.Value = 1
		
' Record 9 is written once, after all companies; normal completion then falls through into the
' cleanup below.
GeraRAIS2011_ÚltimoE: 
		
		'...Registro TOTAL geral
		retorno = fGeraReg9()
		
' Shared exit: resets the progress bar, closes the file only when Op_Arq says it is open, and
' restores the mouse pointer.
GeraRAIS2011_SaiErro: 
		
		'... limpa status da barra de andamento ..............................
		CR77Lib.CR_sResetProgresso()
		
		Me.Refresh()
		
		If Op_Arq = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
		
		MyBase.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
		Exit Sub
		
GeraRAIS2011_Err: 
		
		' Error 32755 is what the dialog raises on cancel with CancelError set; no file is open at
		' that point, so only the pointer is restored.
		If Err.Number = 32755 Then
			MyBase.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
			Exit Sub
		End If
		
		' A not-ready (71) or missing-path (76) error on a later part ends the run. On the first
		' part the file is closed and Resume Verifica starts over from the dialog, repeating every
		' step after it.
		If NumArq > 1 Then
			If Err.Number = 71 Then
				VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
				GoTo GeraRAIS2011_SaiErro
			End If
			If Err.Number = 76 Then
				VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
				GoTo GeraRAIS2011_SaiErro
			End If
		Else
			If Err.Number = 71 Then
				VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
				If Op_Arq = -1 Then
					VB6FileMethods.FileClose6(ArqMagto)
					Op_Arq = 0
				End If
				Resume Verifica
			End If
			If Err.Number = 76 Then
				VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
				If Op_Arq = -1 Then
					VB6FileMethods.FileClose6(ArqMagto)
					Op_Arq = 0
				End If
				Resume Verifica
			End If
		End If
		
		' Other errors go to CR_TrataErros: 4 retries the failing statement with Resume, 5
		' continues after it with Resume Next, and any other answer resets the progress bar and
		' leaves through the cleanup label.
		retCRRep = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Rotina Principal")
		Select Case retCRRep
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		'... limpa status da barra de andamento ..............................
		CR77Lib.CR_sResetProgresso()
		
		Resume GeraRAIS2011_SaiErro
		Resume 
		
' Reached only by GoTo from phase 4. It closes the full part and, on the diskette destination,
' asks for a new disk, where Cancel sets imp = -1 and skips opening a file. Otherwise it opens the
' next part and zeroes the line counter.
GeraRAIS2011_TrocaDiskette: 
		
		If Op_Arq = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
		Op_Arq = 0
		If Me.opMgDest(2).Value = True Then
			retCRRep = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
			If retCRRep = MsgBoxResult.Cancel Then
				imp = -1
				GoTo GeraRAIS2011_RetTroca
			Else
				imp = 0
			End If
		Else
			imp = 0
		End If
		
		' Only opMgDest(1) renames parts: 'RAIS2011.001' becomes 'RAIS2011.002' by replacing the
		' last three characters with NumArq. Other destinations reopen the same path for output.
		NumArq = NumArq + 1
		If Me.opMgDest(1).Value = True Then
			sProc = Mid(sProc, 1, VB6Methods.Len6(sProc) - 3)
			sProc = sProc & VB6Methods.Format6(NumArq, "000", 0, 0)
		End If
		
		' GERA NOVO ARQUIVO.................................................
		
		ArqMagto = VB6FileMethods.FreeFile6(0)
		VB6FileMethods.FileOpen6(ArqMagto, sProc, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
		Op_Arq = -1
		'... ZERA O CONTADOR DE LINHAS DO NOVO ARQUIVO.....................
		vrRegDisq = 0
		
GeraRAIS2011_RetTroca: 
		' Returns to the place recorded by the push; 1 is the only value pushed and leads back to
		' TestaIni. An empty stack raises error 3, which is handled in GeraRAIS2011_Err.
		If vrNivelPilha.Count = 0 Then Err.Raise(3)
		Select Case vrNivelPilha.Pop()
			Case 1
				GoTo TestaIni
		End Select
	End Sub
End Class
