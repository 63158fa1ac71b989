' Generates the DIRF declaration text file from payroll data. After validating the form and asking
' for an output path, it handles each company in turn: the logged-in one, or in global mode every
' company the user may access. For each company it clears the company's declaration rows, then
' fills them through fGrvDirfCol and fGrvDirfExt in four phases: individuals, legal entities,
' external individuals and external legal entities. It then reads the rows back through oDrf to
' write header, retention-code and beneficiary records, and can add health-plan records.
' Previous-record values and the vtDirf/vtDirfGlo grids live at form level and are shared with
' those helpers, so each phase seeds them before its loop and makes one closing call after it.
' Helpers return -1 to jump to LbFim, and a stack of return codes emulates GoSub when output must
' continue in a new file.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f76Dirf2017ES
	Inherits VBLibrary.VB6Form
	
	'------------------------------------------------------------------------------------------------------------------------
	' PROGRAMA : RotAnu                             FORM: F76DIRF
	' DATA     : Agosto/93
	'
	' FUNÇÃO   : GERAÇÃO DE ARQUIVO P/ DECLARAÇÃO - MAGNETICO
	'------------------------------------------------------------------------------------------------------------------------
	Private Sub cmdGera_Click() Handles cmdGera.Click
		' Emulates GoSub/Return for the volume change at ReturnFromGosub. Before jumping there,
		' the caller pushes 1 (resume after a branch split, at Reseta) or 2 (resume after the
		' record limit, at Retoma), and RetornaPilha pops the code to choose the way back.
		Dim stkPilha As New Stack(Of Integer)
		Dim vrArqDest As String
		Dim unid_grav As String
		' -1 while ArqMagto holds an open output file, 0 otherwise. LbReStart, ReturnFromGosub and
		' LbFim test it, so each exit path closes only a file that is actually open.
		Dim ArquivoAberto As Short
		' Set to -1 when the user cancels the floppy swap in ReturnFromGosub. Reseta and Retoma
		' then jump straight to the occurrence report instead of reading more declarations.
		Dim LFim_Dp As Short
		Dim iFlag As Short
		Dim Ret_Erro As Short
		Dim LIndL As Short
		' Despite its name, holds row counts: the Count(*) of each phase query, the declaration
		' count and the health-plan row count. Each one becomes the divisor of vr_Pc_Pr.
		Dim Erro_TABELA As Integer
		Dim ProcSQL As String
		' Progress percentage contributed by one row, 100 divided by the phase's row count. For
		' example, 400 rows give 0.25, so after 200 rows the bar is set to CShort(50) = 50.
		Dim vr_Pc_Pr As Single
		' vr_Mn_Tp and vrCdTpFl split a three-digit subgroup code: the last two digits give the
		' vtDirf column and the first digit its kind.
		Dim vr_Mn_Tp As Short
		Dim vrCdTpFl As Short
		Dim vrDedIRRF As Double
		Dim RendIsen As Double
		' Month of the previous detail row of an external beneficiary. A change of month resets
		' vrDedIRRF, and 0 means no detail row has been read yet.
		Dim MesCod_Rendimento As Short
		' Stays 0 until the company's first declaration row is read. It decides whether the loop
		' writes the opening header records or compares the row against the previous branch and
		' retention code.
		Dim vrQtDecl As Short
		Dim vrQtReg As Integer
		Dim CPFF As String
		Dim vr_Vl_Rb As Double
		' Number of the output volume, starting at 1. The error handler restarts the path choice
		' only while it is still 1, and ReturnFromGosub uses it as the three-digit file suffix.
		Dim vrNrArq As Short
		Dim numAnos As Short
		Dim CPFBenef As String
		Dim sMensagem As String
		'------------------------------------------------------------------------------------------------------------------------
		On Error GoTo TrataErro
        ' Stage marker passed to CR_TrataErros in the error title as 'Ln.: n', so a reported error
        ' shows how far the run got. It is raised step by step from 0 to 27 across validation,
        ' setup and the first person loop.
        Dim tErrFn As Short
        tErrFn = 0

		' The reference year must be between 2010 and 9999; a blank or non-numeric text gives Val
		' 0 and fails. Each validation below selects the SSTab1 tab that holds the bad field and
		' focuses it before leaving.
		If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
			Ret_Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 0
			txeAnoRef.SetFocus()
			Exit Sub
		End If
		' With the second group option chosen, a group name must have been picked before anything
		' is generated.
		If opGrupo(1).Value Then
			If Trim(txDenomGrupo.Text) = "" Then
				Ret_Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 2
				cmdPLst(4).SetFocus()
				Exit Sub
			End If
		End If

		' The first group option fixes the rubric group at 7. vrCodGrupo filters every
		' GRUPAMENTO_RUBRICA query and the subgroup lookups below.
		If opGrupo(0).Value = True Then
            vrCodGrupo = 7
		End If

		If Trim(txNomeResp.Text) = "" Then
			Ret_Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 3
			txNomeResp.SetFocus()
			Exit Sub
		End If

		'chamada da função de validação de Dígito Verificador
		CPFF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
		' A bad CPF is not rejected outright, whether it has 11 characters with a failing check
		' digit or any other length. CR_Msg asks for confirmation, and only a reply of 6 lets
		' generation go on.
		If VB6Methods.Len6(CPFF) = 11 Then
			If Not CR77Lib.oLib.CR_fCalcDgCPF(CPFF) Then
				If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
					SSTab1.Tab = 3
					txeCPF.SetFocus()
					Exit Sub
				End If
			End If
		Else
			If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
				SSTab1.Tab = 3
				txeCPF.SetFocus()
				Exit Sub
			End If
		End If
		' The phone must be typed as prefix-number with a hyphen, both parts numeric. For example,
		' '11-55551234' stores '11' in dddTelefResp and '55551234' in nroTelefResp. Mid with the
		' full text length as its count takes everything after the hyphen.
		LIndL = InStr(txTel.Text, "-")
		If LIndL = 0 Then
			Ret_Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
			SSTab1.Tab = 3
			txTel.SetFocus()
			Exit Sub
		End If
		If Not VB6Methods.IsNumeric6(Mid(txTel.Text, 1, LIndL - 1)) Then
			Ret_Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRf")
			SSTab1.Tab = 3
			txTel.SetFocus()
			Exit Sub

		End If
		If Not VB6Methods.IsNumeric6(Mid(txTel.Text, LIndL + 1, VB6Methods.Len6(txTel.Text))) Then
			Ret_Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
			SSTab1.Tab = 3
			txTel.SetFocus()
			Exit Sub
		End If
		dddTelefResp = Mid(txTel.Text, 1, LIndL - 1)
		nroTelefResp = Mid(txTel.Text, LIndL + 1, VB6Methods.Len6(txTel.Text))

		' The extension is optional, but when present it must be numeric.
		If Trim(txRamalResp.Text) <> "" Then
			If Not VB6Methods.IsNumeric6(Trim(txRamalResp.Text)) Then
				Ret_Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 3
				txRamalResp.SetFocus()
				Exit Sub

			End If

		End If
		' Fax is optional, and a blank fax clears nrofaxResp. When given it must have the same
		' prefix-number form as the phone, but only the part after the hyphen is kept.
		If Trim(txFax.Text) = "" Then
			nrofaxResp = ""
		Else
			LIndL = InStr(txFax.Text, "-")
			If LIndL = 0 Then
				Ret_Erro = CR77Lib.oErr.CR_Msg(375, 16, "RAIS")
				SSTab1.Tab = 3
				txFax.SetFocus()
				Exit Sub
			End If

			If Not VB6Methods.IsNumeric6(Mid(txFax.Text, 1, LIndL - 1)) Then
				Ret_Erro = CR77Lib.oErr.CR_Msg(375, 16, "RAIS")
				SSTab1.Tab = 3
				txFax.SetFocus()
				Exit Sub

			End If
			If Not VB6Methods.IsNumeric6(Mid(txFax.Text, LIndL + 1, VB6Methods.Len6(txFax.Text))) Then
				Ret_Erro = CR77Lib.oErr.CR_Msg(375, 16, "RAIS")
				SSTab1.Tab = 3
				txFax.SetFocus()
				Exit Sub

			End If
			nrofaxResp = Mid(txFax.Text, LIndL + 1, VB6Methods.Len6(txFax.Text))

		End If
		' An event date is required for every declaration situation except the first option.
		If Not opSitDecl(0).Value Then
			If Not VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
				Ret_Erro = CR77Lib.oErr.CR_Msg(22, 16, "Crítica")
				SSTab1.Tab = 4
				txeDataEvento.SetFocus()
				Exit Sub

			End If
		End If

		'chamada da função de validação de Dígito Verificador
		CPFF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
		' Same confirmation rule as the responsible person's CPF, applied here to the CPF on the
		' fourth tab.
		If VB6Methods.Len6(CPFF) = 11 Then
			If Not CR77Lib.oLib.CR_fCalcDgCPF(CPFF) Then
				If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
					SSTab1.Tab = 4
					txeCpfRespEst.SetFocus()
					Exit Sub
				End If
			End If
		Else
			If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
				SSTab1.Tab = 4
				txeCpfRespEst.SetFocus()
				Exit Sub
			End If
		End If

		' Both value fields must be numeric. A non-numeric record limit is silently replaced by 0,
		' which turns off the monitoring messages in the health-plan loop.
		If Not VB6Methods.IsNumeric6(txVal.Text) Then
			Ret_Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 0
			txVal.SetFocus()
			Exit Sub

		End If

		If Not VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
			Ret_Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 0
			txValAnualMinimo.SetFocus()
			Exit Sub

		End If

		If Not VB6Methods.IsNumeric6(txNRegistros.Text) Then
			txNRegistros.Text = 0
		End If

		tErrFn = 1

		' BASE_TABELA_PLANOS - Dezembro/2011 - Tributação sobre Rendimentos dos Trabalhadores
		If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
			' Choosing the abono treatment needs an explicit Yes. Any other answer returns to the
			' second tab without generating.
			sMensagem = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
			sMensagem = sMensagem & " limites e exigências estabelecidos para declaração na DIRF."
			sMensagem = sMensagem & " Você confirma a escolha?"
			If VB6Methods.MsgBox6(sMensagem, MsgBoxStyle.YesNo, "Abono Pecuniário") <> MsgBoxResult.Yes Then
				SSTab1.Tab = 1
				Exit Sub
			End If
		End If


		SSTab1.Tab = 0
		' Subgroup 508 of the chosen group must exist even when it has no rubrics. A blank name
		' from CR_fGetNomeSubGrupo stops the run before any file is opened.
		sDenomOutrRend = CR77Lib.oModObj.CR_fGetNomeSubGrupo(CR77Lib.P_EmpRubrica, vrCodGrupo, 508) '508 - Outros Rendimentos Isentos

		If Trim(sDenomOutrRend) = "" Then
			VB6Methods.MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", MsgBoxStyle.Critical, "Geração DIRF")
			Exit Sub
		End If

		' sExSG108 is blank when subgroup 108 is not defined. That blank later blocks the fallback
		' that derives RendIsen from the dependant count.
		sExSG108 = CR77Lib.oModObj.CR_fGetNomeSubGrupo(CR77Lib.P_EmpRubrica, vrCodGrupo, 108) '108 - Reembolso de Despesas como Dedução do IRRF

		' In global mode the list of companies the user may access is read once. The trailing
		' comma appended here lets the parser at LbProxEmpresa treat every code, the last one
		' included, as ending in a comma.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
			sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.CREmpresa)
			sListaEmp = sListaEmp & ","
		End If
		tErrFn = 2
' Restart point after a drive or path error on the first file. ArquivoAberto = 0 marks that no output
' file is open.
LbReStart: 'Para recomeço do arquivo
		' Re-entered from the error handler after error 71 or 76 on the first file. Any file left
		' open is closed before the save dialog is shown again.
		If ArquivoAberto = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
		ArquivoAberto = 0
		oCmDialog.DialogTitle = "Salva arquivo DIRF como"
		oCmDialog.Filter = "DIRF.TXT"
		oCmDialog.FileName = "DIRF.TXT"
		oCmDialog.InitDir = ""
		oCmDialog.CancelError = True
		' Action = 2 shows the save dialog. With CancelError on, cancelling raises error 32755,
		' which the handler turns into a quiet exit.
		oCmDialog.Action = 2
		VB6Methods.DoEvents6()
		Refresh()

		vrArqDest = oCmDialog.FileName

		' Only the first character of the path is checked. The first two destination options
		' refuse drives A and B, and the third requires one of them; for example, 'A:\DIRF.TXT' is
		' refused under options 0 and 1.
		unid_grav = VB.Left(vrArqDest, 1)
		If opMgDest(0).Value Or opMgDest(1).Value Then
			If unid_grav = "A" Or unid_grav = "B" Then
				Ret_Erro = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
				Exit Sub
			End If
		End If
		If opMgDest(2).Value Then
			If unid_grav <> "A" And unid_grav <> "B" Then
				Ret_Erro = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
				Exit Sub
			End If
		End If
		tErrFn = 3
		' A blank name leaves without opening anything.
		If vrArqDest = "" Then
			Exit Sub
		End If
		' For the second destination or the second processing type, the first file gets the suffix
		' .001. ReturnFromGosub later replaces it with .002, .003 and so on.
		If opMgDest(1).Value Or opTpProc(1).Value Then
			vrArqDest = vrArqDest & ".001"
		End If
		vrNrArq = 1
		ArqMagto = VB6FileMethods.FreeFile6(0)
		' Opens the file for sequential output, replacing any existing file of that name.
		' ArquivoAberto is set only after the open succeeds.
		VB6FileMethods.FileOpen6(ArqMagto, vrArqDest, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 1000)
		ArquivoAberto = -1

		' The hourglass stays until LbFim or the 32755 exit restores the default pointer.
		MousePointer = VBRUN.MousePointerConstants.vbHourglass

		'Carrega Grupamento Dedução p/ Dependente
		tErrFn = 4
		' Runs once, before the company loop. Every helper called from here on reports failure by
		' returning -1; the click then clears the progress bar where needed and jumps to LbFim,
		' which closes the file.
		iFlag = fCargaDedDep()
		If iFlag = -1 Then
			GoTo LbFim
		End If

		tErrFn = 5
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
			' With unified processing, fMontaProcUnif fills tbEmpUnif. Its entries 1 to UBound
			' become the OR list of company codes in every phase query.
			iFlag = fMontaProcUnif()
			If iFlag = -1 Then
				GoTo LbFim
			End If
		End If

		tErrFn = 6
		' In global mode the occurrence, declaration and detail tables are cleared once, for all
		' companies, before the loop. In single-company mode only that company's rows are cleared,
		' later, inside the loop.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then '21/12/09 arq. global 
			With oDrfOcor
				.ExcluiGeral()
			End With
			With oDrf
				.ExcluiGeral()
			End With
			With oDrfDet
				.ExcluiGeral()
			End With

		End If

		' These counters and the sequence number are reset once per run. Single-company mode
		' resets them again before writing, while global mode carries them over, so all companies
		' share one running sequence and record count.
		iIndEmp = 0
		iNrEmpProc = 0
		lgOcorr = 0
		vrRegDisq = 0
		LFim_Dp = 0
		vrNrSeq = 0

		tErrFn = 7
LbProxEmpresa:
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
			'Leitura dos códigos de empresa selecionados
			iIndEmp = iIndEmp + 1 '11/11/03
			' Parses the next code from sListaEmp. iIndEmp moves past the previous comma, InStr
			' finds the next one, and the text between them is the code. With '001,002,', pass one
			' reads '001' and leaves iIndEmp at 4, and pass two starts at 5 and reads '002'. Pass
			' three starts at 9, finds no comma and goes to LbFimEmp.
			LIndL = InStr(iIndEmp, sListaEmp, ",")
			If LIndL = 0 Then
				GoTo LbFimEmp
			End If
			sCodEmp = Mid(sListaEmp, iIndEmp, LIndL - iIndEmp)
			iNrEmpProc = iNrEmpProc + 1
			iIndEmp = LIndL
		Else
			iNrEmpProc = iNrEmpProc + 1
			' Without global mode only the logged-in company is processed, once.
			sCodEmp = CR77LibLogin.HSIS.CodEmpresa
		End If

		tErrFn = 8
		Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

		'------ Montagem do Cabeçalho do arquivo ----------
		'---------------- Header DIRF ---------------------

		iFlag = fPesqPrDirfEmp()
		' fPesqPrDirfEmp and fPesqPrDirfFil must both succeed before any data for the company is
		' read.
		If iFlag = -1 Then
			CR77Lib.CR_sResetProgresso()
			GoTo LbFim
		End If

		tErrFn = 9
		iFlag = fPesqPrDirfFil()
		If iFlag = -1 Then
			CR77Lib.CR_sResetProgresso()
			GoTo LbFim
		End If

		tErrFn = 10
		' Single-company mode clears this company's occurrence, declaration and detail rows and
		' resets lgOcorr, so the run rebuilds them from nothing.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			'Excluindo os registros de ocorrência do arquivo DIRF_OCORR
			With oDrfOcor
				.CodEmpresa = sCodEmp
				.Exclui()
			End With

			'Excluindo os registros do arquivo DIRF
			With oDrf
				.CodEmpresa = sCodEmp
				.Exclui(0)
			End With

			'Excluindo os registros do arquivo DIRF_DETALHE
			With oDrfDet
				.CodEmpresa = sCodEmp
				.Exclui(0)
			End With
			lgOcorr = 0

		End If

		tErrFn = 11
		' Phase 1 covers individuals. The FROM and WHERE text is built once into Sql and reused
		' for both the count and the data query, so the two always cover the same rows.
		Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
		Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
		'96/10/15 - STR_Codigo_Empresa(Devemos informar a empresa que estamos tratando nesta data)
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
		Else
			' Unified processing replaces the single-company filter with a parenthesized OR list.
			' For example, two codes give WHERE (fihCodEmpresa = 'X' OR fihCodEmpresa = 'Y').
			For LIndL = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If LIndL = 1 Then
					Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
				Else
					Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
				End If
			Next LIndL
			Sql = Sql & ")"
		End If
		Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
		Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
		Sql = Sql & " AND tflCodEmpresa = '" & CR77Lib.P_EmpTpFolha & "'"
		Sql = Sql & " AND tppCodRetencao is Not Null"
		Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pfiCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
		' Only people whose contract began by DtFinal and whose payments fall between dtInicio and
		' DtFinal are taken; both dates are formatted for the database class. tppTipoFisJur = 1
		' limits this phase to individuals.
		Sql = Sql & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
		Sql = Sql & " AND tppTipoFisJur = 1"
		Sql = Sql & " AND fihDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
		' For this one customer ID the listed secondary sheet types are left out. The same filter
		' is repeated in the legal-entity and health-plan queries.
		If CR77LibLogin.HSIS.CustomID = "CST0071" Then
			Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
		End If

		Erro_TABELA = 0
		ProcSQL = "SELECT Count(*) AS C" & Sql
		dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)
		tErrFn = 12
		If Not dsethea.EOF Then
			' Prefixing '0' turns a Null count into '0' and a count of 25 into '025'; both convert
			' to numbers on assignment.
			Erro_TABELA = 0 & dsethea.Fields("c").Value
		End If
		' With no rows the phase is skipped. The fields below are read without an EOF check, so
		' this count guard is what ensures a first row exists.
		If Erro_TABELA = 0 Then
			GoTo ProxEmpPessoaFisica
		End If

		tErrFn = 13
		vr_Pc_Pr = 100 / Erro_TABELA
		vrQtReg = 0
		ProcSQL = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
		ProcSQL = ProcSQL & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
		ProcSQL = ProcSQL & " PESSOA_FISICA.pfiCPFNumeroDigito"
		ProcSQL = ProcSQL & Sql
		' Sorting by company, retention code, CPF, person and payment date keeps each person's
		' sheets together under one retention code.
		ProcSQL = ProcSQL & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
		ProcSQL = ProcSQL & " fihCodPessoa, fihDataPagto ASC"
		dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)

		tErrFn = 14
		Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

		tErrFn = 15
		' With the first option the branch number is used as is; otherwise it is translated
		' through vtRegRec.
		If opRegRec(0).Value Then
			filialAtu = dsethea.Fields("fihNroFilial").Value 'Caso W
		Else
			filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value) 'Casos X, Y e Z
		End If

		tErrFn = 16
		' Seeds the shared previous-record values from the first row: branch, retention code,
		' person, name, external registration and identifier. fGrvDirfCol therefore starts with
		' them equal to the first person. A blank or Null CPF is held as an empty string.
		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("tppCodRetencao").Value
		codPesAnt = dsethea.Fields("fihCodPessoa").Value
		nomeAnt = dsethea.Fields("mteNomeExtenso").Value
		matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
		If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
			identifAnt = ""
		Else
			identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
		End If
		identifAtu = identifAnt

		'--- inicialização de variáveis
		For LIndL = 1 To 14
			For vr_Mn_Tp = 1 To 13 * 20
				vtDirfGlo(LIndL, vr_Mn_Tp) = 0
			Next vr_Mn_Tp
		Next LIndL
		For LIndL = 1 To 12
			vtDedINSS(1, LIndL) = 0
			vtDedINSS(2, LIndL) = 0
		Next LIndL
		DedTotINSS = 0
		DedParcINSS = 0
		RendSal = 0
		RendFer = 0
		RendPL = 0
		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0

		tErrFn = 17
		' One pass per payroll sheet header of a person.
		Do While Not dsethea.EOF()
			'Verificar CPF OK
			'PFI_Numero_Digito - 12/03/97
			If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
				'Gera ocorrência CPF inválido
				If fGravaOccor(1) = -1 Then
					CR77Lib.CR_sResetProgresso()
					GoTo LbFim
				End If
				GoTo ProxRegPessoaFisica
			End If
			'Verificando a Situação da Empresa, Utilizada ou não.
			tErrFn = 18
			' With the fourth situation option, sheets from branches marked 'N' in vtSitEst are
			' skipped.
			If opSitEst(3).Value = True Then
				If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
					GoTo ProxRegPessoaFisica
				End If
			End If
			'@@@@@@@@@   1) RENDIMENTOS E IR RETIDO    @@@@@@@@@@@@
			tErrFn = 19
			' Totals this sheet's rubrics per subgroup of the chosen group, each value scaled by
			' grrFatorMultipl / grrFatorDivisao. The six header fields select exactly this sheet's
			' details. For database class 4 the value is cast to double before multiplying.
			Sql = "SELECT grrCodSubGrupo,"
			If CR77LibLogin.HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR" ' 22/12/2008
			Else
				Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
			End If
			Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
			Sql = Sql & " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
			Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
			Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
			Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
			Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
			Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
			'96/10/08 Incluindo relacionamento Ficha Detalhe com GRUPAMENTO_RUBRICA via ficha_detalhe
			Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY grrCodSubGrupo"
			Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
			dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

			' vtDirf has 13 rows by 260 columns, with row 13 kept apart from the 12 months. It
			' starts at zero for each sheet, together with the per-sheet deduction and income
			' values.
			For LIndL = 1 To 13
				For vr_Mn_Tp = 1 To 13 * 20
					vtDirf(LIndL, vr_Mn_Tp) = 0
				Next vr_Mn_Tp
			Next LIndL
			vrDedIRRF = 0
			RendIsen = 0
			DedTotINSS = 0
			DedParcINSS = 0
			RendSal = 0
			RendFer = 0
			RendPL = 0
            tErrFn = 20
			Do While Not dsetdet.EOF()

				' Prefixing '0' turns a Null sum into 0 before CR_fFormataValor.
				vr_Vl_Rb = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
				'Verificando os Códigos de Rubrica           (60/00,13)
				If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
					' Subgroups 101 to 108 hold single values: 101 sets vrDedIRRF, 102 DedTotINSS,
					' 103 DedParcINSS, 104 to 106 RendSal, RendFer and RendPL (a negative value
					' becomes 0), and 108 RendIsen. Subgroup 107 has no branch, and its leading
					' digit 1 matches no kind below, so it is ignored.
					vrDedIRRF = vr_Vl_Rb
				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
					DedTotINSS = vr_Vl_Rb

				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
					DedParcINSS = vr_Vl_Rb
				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
					RendSal = If(vr_Vl_Rb > 0, vr_Vl_Rb, 0)

				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
					RendFer = If(vr_Vl_Rb > 0, vr_Vl_Rb, 0)

				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
					'Verifica o tratamento a ser dado para o Abono Pecuniário (BASE_TABELA_PLANOS - Dezembro/2011)
					If Val(txeAnoRef.Text) < 2013 Then
						' From reference year 2013 on, subgroup 106 contributes nothing.
						RendPL = If(vr_Vl_Rb > 0, vr_Vl_Rb, 0)  'Tratamento para o exercício de 2010 - abono tributado
					Else
						RendPL = 0  'Tratamento para o exercício de 2013 - sem tratamento do abono pecuniário!
					End If

				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then '108 - Reembolso de Despesas como Dedução do IRRF
					RendIsen = vr_Vl_Rb

				Else
					' Other codes are formatted as three digits: the first digit is the kind and
					' the last two the column. Kind 2 goes to the payment month's row at that
					' column (215 → column 15), kind 3 to row 13, and kind 5 to the column plus 20
					' (505 → 25). Kind 1 and kinds 6 to 9 store nothing.
					LIndL = Month(dsethea.Fields("fihDataPagto").Value)
					vr_Mn_Tp = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)) 'Mês
					vrCdTpFl = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)) 'Cd. Tipo
					If vrCdTpFl = 2 Then
						vtDirf(LIndL, vr_Mn_Tp) = vr_Vl_Rb
					ElseIf vrCdTpFl = 3 Then
						vtDirf(13, vr_Mn_Tp) = vr_Vl_Rb

					ElseIf vrCdTpFl = 4 Then
						' Kind 4 normally lands at the column plus 30 (431 → 61). Codes 451 to 480
						' map to columns from 131 instead: 453 goes to the month row at 53 − 50 +
						' 130 = 133. The listed codes 452, 455 … 479 go to row 13 one column
						' lower, so 452 → 131, sharing the column of 451.
						If dsetdet.Fields("grrCodSubGrupo").Value >= 451 And dsetdet.Fields("grrCodSubGrupo").Value <= 480 Then '451 a 480 
							'Tratamento especial para os campos: Depósitos Judiciais Contr. Prev. Órgão Público
							Select Case dsetdet.Fields("grrCodSubGrupo").Value
								Case 452, 455, 458, 461, 464, 467, 470, 473, 476, 479
									vtDirf(13, vr_Mn_Tp - 1 - 50 + 130) = vr_Vl_Rb
								Case Else
									vtDirf(LIndL, vr_Mn_Tp - 50 + 130) = vr_Vl_Rb
							End Select

						Else
							'Outros valores dos rendimentos(31 a 80)
							vtDirf(LIndL, vr_Mn_Tp + 30) = vr_Vl_Rb
						End If

					ElseIf vrCdTpFl = 5 Then 'IRF, IRRF

						vtDirf(LIndL, vr_Mn_Tp + 20) = vr_Vl_Rb

					End If

				End If

				tErrFn = 21
				dsetdet.MoveNext()

			Loop 'LOOP PRINCIPAL
			tErrFn = 22
			' A sheet of folha type 4 leaves nothing in its payment month. Columns 1 to 3 and 5 to
			' 7 are added into row 13 and cleared, and RendSal, RendFer and RendPL are zeroed.
			' Column 4 is untouched here because the deduction is written after this step.
			LIndL = Month(dsethea.Fields("fihDataPagto").Value)
			tErrFn = 23
			If dsethea.Fields("tflTipoFolha").Value = 4 Then
				'17/02/03
				'Em casos de folha 13. não armazenar valores contidos em vtDirf(mês, x) vindo da prog. PlaAnu01.
				vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(LIndL, 1)
				vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(LIndL, 2)
				vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(LIndL, 3)
				vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(LIndL, 5)
				vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(LIndL, 6)
				vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(LIndL, 7)

				vtDirf(LIndL, 1) = 0
				vtDirf(LIndL, 2) = 0
				vtDirf(LIndL, 3) = 0
				vtDirf(LIndL, 5) = 0
				vtDirf(LIndL, 6) = 0
				vtDirf(LIndL, 7) = 0
				RendSal = 0
				RendFer = 0
				RendPL = 0
			End If

			tErrFn = 24
			'Verificando Deduções do IR Dependente (Rend. Trib.)
			If vrDedIRRF = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
				vrDedIRRF = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
			End If

			'Verificando o Reembolso de Despesas como Dedução do IRRF
			If RendIsen = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
				RendIsen = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
			End If

			tErrFn = 25
			' The deduction and the reimbursement are recorded only against columns that carry
			' income. Column 4 is set when column 1 is positive, in the month row and in row 13;
			' column 34 is set when column 31 is positive.
			If vtDirf(LIndL, 1) > 0 Then
				vtDirf(LIndL, 4) = vrDedIRRF
			End If

			If vtDirf(13, 1) > 0 Then
				vtDirf(13, 4) = vrDedIRRF
			End If
			'outr.rend.isentos
			If vtDirf(LIndL, 31) > 0 Then
				vtDirf(LIndL, 34) = RendIsen 'Gravando valor 108 - Reembolso de Despesas como Dedução do IRRF
			End If

			tErrFn = 26
			' Hands the sheet to fGrvDirfCol(0, 1). The matching call with first argument 1 runs
			' once after the loop, when no row remains.
			If fGrvDirfCol(0, 1) = -1 Then
				CR77Lib.CR_sResetProgresso()
				GoTo LbFim
			End If
ProxRegPessoaFisica:
			' Reached by processed and skipped rows alike, so the bar reaches 100 only after every
			' row.
			vrQtReg = vrQtReg + 1

			Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/6", CShort(vrQtReg * vr_Pc_Pr))


			tErrFn = 27
			dsethea.MoveNext()
		Loop 'LOOP SECUND
		If fGrvDirfCol(1, 1) = -1 Then
			CR77Lib.CR_sResetProgresso()
			GoTo LbFim
		End If

ProxEmpPessoaFisica:

		'95/12/18
		'Select Pessoa Jurídica
		Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
		' Phase 2 covers legal entities (tppTipoFisJur = 2, CNPJ from PESSOA_JURIDICA). It follows
		' the same count, seed and loop pattern as phase 1 and writes through fGrvDirfCol(…, 2).
		' There is no TIPOFOLHA join, so no folha-type move into row 13.
		Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
		Else
			For LIndL = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If LIndL = 1 Then
					Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
				Else
					Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
				End If
			Next LIndL
			Sql = Sql & ")"
		End If

		Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
		Sql = Sql & " AND tppCodRetencao is Not Null"
		Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pjuCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
		Sql = Sql & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
		Sql = Sql & " AND tppTipoFisJur = 2"
		Sql = Sql & " AND fihDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
		If CR77LibLogin.HSIS.CustomID = "CST0071" Then
			Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
		End If
		Erro_TABELA = 0
		ProcSQL = "SELECT Count(*) AS C" & Sql
		dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)
		If Not dsethea.EOF Then
			Erro_TABELA = 0 & dsethea.Fields("c").Value
		End If
		' With no legal-entity sheets, the run skips straight to the external beneficiaries.
		If Erro_TABELA = 0 Then
			GoTo ProxSetFinanc2
		End If
		vr_Pc_Pr = 100 / Erro_TABELA
		vrQtReg = 0
		ProcSQL = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
		ProcSQL = ProcSQL & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
		ProcSQL = ProcSQL & " PESSOA_JURIDICA.pjuCGCCompleto"
		ProcSQL = ProcSQL & Sql
		ProcSQL = ProcSQL & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
		ProcSQL = ProcSQL & " fihCodPessoa, fihDataPagto ASC"
		dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)
		Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

		If opRegRec(0).Value Then
			filialAtu = dsethea.Fields("fihNroFilial").Value 'Caso W
		Else
			filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value) 'Casos X, Y e Z
		End If
		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("tppCodRetencao").Value
		codPesAnt = dsethea.Fields("fihCodPessoa").Value
		nomeAnt = dsethea.Fields("mteNomeExtenso").Value
		matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
		If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
			identifAnt = ""
		Else
			identifAnt = dsethea.Fields("pjuCGCCompleto").Value
		End If
		identifAtu = identifAnt
		' Only vtDirfGlo and the month markers are reset for this phase.
		For LIndL = 1 To 14
			For vr_Mn_Tp = 1 To 13 * 20
				vtDirfGlo(LIndL, vr_Mn_Tp) = 0
			Next vr_Mn_Tp
		Next LIndL

		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0

		Do While Not dsethea.EOF()

			' A missing CNPJ records occurrence type 1, as a missing CPF does, and skips the
			' sheet.
			If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then

				'Gera ocorrência CNPJ inválido
				If fGravaOccor(1) = -1 Then
					CR77Lib.CR_sResetProgresso()
					GoTo LbFim
				End If
				GoTo ProxFichaFinanc
			End If
			'Verificando a Situação da Empresa, Utilizada ou não.
			If opSitEst(3).Value = True Then
				If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
					GoTo ProxFichaFinanc
				End If
			End If

			Sql = "SELECT grrCodSubGrupo,"
			If CR77LibLogin.HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR" ' 22/12/2008
			Else
				Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
			End If
			Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
			Sql = Sql & " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
			Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
			Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
			Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
			Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
			Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
			'96/10/08 Incluindo relacionamento Ficha Detalhe com GRUPAMENTO_RUBRICA via ficha_detalhe
			Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY grrCodSubGrupo"
			Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
			dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

			For LIndL = 1 To 13
				For vr_Mn_Tp = 1 To 13 * 20
					vtDirf(LIndL, vr_Mn_Tp) = 0
				Next vr_Mn_Tp
			Next LIndL
			Do While Not dsetdet.EOF()
				'Tratamento para Floating Point error
				vr_Vl_Rb = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
				' Legal entities keep only kind 2 at columns 1 and 3, kind 4 at the column plus 30
				' and kind 5 at the column plus 20. Subgroups 101 to 108 and kind 3 get no
				' handling, so 104 stores nothing and 301 is dropped.
				LIndL = Month(dsethea.Fields("fihDataPagto").Value)
				vr_Mn_Tp = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
				vrCdTpFl = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
				If vrCdTpFl = 2 Then
					If vr_Mn_Tp = 1 Then '01
						vtDirf(LIndL, vr_Mn_Tp) = vr_Vl_Rb
					ElseIf vr_Mn_Tp = 3 Then '03
						vtDirf(LIndL, vr_Mn_Tp) = vr_Vl_Rb
					End If

				ElseIf vrCdTpFl = 4 Then
					vtDirf(LIndL, vr_Mn_Tp + 30) = vr_Vl_Rb
				ElseIf vrCdTpFl = 5 Then
					vtDirf(LIndL, vr_Mn_Tp + 20) = vr_Vl_Rb
				End If

				dsetdet.MoveNext()
			Loop

			'16/02/87 Grava registros
			If fGrvDirfCol(0, 2) = -1 Then
				CR77Lib.CR_sResetProgresso()
				GoTo LbFim
			End If
ProxFichaFinanc:
			vrQtReg = vrQtReg + 1

			Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/6", CShort(vrQtReg * vr_Pc_Pr))

			dsethea.MoveNext()
		Loop


		If fGrvDirfCol(1, 2) = -1 Then
			CR77Lib.CR_sResetProgresso()
			GoTo LbFim
		End If
ProxSetFinanc2:
		'BENEFICIÁRIO RELACIONADO À RENDIMENTOS ISENTOS NÃO TRIBUTÁVEIS
		'PESSOA FÍSICA
		Sql = " FROM BENEF_EXT_HEADER"
		' Phase 3 covers external individual beneficiaries from BENEF_EXT_HEADER, for the
		' reference year and behTipoPessoa = 1. Their details carry their own month in bedMesRef,
		' so values are placed by that month rather than by a payment date.
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
		Else
			For LIndL = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If LIndL = 1 Then
					Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
				Else
					Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
				End If
			Next LIndL
			Sql = Sql & ")"
		End If

		Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
		Sql = Sql & " AND behTipoPessoa = 1" 'Pessoa Física

		Erro_TABELA = 0
		ProcSQL = "SELECT Count(*) AS C" & Sql
		dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)
		If Not dsethea.EOF Then
			Erro_TABELA = 0 & dsethea.Fields("c").Value
		End If
		If Erro_TABELA = 0 Then
			GoTo ProxBeneficExtPessoaJur
		End If

		vr_Pc_Pr = 100 / Erro_TABELA
		vrQtReg = 0
		'From beneficiário externo
		ProcSQL = "SELECT * "
		ProcSQL = ProcSQL & Sql
		' Sorted by company, branch, retention code, CPF and beneficiary code.
		ProcSQL = ProcSQL & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
		ProcSQL = ProcSQL & " behCodBenefExt ASC"
		dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)


		Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

		If opRegRec(0).Value Then
			filialAtu = dsethea.Fields("behNroFilial").Value 'Caso W
		Else
			filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value) 'Casos X, Y e Z
		End If

		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("behCodRetencao").Value
		codPesAnt = dsethea.Fields("behCodBenefExt").Value
		nomeAnt = dsethea.Fields("behNomeBenef").Value
		' The beneficiary code also fills matrExtAnt for external beneficiaries.
		matrExtAnt = codPesAnt '09/07/97
		If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
			identifAnt = ""
		Else
			identifAnt = dsethea.Fields("behCPF").Value
		End If
		identifAtu = identifAnt
		For LIndL = 1 To 14
			For vr_Mn_Tp = 1 To 13 * 20
				vtDirfGlo(LIndL, vr_Mn_Tp) = 0
			Next vr_Mn_Tp
		Next LIndL

		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0
		RendSal = 0
		RendFer = 0
		RendPL = 0
		Do While Not dsethea.EOF()
			' A missing CPF records occurrence type 2 for external beneficiaries.
			If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
				'Gera ocorrência CPF inválido
				If fGravaOccor(2) = -1 Then
					CR77Lib.CR_sResetProgresso()
					GoTo LbFim
				End If
				GoTo ProxBeneficExtPessoaFis
			End If
			'Verificando a Situação da Empresa, Utilizada ou não.
			If opSitEst(3).Value = True Then
				If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
					GoTo ProxBeneficExtPessoaFis
				End If
			End If

			' Groups the details by month and subgroup, sorted by month, so each month's rows
			' arrive together.
			Sql = "SELECT bedMesRef, grrCodSubGrupo,"
			If CR77LibLogin.HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR" '27/01/2010
			Else
				Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
			End If
			Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
			Sql = Sql & " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
			Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
			Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
			Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
			Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value

			Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
			Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
			dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
			For LIndL = 1 To 13
				For vr_Mn_Tp = 1 To 13 * 20
					vtDirf(LIndL, vr_Mn_Tp) = 0
				Next vr_Mn_Tp
			Next LIndL

			vrDedIRRF = 0
			RendIsen = 0
			MesCod_Rendimento = 0
			RendSal = 0
			RendFer = 0
			RendPL = 0

			' iMesBE starts at the first detail month, or 0 when there are none, so the first row
			' is not taken as a month change.
			If Not dsetdet.EOF Then
				iMesBE = dsetdet.Fields("bedMesRef").Value
			Else
				iMesBE = 0
			End If

			'BANCO DE DADOS SEM BENEFICIÁRIOS RELACIONADOS
			Do While Not dsetdet.EOF()
				'Quebra mês e Verificação de diferença do mês
				If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
					'Gravar  DIRF Mês Diferente ou primeiro Mês 
					If fGrvDirfExt(0, 1) = -1 Then
						CR77Lib.CR_sResetProgresso()
						GoTo LbFim
					End If
					' Once a change of bedMesRef has been handed to fGrvDirfExt(0, 1) with the
					' earlier month still in vtDirf, the new month becomes current. vtDirf is not
					' cleared at a break, since each month writes its own row.
					iMesBE = dsetdet.Fields("bedMesRef").Value
				End If
				' vrDedIRRF belongs to one month, and the first row of a new month clears it.
				' Month 3 rows 101 then 201 keep the deduction; the first month 4 row resets it to
				' 0.
				If dsetdet.Fields("bedMesRef").Value <> MesCod_Rendimento Then
					vrDedIRRF = 0
				End If
				LIndL = dsetdet.Fields("bedMesRef").Value
				MesCod_Rendimento = LIndL

				'Tratamento para Floating Point error
				vr_Vl_Rb = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
				If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then '101
					vrDedIRRF = vr_Vl_Rb

				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
					RendSal = If(vr_Vl_Rb > 0, vr_Vl_Rb, 0)
				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
					RendFer = If(vr_Vl_Rb > 0, vr_Vl_Rb, 0)
				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
					'Verifica o tratamento a ser dado para o Abono Pecuniário (BASE_TABELA_PLANOS - Dezembro/2011)
					If Val(txeAnoRef.Text) < 2013 Then
						RendPL = If(vr_Vl_Rb > 0, vr_Vl_Rb, 0)  'Tratamento para o exercício de 2010 - abono tributado
					Else
						RendPL = 0  'Tratamento para o exercício de 2013 - sem tratamento do abono pecuniário!
					End If

				ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then '108 - Reembolso de Despesas como Dedução do IRRF
					RendIsen = vr_Vl_Rb

				Else
					' Same digit split as phase 1, except that the row is bedMesRef instead of the
					' payment month and codes 451 to 480 get no special columns.
					vr_Mn_Tp = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
					vrCdTpFl = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
					If vrCdTpFl = 2 Then
						vtDirf(LIndL, vr_Mn_Tp) = vr_Vl_Rb
					ElseIf vrCdTpFl = 3 Then
						vtDirf(13, vr_Mn_Tp) = vr_Vl_Rb
					ElseIf vrCdTpFl = 4 Then
						vtDirf(LIndL, vr_Mn_Tp + 30) = vr_Vl_Rb
					ElseIf vrCdTpFl = 5 Then
						vtDirf(LIndL, vr_Mn_Tp + 20) = vr_Vl_Rb
					End If
				End If
				'QUEBRA MENSAL
				If MesCod_Rendimento Then
					LIndL = MesCod_Rendimento

					If vtDirf(LIndL, 1) > 0 Then
						vtDirf(LIndL, 4) = vrDedIRRF
					End If
					If vtDirf(13, 1) > 0 Then
						vtDirf(13, 4) = vrDedIRRF
					End If
					If vtDirf(LIndL, 31) > 0 Then 'outr.rend.isentos
						vtDirf(LIndL, 34) = RendIsen 'Gravando valor 108 - Reembolso de Despesas como Dedução do IRRF
					End If

				End If

				dsetdet.MoveNext()
			Loop

			'Grava registros
			If fGrvDirfExt(0, 1) = -1 Then
				CR77Lib.CR_sResetProgresso()
				GoTo LbFim
			End If

ProxBeneficExtPessoaFis:
			vrQtReg = vrQtReg + 1

			Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/6", CShort(vrQtReg * vr_Pc_Pr))


			dsethea.MoveNext()
			' Yields to the UI between beneficiaries.
			VB6Methods.DoEvents6()
		Loop


		If fGrvDirfExt(1, 1) = -1 Then
			CR77Lib.CR_sResetProgresso()
			GoTo LbFim
		End If

ProxBeneficExtPessoaJur:
		Sql = " FROM BENEF_EXT_HEADER"
		' Phase 4 covers external legal-entity beneficiaries (behTipoPessoa = 2, behCGC). It
		' follows phase 3's pattern but writes through fGrvDirfExt(…, 2), uses the restricted
		' column set of phase 2 and makes no month-change call.
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
		Else
			For LIndL = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If LIndL = 1 Then
					Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
				Else
					Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
				End If
			Next LIndL
			Sql = Sql & ")"
		End If

		Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
		Sql = Sql & " AND behTipoPessoa = 2" 'Pessoa Jurídica

		Erro_TABELA = 0
		ProcSQL = "SELECT Count(*) AS C" & Sql
		dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)
		If Not dsethea.EOF Then
			Erro_TABELA = 0 & dsethea.Fields("c").Value
		End If
		If Erro_TABELA = 0 Then
			GoTo ProxSetFinanc5
		End If

		vr_Pc_Pr = 100 / Erro_TABELA
		vrQtReg = 0
		'From beneficiário externo
		ProcSQL = "SELECT * "
		ProcSQL = ProcSQL & Sql
		ProcSQL = ProcSQL & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
		ProcSQL = ProcSQL & " behCodBenefExt ASC"
		dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)

		Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

		If opRegRec(0).Value Then
			filialAtu = dsethea.Fields("behNroFilial").Value 'Caso W
		Else
			filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value) 'Casos X, Y e Z
		End If

		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("behCodRetencao").Value
		codPesAnt = dsethea.Fields("behCodBenefExt").Value
		nomeAnt = dsethea.Fields("behNomeBenef").Value
		matrExtAnt = codPesAnt '09/07/97
		If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
			identifAnt = ""

		Else
			identifAnt = dsethea.Fields("behCGC").Value
		End If
		identifAtu = identifAnt

		For LIndL = 1 To 14
			For vr_Mn_Tp = 1 To 13 * 20
				vtDirfGlo(LIndL, vr_Mn_Tp) = 0
			Next vr_Mn_Tp
		Next LIndL

		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0

		Do While Not dsethea.EOF()

			' A missing CNPJ records occurrence type 2 and skips the beneficiary.
			If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then

				'Gera ocorrência CNPJ inválido
				If fGravaOccor(2) = -1 Then
					CR77Lib.CR_sResetProgresso()
					GoTo LbFim
				End If

				GoTo ProxBeneficExtPessoaJur2
			End If

			'Verificando a Situação da Empresa, Utilizada ou não.
			If opSitEst(3).Value = True Then
				If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
					GoTo ProxBeneficExtPessoaJur2
				End If
			End If

			Sql = "SELECT bedMesRef, grrCodSubGrupo,"
			If CR77LibLogin.HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR" ' 22/12/2008
			Else
				Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
			End If
			Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
			Sql = Sql & " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
			Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
			Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
			Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
			Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
			Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
			Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
			dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

			For LIndL = 1 To 13
				For vr_Mn_Tp = 1 To 13 * 20
					vtDirf(LIndL, vr_Mn_Tp) = 0
				Next vr_Mn_Tp
			Next LIndL
			Do While Not dsetdet.EOF()
				'Tratamento para Floating Point error
				vr_Vl_Rb = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
				' The row comes from bedMesRef, as in phase 3.
				LIndL = dsetdet.Fields("bedMesRef").Value
				vr_Mn_Tp = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
				vrCdTpFl = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
				'Verificando os Códigos de Rubrica           (60/002,13)
				If vrCdTpFl = 2 Then
					If vr_Mn_Tp = 1 Then
						vtDirf(LIndL, vr_Mn_Tp) = vr_Vl_Rb
					ElseIf vr_Mn_Tp = 3 Then '03
						vtDirf(LIndL, vr_Mn_Tp) = vr_Vl_Rb
					End If

				ElseIf vrCdTpFl = 4 Then
					vtDirf(LIndL, vr_Mn_Tp + 30) = vr_Vl_Rb
				ElseIf vrCdTpFl = 5 Then
					vtDirf(LIndL, vr_Mn_Tp + 20) = vr_Vl_Rb
				End If
				dsetdet.MoveNext()
				VB6Methods.DoEvents6()
			Loop

			'Grava registros
			If fGrvDirfExt(0, 2) = -1 Then
				CR77Lib.CR_sResetProgresso()
				GoTo LbFim
			End If

ProxBeneficExtPessoaJur2:
			vrQtReg = vrQtReg + 1

			Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/6", CShort(vrQtReg * vr_Pc_Pr))


			dsethea.MoveNext()
		Loop

		If fGrvDirfExt(1, 2) = -1 Then
			CR77Lib.CR_sResetProgresso()
			GoTo LbFim
		End If

ProxSetFinanc5:
		' Releases both recordsets before the write phase.
		If Not dsethea Is Nothing Then
			dsethea = Nothing
		End If
		If Not dsetdet Is Nothing Then
			dsetdet = Nothing
		End If

        ' cgcResp receives the full CNPJ of filial_resp. This helper, and the same lookup in the
        ' declaration loop, returns the text '-1' on failure.
        sTpEmpresa = CR77Lib.oModObj.CR_fGetTipoEmpresa(sCodEmp)
		cgcResp = fPesqCgcCompl(filial_resp)
		If Trim(cgcResp) = "-1" Then
			GoTo LbFim
		End If

		'Geração dos registros */*
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			vrRegDisq = 0
			LFim_Dp = 0
			vrNrSeq = 0
		End If

		' vtDirf and the running total are cleared before the declaration rows are read back.
		For LIndL = 1 To 13
			For vr_Mn_Tp = 1 To 13 * 20
				vtDirf(LIndL, vr_Mn_Tp) = 0
			Next vr_Mn_Tp
		Next LIndL

		vr_Tp2_Tot = 0
		Erro_TABELA = 0

		' Each pass, in all-companies mode too, reads only the declaration rows of the company
		' being processed.
		oDrf.CodEmpresa = sCodEmp


		'PARTE 01 - GERAÇÃO DE CABEÇALHO E DECLARANTE
		oDrf.TotalSet = True
		' With TotalSet on, CalcNroRegs returns the number of this company's declaration rows. If
		' there are none, a message is shown and writing is skipped; in global mode the run moves
		' on to the next company.
		Erro_TABELA = oDrf.CalcNroRegs()
		If Erro_TABELA = 0 Then
			Ret_Erro = CR77Lib.oErr.CR_Msg(289, 16, "Crítica")
			GoTo SegueLeituras
		End If
		vr_Pc_Pr = 100 / Erro_TABELA
		vrQtReg = 0
		' MontaSet opens the rows. The loop below runs while Retorno is 0, and LeProximo moves to
		' the next row.
		oDrf.MontaSet()

		Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

		vrQtDecl = 0

		Do While oDrf.Retorno = 0
			' For the company's first declaration, it stores the branch and retention code, looks
			' up the branch CNPJ and branch data, and writes fGeraReg1 and fGeraRegCodReceita. It
			' then goes straight to Segue to write the declaration itself.
			If vrQtDecl = 0 Then
				vrQtDecl = 1
				filial_ant = oDrf.NroFilial
				cdret_ant = oDrf.CodRetencao
				cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(Of Short)(oDrf.NroFilial))
				If Trim(cgcDecl) = "-1" Then CR77Lib.CR_sResetProgresso() : GoTo LbFim


				filialCGCCompleto = cgcDecl

                If fPesqFil(VB6SpecialMethods.ByVal6(Of Short)(oDrf.NroFilial)) = -1 Then ' CNPJ da Filial
                    CR77Lib.CR_sResetProgresso()
                    GoTo LbFim
                End If

                If fGeraReg1() = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo LbFim
                End If

                If fGeraRegCodReceita(oDrf.CodRetencao) = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo LbFim
                End If
                GoTo Segue

            ElseIf oDrf.NroFilial <> filial_ant Then
                ' A new branch first closes the previous group with fGeraReg3. With the second
                ' processing type each branch gets its own file: the end record is written, the
                ' sequence restarts, and code 1 is pushed before jumping to ReturnFromGosub, which
                ' opens the next file and returns to Reseta.
                If fGeraReg3() = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo LbFim
                End If
                If opTpProc(1).Value = True Then
                    If fGeraRegFimDirf() = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo LbFim
                    End If
                    'Reiniciando Numeração para o Novo Arquivo da Empresa! 
                    vrNrSeq = 0

                    'Para o fim do loop
                    stkPilha.Push(1)
                    GoTo TratarSaida
Reseta:
                    ' If the user cancelled the floppy swap, no file is open, so the run goes to
                    ' the occurrence report.
                    If LFim_Dp = -1 Then
                        GoTo LbRelOcorr
                    End If
Continua:
                    'Modificação de código pois temos novas campos! Diferentemente do Original
                    filial_ant = oDrf.NroFilial
                    ' Without a per-branch file, the Else below jumps here directly, so the new
                    ' branch's header records follow in the same file.
                    cdret_ant = oDrf.CodRetencao
                    cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(Of Short)(oDrf.NroFilial))
                    If Trim(cgcDecl) = "-1" Then CR77Lib.CR_sResetProgresso() : GoTo LbFim
                    filialCGCCompleto = cgcDecl

                    If fPesqFil(VB6SpecialMethods.ByVal6(Of Short)(oDrf.NroFilial)) = -1 Then ' CNPJ da Filial
                        CR77Lib.CR_sResetProgresso()
                        GoTo LbFim
                    End If

                    If fGeraReg1() = -1 Then 'novo 02/02
                        CR77Lib.CR_sResetProgresso()
                        GoTo LbFim
                    End If
                    If fGeraRegCodReceita(oDrf.CodRetencao) = -1 Then 'novo 02/02
                        CR77Lib.CR_sResetProgresso()
                        GoTo LbFim
                    End If
                    GoTo Segue
                Else
                    ' Same file: go straight to the new branch's header records.
                    GoTo Continua
                End If

            ElseIf oDrf.CodRetencao <> cdret_ant Then
                ' Same branch, new retention code: close the old group with fGeraReg3, write the
                ' new retention record and remember the code.
                If fGeraReg3() = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo LbFim
                End If
                If fGeraRegCodReceita(oDrf.CodRetencao) = -1 Then


                    CR77Lib.CR_sResetProgresso()
                    GoTo LbFim
                End If

                cdret_ant = oDrf.CodRetencao
            End If
Segue:
            ' Writes one fGeraReg2 record per declaration row, after any header or group records
            ' above.
            If fGeraReg2() = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo LbFim
            End If

            ' Except under the first destination, a file holding more than 1900 records is closed
            ' with an end record and code 2 is pushed. Falling through TratarSaida into
            ' ReturnFromGosub opens the next volume, resets vrRegDisq to 0 and returns to Retoma.
            If Not opMgDest(0).Value Then
                'Limite de registros em meio eletronico - Avulsos que nao estão dentro de uma DIRF consolidada: 2000
                If vrRegDisq > 1900 Then

                    iFlag = fGeraRegFimDirf()
                    If iFlag = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo LbFim
                    End If
                    stkPilha.Push(2)
                Else
                    GoTo LeoProxDecl
                End If
            Else
                GoTo LeoProxDecl
            End If

TratarSaida:
            ' Both volume-change paths pass here into ReturnFromGosub after pushing their return
            ' code.
            GoTo ReturnFromGosub

Retoma:
            ' After a cancelled floppy swap, the remaining declarations are not read.
            If LFim_Dp = -1 Then
                GoTo LbRelOcorr
            End If

LeoProxDecl:
            vrQtReg = vrQtReg + 1
            Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/6", CShort(vrQtReg * vr_Pc_Pr))


            oDrf.LeProximo()

        Loop

        ' Closes the last retention group after the final declaration.
        If fGeraReg3() = -1 Then
            CR77Lib.CR_sResetProgresso()
            GoTo LbFim
        End If

        '************************************************************************************
        '@TD0195 – Acréscimo de campos do plano de saúde na DIRF 09/2018
        'Geração de Informações Complementares no Registro 40 Beneficiário 
        '                    Ano Calendário 2017, linha 52, Anexo do Manual IN RFB 1863
        '************************************************************************************
        '    obter o CNPJ do Fornecedor, obter linha 42 do ANEXO, do Manual IN RFB 1863, pag. 37
        'Calculo:
        '• Valor de beneficiários que participam com despesas assistenciais no plano privado de assistência à saúde.
        '• Valor a ser informado para o beneficiário titular e para cada um dos dependentes que participam 
        '  com despesas assistenciais.
        '• Na extração do valor total para cada beneficiário são desconsideradas as despesas 
        '  com medicamentos adquiridos em farmácias e drogarias.
        '************************************************************************************
        'POR EMPRESA, CADA EMPRESA COM CNPJ DIFERENTE DEMANDA UMA DIRF
        'EXTRAI BENEFICIÁRIOS POR PRESTADOR DO PLANO DE SAÚDE POR EMPRESA

        If chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            ' The health-plan beneficiary part runs only when its option is checked.
            GoTo SegueLeituras 'sem geração de informações complementares de Plano de Saude
        End If

        ' Totals value and co-participation per provider, titular, beneficiary, birth date, person
        ' and dependant number, for retention code '0561' sheets paid in the period. With
        ' chkDeclPlanoSaudeGeral unchecked, the DIRF join keeps only titulars already declared
        ' under '0561' for this company.
        Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR,"
        Sql = Sql & " sum(finVlrCoparticipacao) AS VLRCO"
        Sql = Sql & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
        If CR77LibLogin.HSIS.CustomID = "CST0004" Then
            Sql = Sql & " RUBRICA,"
        End If

        '@TD0172
        If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"

        Else
            Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"

        End If

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For LIndL = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If LIndL = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(LIndL) & "'"
                End If
            Next LIndL
            Sql = Sql & ")"
        End If

        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND tppCodRetencao ='0561'" 'Outros - Plano de Saude/Assist. Prestadores de Serviços
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND fihCodPessoa = finCodPessoa"
        Sql = Sql & " AND fihDataCompet = finDataCompet"
        Sql = Sql & " AND fihTipoFolha = finTipoFolha"
        Sql = Sql & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
        Sql = Sql & " AND fihDtInicVigencia = finDtInicVigencia"
        Sql = Sql & " AND fihCaracFolha = finCaracFolha"
        Sql = Sql & " AND finDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND finCodFornecedor = prsCodPrestador"

        ' A P_EmpPrest other than '000' filters providers by the current company; otherwise
        ' providers registered under '000' are used.
        If CR77Lib.P_EmpPrest <> "000" Then
            Sql = Sql & " AND prsCodEmpresa = '" & sCodEmp & "'" 'Qdo empresa prestadora não está vencendo...
        Else
            Sql = Sql & " AND prsCodEmpresa = '" & CR77Lib.P_EmpPrest & "'" 'Qdo empresa prestadora está vencendo...
        End If

        '@TD0172 - 03/2016
        If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " AND drfCodEmpresa = '" & sCodEmp & "'" 'Qdo empresa prestadora não está vencendo...
            Sql = Sql & " AND finBenefCPFTitular = drfIdentificacao"
            Sql = Sql & " AND drfCodRetencao = '0561'"
        End If

        If CR77LibLogin.HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        ' For this customer ID the rubric must also be of type 'D'.
        If CR77LibLogin.HSIS.CustomID = "CST0004" Then
            Sql = Sql & " AND finCodigoRubrica = rubCodigoRubrica"
            Sql = Sql & " AND rubTipo = 'D'"
        End If

        Sql = Sql & " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"
        Sql = Sql & " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        ' No health-plan rows means nothing more to write for this company.
        If dsethea.EOF Then
            GoTo SegueLeituras
        End If


        Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        Erro_TABELA = 0
        ' Counts the rows by reading through them, then runs the same query again, because the
        ' counting pass leaves the recordset at its end.
        Do While Not dsethea.EOF()
            Erro_TABELA = Erro_TABELA + 1
            dsethea.MoveNext()
        Loop
        vr_Pc_Pr = 100 / Erro_TABELA
        vrQtReg = 0

        'DIRF de beneficiários externos - informações complementares do plano de saúde
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        ' Writes the payer record once per company, then the operator record for the first row's
        ' provider. Later providers get their own operator record when the provider changes.
        If fGeraRegIndPagPlanoPrivAssMed() = -1 Then
            CR77Lib.CR_sResetProgresso()
            GoTo LbFim
        End If
        If fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value) = -1 Then
            CR77Lib.CR_sResetProgresso()
            GoTo LbFim
        End If

        Dim LIndBen As Short
        Dim CPFTitular As String
        Dim CNPJPrestador As String
        Dim NomeDep As String
        Dim DataNascBenef As Object
        Dim achou As Boolean

        'vtRegBenef
        '.CPF --> titular e dependente
        '.Nome --> titular e dependente
        '.Valor --> titular e dependente
        '.DataNasc --> titular e dependente
        '.Proc --> dependente

        'inicialização
        CNPJPrestador = dsethea.Fields("prsCGCCompleto").Value
        ' Seeds the current provider and titular from the first row. vtRegBenef is recreated with
        ' slot 1 for the titular and slots 2 and up for dependants, and LIndBen = 0 marks that no
        ' dependant slot is in use yet.
        CPFTitular = dsethea.Fields("finBenefCPFTitular").Value
        ReDim vtRegBenef(0)
        ReDim vtRegBenef(1)

        LIndBen = 0

        Do While Not dsethea.EOF()

            ' When txNRegistros is above 0 and the rows processed reach it, numbered 'Display'
            ' messages show the person, both CPFs and both provider CNPJs at each step. A value of
            ' 0 disables them.
            If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                VB6Methods.MsgBox6("Display 1 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
            End If
            '12/10/2017
            'Leitura e geração de beneficiários e dependentes
            If dsethea.Fields("finBenefCPFTitular").Value = CPFTitular And CNPJPrestador = dsethea.Fields("prsCGCCompleto").Value Then 'filtra prestador

                ' Rows with the current titular and provider are added into vtRegBenef. A row
                ' whose beneficiary CPF equals the titular CPF carries the titular's own value.
                If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then
                    '***** ***** ***** ***** TRATAMENTO RECEBIMENTO TITULAR

                    'gerando beneficiário titular
                    If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                        VB6Methods.MsgBox6("Display 2 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    vtRegBenef(1).CPF = dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    ' Values accumulate as value plus co-participation, each made Null-safe by the
                    ' '0' prefix; 120.50 and 30.00 add 150.50 to the titular.
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))

                    vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    '.RelDepend  --> titular não tem, pois é regime geral
                    vtRegBenef(1).RelDepend = ""
                    vtRegBenef(1).Proc = 0
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value

                ElseIf Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then

                    'gerando beneficiário dependente
                    If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                        VB6Methods.MsgBox6("Display 3 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                    End If

                    'calculado a idade para declarar - a condição ao termino do período de apuração!!!!
                    numAnos = VB6VariantMethods.DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    '07/04/04
                    '   *_* outros redutores da idade para declarar são computados na data de apuração
                    '    caso da lei 12.470/2011 Art 157. Para efeito de determinar a idade
                    'Mas se não completou um ano no dia D do período de apuração.
                    If VB6Methods.Format6(VB6VariantMethods.DateAdd6("yyyy", numAnos, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
                        numAnos = numAnos - 1
                    End If

                    ' A birth date after DtFinal gives a negative age, which is held at 0.
                    If numAnos < 0 Then
                        numAnos = 0
                    End If

                    ' Only dependants under 18 take this branch. Older ones with a CPF fall to the
                    ' next branch, and older ones without a CPF are added to the titular.
                    If numAnos < 18 Then
                        'endereçar ao vetor dos bens
                        If LIndBen < 2 Then
                            LIndBen = 2
                            ReDim Preserve vtRegBenef(LIndBen)
                        Else
                            achou = False
                            For LIndL = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                'verifica se o dependente já foi processado na
                                ' tabela de dependente obtendo o total de outras despesas médicas e odonto.
                                CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value
                                NomeDep = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                If CPFBenef = vtRegBenef(LIndL).CPF And DataNascBenef = vtRegBenef(LIndL).DataNasc And NomeDep = vtRegBenef(LIndL).Nome Then
                                    LIndBen = LIndL
                                    achou = True
                                    Exit For
                                End If


                            Next LIndL

                            If Not achou Then

                                'endereçando um novo registro do dependente da operadora de plano de saude
                                LIndBen = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(LIndBen)

                            End If
                        End If

                        ' Every dependant row also refreshes slot 1's CPF and name, so the titular
                        ' has an identity even when no titular row has been read.
                        vtRegBenef(LIndBen).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(LIndBen).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(LIndBen).Valor = vtRegBenef(LIndBen).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))

                        vtRegBenef(LIndBen).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value

                        'rel. dep.
                        vtRegBenef(LIndBen).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(LIndBen).Proc = 0
                        vtRegBenef(LIndBen).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(LIndBen).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value

                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                    ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                        If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                            VB6Methods.MsgBox6("Display 4 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                        End If

                        ' Dependants aged 18 or more are kept only when they have a CPF, and are
                        ' found or added the same way.
                        If LIndBen < 2 Then
                            LIndBen = 2
                            ReDim Preserve vtRegBenef(LIndBen)
                        Else
                            achou = False
                            For LIndL = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                'verifica se o dependente já foi processado na
                                ' tabela de dependente obtendo o total de outras despesas médicas e odonto.
                                CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value
                                NomeDep = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                If CPFBenef = vtRegBenef(LIndL).CPF And DataNascBenef = vtRegBenef(LIndL).DataNasc And NomeDep = vtRegBenef(LIndL).Nome Then
                                    LIndBen = LIndL
                                    achou = True
                                    Exit For
                                End If


                            Next LIndL

                            If Not achou Then

                                'endereçando um novo registro do dependente da operadora de plano de saude
                                LIndBen = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(LIndBen)

                            End If
                        End If

                        vtRegBenef(LIndBen).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(LIndBen).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(LIndBen).Valor = vtRegBenef(LIndBen).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))

                        vtRegBenef(LIndBen).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value

                        'rel. dep.
                        vtRegBenef(LIndBen).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(LIndBen).Proc = 0
                        vtRegBenef(LIndBen).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(LIndBen).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value

                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                    Else
                        If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                            VB6Methods.MsgBox6("Display 5 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                        End If

                        ' A dependant aged 18 or more without a CPF is not listed; its value goes
                        ' to the titular.
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))

                        vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                    End If

                ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                    If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                        VB6Methods.MsgBox6("Display 6 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                    End If

                    ' With no birth date, a beneficiary with a CPF is still kept as a dependant,
                    ' found or added the same way.
                    If LIndBen < 2 Then
                        LIndBen = 2
                        ReDim Preserve vtRegBenef(LIndBen)
                    Else
                        achou = False
                        For LIndL = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                            'verifica se o dependente já foi processado na
                            ' tabela de dependente obtendo o total de outras despesas médicas e odonto.
                            CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                            DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value
                            NomeDep = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                            If CPFBenef = vtRegBenef(LIndL).CPF And DataNascBenef = vtRegBenef(LIndL).DataNasc And NomeDep = vtRegBenef(LIndL).Nome Then
                                LIndBen = LIndL
                                achou = True
                                Exit For
                            End If


                        Next LIndL

                        If Not achou Then

                            'endereçando um novo registro do dependente da operadora de plano de saude
                            LIndBen = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                            ReDim Preserve vtRegBenef(LIndBen)

                        End If
                    End If

                    vtRegBenef(LIndBen).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(LIndBen).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(LIndBen).Valor = vtRegBenef(LIndBen).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))

                    vtRegBenef(LIndBen).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value

                    'rel. dep.
                    vtRegBenef(LIndBen).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(LIndBen).Proc = 0
                    vtRegBenef(LIndBen).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(LIndBen).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value

                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                Else
                    If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                        VB6Methods.MsgBox6("Display 7 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                    End If

                    ' With no birth date and no CPF, the value is added to the titular.
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))

                    'nesse caso a mesma pessoa física tem CNPJ proprio
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                End If

            Else
                'verificando se titular muda
                If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                    VB6Methods.MsgBox6("Display 8 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                End If

                'GERE O REGISTRO
                'gerando beneficiário: titular e/ou dependente
                If fGeraRegBenefAssMed() = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo LbFim
                End If

                'trocando o titular no novo registro
                CPFTitular = dsethea.Fields("finBenefCPFTitular").Value

                If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                    VB6Methods.MsgBox6("Display 9 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                End If

                ' At this point the finished group has been written by fGeraRegBenefAssMed and
                ' CPFTitular switched. A provider change also writes the new provider's operator
                ' record before the array is reset.
                If dsethea.Fields("prsCGCCompleto").Value <> CNPJPrestador Then
                    If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                        VB6Methods.MsgBox6("Display 10 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    If CDbl(txNRegistros.Text) > 0 And vrQtReg >= CDbl(txNRegistros.Text) Then
                        VB6Methods.MsgBox6("Display 11 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CNPJPrestador, MsgBoxStyle.Critical, "Monitoramento")
                    End If

                    'gerando informações complementares de um prestador
                    If fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value) = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo LbFim
                    End If

                    'trocando o prestador no novo registro
                    CNPJPrestador = "" & dsethea.Fields("prsCGCCompleto").Value

                End If

                'inicializando nova geração
                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)

                LIndBen = 0

                ' Continue Do skips MoveNext, so the row that broke the group is read again as the
                ' first row of the new group. vrQtReg is not advanced for that pass.
                Continue Do
            End If

            vrQtReg = vrQtReg + 1

            ' Progress counts only rows actually consumed.
            Ret_Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 7/7 Reg.: " & vrQtReg, CShort(vrQtReg * vr_Pc_Pr))

            dsethea.MoveNext()
        Loop

        'primeira ou única geração para um prestador 
        If fGeraRegBenefAssMed() = -1 Then
            CR77Lib.CR_sResetProgresso()
            GoTo LbFim
        End If

SegueLeituras:
        ' Global mode returns to LbProxEmpresa for the next company. The end-of-file record below
        ' is written once, after the last company.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            GoTo LbProxEmpresa
        End If

LbFimEmp:
        ' fGeraRegFimDirf closes the current file's declaration once all companies are done.
        If fGeraRegFimDirf() = -1 Then
            CR77Lib.CR_sResetProgresso()
            GoTo LbFim
        End If


LbRelOcorr:
        ' The progress bar is cleared on every way into the report, including after a cancelled
        ' floppy swap.
        CR77Lib.CR_sResetProgresso()
        Refresh()
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        '14/11/03
        If lgOcorr = 1 Then
            ' The occurrence report runs only when lgOcorr is 1. In global mode it lists every
            ' company; otherwise it lists only the current one.
            Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)


            'Selecionando as empresas de acordo com os parametros informados na parametrização do Relatorio
            If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"

            End If



            ' Apostrophes in the company name are doubled so the formula string stays well formed.
            Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 1)

            Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrocdf", False, 0)

            ' A failed print shows the report's own error code and message.
            If Not Report1.Action(1) Then
				Ret_Erro = CR77Lib.oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
			End If

        End If '14/11/03

LbFim:
		' Common exit for success and for every failure: it clears progress, closes the output
		' file if still open and restores the cursor.
		CR77Lib.CR_sResetProgresso()
		Refresh()

		If ArquivoAberto = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
        MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

TrataErro:

        '06/06/06
        If Err.Number = 32755 Then
            ' Error 32755, raised when the save dialog is cancelled with CancelError set, leaves
            ' without a message.
            MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        ' Errors 71 and 76 are drive-not-ready and path-not-found. On the first file the user is
        ' sent back to LbReStart to choose another path; once a later volume has been opened, they
        ' abort the run.
        If vrNrArq > 1 Then
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo LbFim
            End If

            If Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo LbFim
            End If
        Else
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                Resume LbReStart
            End If

            If Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                Resume LbReStart
            End If
        End If
TrataErroGeral:
        ' Any other error goes to CR_TrataErros with the stage number. A reply of 4 retries the
        ' failing statement, 5 continues after it, and any other reply ends the run at LbFim.
        Ret_Erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 1, "Geração DIRF Ln.: " & tErrFn)
        Select Case Ret_Erro
            Case 4 'Retry (em vez de Resume)
                Resume

            Case 5 'Ignore 
                Resume Next
        End Select
        Resume LbFim
        Resume

' Closes the current volume and opens the next one. It is reached only through TratarSaida after a
' value has been pushed on stkPilha. ArquivoAberto is cleared first, so a failure before the new file
' opens does not close ArqMagto twice.
ReturnFromGosub:
        If ArquivoAberto = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If
        ArquivoAberto = 0

        ' For the floppy destination the user must insert another disk. Cancel sets LFim_Dp and
        ' returns without opening a file, and the caller then goes to the report.
        If opMgDest(2).Value Then
            Ret_Erro = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
            If Ret_Erro = MsgBoxResult.Cancel Then
                LFim_Dp = -1
                GoTo RetornaPilha
            End If
            LFim_Dp = 0
        Else
            LFim_Dp = 0
        End If

        vrNrArq = vrNrArq + 1
        If opMgDest(1).Value Or opTpProc(1).Value Then
            ' Replaces the last three characters, the volume number: 'DIRF.TXT.001' becomes
            ' 'DIRF.TXT.002' when vrNrArq reaches 2.
            vrArqDest = Mid(vrArqDest, 1, VB6Methods.Len6(vrArqDest) - 3)

            vrArqDest = vrArqDest & VB6Methods.Format6(vrNrArq, "000", 0, 0)

        End If

        ArqMagto = VB6FileMethods.FreeFile6(0)
        VB6FileMethods.FileOpen6(ArqMagto, vrArqDest, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)


        ArquivoAberto = -1
        ' The record count restarts for the new volume, and the 1900-record check compares against
        ' it.
        vrRegDisq = 0

RetornaPilha:
        ' An empty stack means ReturnFromGosub was entered without a return code; error 3 passes
        ' that case to the error handler.
        If stkPilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' Envio do Resume conforme o ponto do código que se quer retornar.
        Select Case stkPilha.Pop()
            ' Code 1 returns into the branch split at Reseta, and code 2 into the record-limit
            ' split at Retoma.
            Case 1
                GoTo Reseta
            Case 2
                GoTo Retoma
        End Select
    End Sub
End Class
