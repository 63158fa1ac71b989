' Event handlers for an annual income-statement form: they validate the reference year, IRRF
' retention code and registration number, open a shared picklist and write the chosen row back
' into the form, and save an occurrence for the current dsethea row when its CPF is flagged as
' invalid. Form_Load creates the payment and occurrence objects on the shared connection and
' increments the global I_ProcGeracaoAtivo counter, and Form_Unload releases them and decrements
' it. cmdPLst_Click sets up PL1 for an index, and PL1_Change then fills the fields for the same
' index. The employee lookup needs dtInicio and DtFinal, which are set only when txeAnoRef loses
' focus.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f77ComprovRendimentos2013
	Inherits VB6Form

	''' <summary>
	''' Reads the keys from dsethea's current row: pTpOrg 1 uses the employee columns and any other
	''' value uses the external-beneficiary columns. It returns 0 after a save, or when MontaSet
	''' reports Retorno 0, in which case nothing is saved and the result keeps its default of 0. It
	''' returns -1 when Salva fails or an error is raised. lgOcorr is set to 1 only on the two paths
	''' that return 0.
	''' </summary>
	Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

		On Error GoTo L1

		With oCRndOcor
			If pTpOrg = 1 Then
				.CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
				.NroFilial = dsethea.Fields("fihNroFilial").Value
				.CodRetencao = dsethea.Fields("tppCodRetencao").Value
				.CodPessoa = dsethea.Fields("fihCodPessoa").Value

			Else
				.CodEmpresa = dsethea.Fields("behCodEmpresa").Value
				.NroFilial = dsethea.Fields("behNroFilial").Value
				.CodRetencao = dsethea.Fields("behCodRetencao").Value
				.CodPessoa = dsethea.Fields("behCodBenefExt").Value
			End If

			' MontaSet works from the four keys assigned above, so they must be set before this
			' call.
			.MontaSet()

			If .Retorno = 0 Then
				lgOcorr = 1
				GoTo L0
			End If

			If pTpOrg = 1 Then
				.CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
				.NroFilial = dsethea.Fields("fihNroFilial").Value

				.CodRetencao = dsethea.Fields("tppCodRetencao").Value
				.CodPessoa = dsethea.Fields("fihCodPessoa").Value

				.CodTipoPessoa = dsethea.Fields("fihTipoPessoa").Value
				.CodAgrupMatr = dsethea.Fields("fihCodAgrupMatr").Value
				.NroMatrExterno = dsethea.Fields("fihNroMatrExterno").Value
				.NomeBenef = dsethea.Fields("mteNomeExtenso").Value

				.CodEmpresaAtu = dsethea.Fields("MteCodEmpresa").Value
				.NroFilialAtu = dsethea.Fields("mteNroFilial").Value
				.CodTipoPessoaAtu = dsethea.Fields("pesTipoPessoa").Value
				.NroMatrExternoAtu = dsethea.Fields("mteNroMatrExterno").Value

				.Ocorrencia = "CPF Inválido - Colaborador"
			Else
				.CodEmpresa = dsethea.Fields("behCodEmpresa").Value
				.NroFilial = dsethea.Fields("behNroFilial").Value

				.CodRetencao = dsethea.Fields("behCodRetencao").Value
				.CodPessoa = dsethea.Fields("behCodBenefExt").Value

				' External beneficiaries have no person type or grouping, so those fields are
				' stored empty, and the beneficiary code serves as both the original and the
				' current registration number.
				.CodTipoPessoa = ""
				.CodAgrupMatr = ""
				.NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
				.NomeBenef = dsethea.Fields("behNomeBenef").Value

				.CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
				.NroFilialAtu = dsethea.Fields("behNroFilial").Value
				.CodTipoPessoaAtu = ""
				.NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value

				.Ocorrencia = "CPF Inválido - Benef.Externo"
			End If

			.Salva()

			' A failed save returns -1 and leaves lgOcorr unchanged.
			If .Retorno <> 0 Then
				fGravaOccor = -1
				GoTo L0
			End If
		End With
		lgOcorr = 1

		fGravaOccor = 0

L0:

		Exit Function
L1:

		' Any runtime error is reported, and the function returns -1 through L0.
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências Comprov. de Rendimentos")
		fGravaOccor = -1
		Resume L0

	End Function

	''' <summary>
	''' Configures the shared picklist PL1 for Index 0 (employees or beneficiaries), 1 (retention
	''' codes) or 4 (rubric groups) and activates it. The selection comes back through PL1_Change
	''' with the same Indice, and that handler or PL1_TrapError restores the cursor. Any other index
	''' activates PL1 with only the connection settings applied.
	''' </summary>
	Private Sub cmdPLst_Click(ByRef Index As Short)
		Dim sConsulta As String = ""


		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
		With PL1
			.DBConexao = HSIS.BDConexao
			.DBClasse = HSIS.BDClasse
			.Indice = Index
			.Tipo = 0
		End With
		Select Case Index
			Case 0
				'Faz a crítica.
				If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
					Call CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
					txeAnoRef.SetFocus()
					MousePointer = VBRUN.MousePointerConstants.vbDefault
					Exit Sub
				End If

				If Trim(txCdRetIR.Text) = "" Then
					Call CR77Lib.oErr.CR_Msg(293, 64, "Crítica")
					cmdPLst(1).SetFocus()
					MousePointer = VBRUN.MousePointerConstants.vbDefault
					Exit Sub
				End If

				' The registration number is optional here, but when it is given it must be
				' numeric and non-zero.
				If Trim(txNroMatric.Text) <> "" Then
					If Not VB6Methods.IsNumeric6(txNroMatric.Text) Or Val(txNroMatric.Text) = 0 Then
						Call CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
						txNroMatric.SetFocus()
						MousePointer = VBRUN.MousePointerConstants.vbDefault
						Exit Sub
					End If
				End If

				If opBenImp.Item(0).Value = True Then
					With PL1
						.Titulo = "Matrículas (Selecione na Coluna Matrícula)"

						'Campos
						If HSIS.BDClasse = 0 Then
							.Campo1 = "DISTINCT[fihCodPessoa]"
						Else
							.Campo1 = "DISTINCT fihCodPessoa"
						End If
						.Campo2 = "fihNroMatrExterno"
						.Campo3 = "fihNomeExtenso"
						.TituloCol1 = "Cód. Interno"
						.TituloCol2 = "Matrícula"
						.TituloCol3 = "Nome"

						' Lists employees whose retention code matches, whose contract began by
						' DtFinal and who have a payment between dtInicio and DtFinal. Quotes in
						' the retention code are doubled. The registration number passes through
						' Val, so "0012" is concatenated as 12.
						sConsulta = "FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC"
						sConsulta = sConsulta & " WHERE fihCodEmpresa ='" & HSIS.CodEmpresa & "'"
						sConsulta = sConsulta & " AND fihTipoPessoa = tppCodTipoPessoa"
						sConsulta = sConsulta & " AND tppCodRetencao = '" & Replace(txCdRetIR.Text, "'", "''") & "'"
						sConsulta = sConsulta & " AND fihCodPessoa = pfuCodPessoa"
						sConsulta = sConsulta & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
						sConsulta = sConsulta & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(CStr(dtInicio), HSIS.BDClasse)
						sConsulta = sConsulta & " AND " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
						If Trim(txNroMatric.Text) <> "" Then
							sConsulta = sConsulta & " AND fihNroMatrExterno =" & CStr(Val(txNroMatric.Text))
						End If

						.Sql = sConsulta
						.SqlOrdCod = "ORDER BY fihNroMatrExterno ASC"
						.SqlOrdAlfa = "ORDER BY fihNomeExtenso ASC"
					End With
				Else
					With PL1
						.Titulo = "Benef. Externos"
						.Campo1 = "behCodBenefExt"
						.Campo2 = "behNomeBenef"

						' External beneficiaries are filtered by reference year instead of a
						' payment-date range.
						sConsulta = "BENEF_EXT_HEADER WHERE behCodEmpresa='" & HSIS.CodEmpresa & "'"
						sConsulta = sConsulta & " AND behAnoRef= " & CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)))
						sConsulta = sConsulta & " AND behCodRetencao='" & Replace(txCdRetIR.Text, "'", "''") & "'"
						If Trim(txNroMatric.Text) <> "" Then
							sConsulta = sConsulta & " AND behCodBenefExt =" & CStr(Val(txNroMatric.Text))
						End If
						.Sql = sConsulta
						.SqlOrdAlfa = "ORDER BY behNomeBenef ASC"
					End With
				End If

			' With Tipo 1, Sql holds only the name CDRETIR rather than a query with fields and
			' ordering.
			Case 1
				PL1.Tipo = 1
				PL1.Titulo = "Cód. de Retenção IRRF"
				PL1.Sql = "CDRETIR"
			Case 4
				PL1.Tipo = 0
				PL1.Titulo = "Grupos de Rubricas"
				PL1.Campo1 = "grpCodGrupo"
				PL1.Campo2 = "grpDenominacao"
				' Groups are filtered by P_EmpRubrica, not by the current company.
				PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & P_EmpRubrica & "'"
				PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
		End Select

		PL1.Ativa()
	End Sub

	Private Sub CRTBAR1_Clicado(ByVal button As VB6Button) Handles CRTBAR1.Clicado

		On Error GoTo TrataErro

		' Only the SAI and IMPRIME keys act, and errors from either are shown to the user.
		Select Case button.Key
			Case "SAI" '' SAIR ...
				VB6Methods.Unload6(Me)
			Case "IMPRIME"
				sGera()
		End Select
		Exit Sub

TrataErro:

		Dim iRet As Short
		iRet = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)

	End Sub

	Private Sub Form_Load() Handles MyBase.Load

		Call CR77Lib.setaHelpContextID(Me)

		Me.Top = 45
		Me.Left = 45
		Me.Icon = CR77LibView.FMDI.Icon
		CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
		CRTBAR1.CR_SetBarra("0000001")

		'Instanciação das classes de comprovantes de pagamento
		oCRndPago = New RotAnu.oCompRendPagos
		oCRndPago.BD = HSIS.BDConexao
		oCRndPago.TipoBanco = HSIS.BDClasse

		oCRndOcor = New oCompRendOcor
		oCRndOcor.BD = HSIS.BDConexao
		oCRndOcor.TipoBanco = HSIS.BDClasse

		' The fourth scope option is enabled only when CR_Restricao is 0.
		If CR77Lib.oSegMgr.CR_Restricao = 0 Then ' Empresa, Filial e Matric
			opAbrang.Item(3).Enabled = True
		Else ' Pessoa...
			opAbrang.Item(3).Enabled = False
		End If

		sCodEmp = HSIS.CodEmpresa

		lblCdRet.Caption = ""
		lblNomeColab.Caption = ""


		CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 0)
		CR77Lib.oModObj.CR_sCarregaFiliais(cbFilialC, 0)

		''Instanciação de CRGerenciadorRelatorios de Report1 e configuração do form RelPreview ...
		Report1 = New CRRelMgr80.CRGerenciadorRelatorios()
		CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Comprovante de Rendimentos")
		CR77Lib.oAudit.CR_Registra("Comprovantes de Rendimentos")

		' Form_Unload decrements this counter, so each load must be matched by one unload.
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1

	End Sub

	Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

		' Resume Next lets every release step run and makes sure the counter is decremented even
		' if one of them fails.
		On Error Resume Next

		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

		dsethea = Nothing
		dsetdet = Nothing
		dsetgsg = Nothing
		dsetdep = Nothing

		oCRndPago = Nothing
		oCRndOcor = Nothing

		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1 'DECREMENTA A INSTANCIACAO DA CLASSE

	End Sub

	Private Sub opIdFilial_Click(ByRef Index As Short)
		' Option 0 forces the unified statement off and locks it, and any other option turns it on
		' and lets the user change it.
		If Index = 0 Then
			chkUnifCompr.Value = VBRUN.CheckBoxConstants.vbUnchecked
			chkUnifCompr.Enabled = False
		Else
			chkUnifCompr.Value = VBRUN.CheckBoxConstants.vbChecked
			chkUnifCompr.Enabled = True
		End If
	End Sub

	Private Sub opTpProc_Click(ByRef Index As Short)
		' Processing type 1 allows only the first branch option, and other types re-enable the
		' branch options and select the second one.
		If Index = 1 Then
			opIdFilial.Item(0).Value = True
			opIdFilial.Item(1).Enabled = False
			opIdFilial.Item(2).Enabled = False
			Label13.Enabled = False
		Else
			opIdFilial.Item(1).Enabled = True
			opIdFilial.Item(2).Enabled = True
			Label13.Enabled = True
			opIdFilial.Item(1).Value = True
		End If
	End Sub

	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

		' A cancelled pick clears the fields that belong to that index.
		If Status = False Then
			If Indice = 0 Then
				txNroMatric.Text = ""
				vrCodPessoa = 0
				lblNomeColab.Caption = ""
			ElseIf Indice = 1 Then
				txCdRetIR.Text = ""
				lblCdRet.Caption = ""
				vrDescrRetIR = ""
			ElseIf Indice = 4 Then
				vrCodGrupo = 0
				txDenomGrupo.Text = ""
			End If
		Else
			If Indice = 0 Then
				If opBenImp.Item(0).Value = True Then
					' Setting txNroMatric.Text raises txNroMatric_Change, which clears vrCodPessoa
					' and the name label, so both must be assigned after the text. For employees,
					' Retorno1 to Retorno3 follow Campo1 to Campo3: internal code, registration
					' number and name.
					txNroMatric.Text = PL1.Retorno2
					vrCodPessoa = PL1.Retorno1
					lblNomeColab.Caption = PL1.Retorno3
				Else
					txNroMatric.Text = PL1.Retorno1 'PARA BENEF. EXTERNO É CÓD. DO BENEF EXT
					vrCodPessoa = PL1.Retorno1
					lblNomeColab.Caption = PL1.Retorno2
				End If
				' Choosing a single person switches the scope to the third option.
				opAbrang.Item(2).Value = True

			ElseIf Indice = 1 Then
				txCdRetIR.Text = PL1.Retorno1
				lblCdRet.Caption = PL1.Retorno2
				vrDescrRetIR = txCdRetIR.Text & " - " & lblCdRet.Caption
			ElseIf Indice = 4 Then
				' Choosing a group also selects the second group option.
				vrCodGrupo = Val(PL1.Retorno1)
				txDenomGrupo.Text = PL1.Retorno2
				opGrupo.Item(1).Value = True
			End If
		End If

		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
	End Sub

	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		Call CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
	End Sub

	'txeAnoRef (GotFocus) (Mask) -> (####) ...
	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
		txeAnoRef.Mask = "####"
	End Sub

	'txeAnoRef -> (LostFocus) formata para  ("dd/mm/aaaa")...
	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
			' For example, year 2013 gives dtInicio "01/01/2013" and DtFinal "31/12/2013", and an
			' empty year clears both.
			dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
			DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
		Else
			dtInicio = ""
			DtFinal = ""
		End If
	End Sub

	'txeDtEmissao (GotFocus) -> (##/##/####)  ...
	Private Sub txeDtEmissao_GotFocus() Handles txeDtEmissao.GotFocus
		txeDtEmissao.Mask = "##/##/####"
	End Sub

	Private Sub txNroMatric_Change() Handles txNroMatric.Change
		' Any edit invalidates the previously picked person, so a stale internal code is not kept
		' with a new number.
		vrCodPessoa = 0
		lblNomeColab.Caption = ""
	End Sub

	Private Sub txNroMatric_KeyPress(ByRef KeyAscii As Short) Handles txNroMatric.KeyPress
		On Error GoTo TrataErro

		Dim i As Short
		' Enter runs the same checks as cmdPLst_Click index 0 in the same order before opening the
		' lookup. Here the registration number is required, because an empty text fails
		' IsNumeric6.
		If KeyAscii = 13 Then
			If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
				i = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				txeAnoRef.SetFocus()
			ElseIf Trim(txCdRetIR.Text) = "" Then
				i = CR77Lib.oErr.CR_Msg(293, 64, "Crítica") 'CÓDIGO DE RECOLHIMENTO DO IR
				cmdPLst(1).SetFocus()
			ElseIf Not VB6Methods.IsNumeric6(txNroMatric.Text) Or Val(txNroMatric.Text) = 0 Then
				i = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				txNroMatric.SetFocus()
			Else
				cmdPLst_Click(0)
			End If
		End If

L0:
		Exit Sub
TrataErro:

		' CR_TrataErros decides the recovery: 4 retries the failing line, 5 skips it, and any
		' other result exits.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Comprovante Rendimentos")
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		Resume L0

	End Sub

End Class
