' Generates the RAIS file when the button is clicked, in four phases per company, all linked by
' GoTo labels instead of separate methods. It first checks every field on the form's three tabs
' and asks for an output path. Phases 1 and 2 put the people who belong to the reference period
' into RAIS_TRAB, taken from the current registrations and from the movement history. Phase 3
' turns each staged person into one RAIS row for each distinct link, using the values that the
' form-level helpers leave in shared arrays. Phase 4 reads RAIS back and calls fGeraReg0/1/2/9 to
' write header, establishment, employee and trailer records into the file opened as ArqMagto.
Imports VBLibrary

Partial Friend Class f76Rais2008
    Inherits VBLibrary.VB6Form

#Region "cmdGeraRais"

	''' <summary>
	''' The whole routine shares form-level state with the fGera* and fGet* helpers (sCodEmp,
	''' dsetrat, dsetrai, ArqMagto, vrRegDisq, the vt* arrays), so the order of labels and calls
	''' below matters. Each exit goes through Fecha_Arquivo, which resets progress, closes the file
	''' if ArqAberto is set and restores the mouse pointer.
	''' </summary>
	Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click
		Dim vCont As Short
		Dim vTerminou As Short
		Dim RetComando As Short

        ' Stack of resume points for the disk-change block at Troca_Disquete. Before jumping there
        ' the code pushes a marker, and Retorna_Pilha pops it to decide where to continue. Only
        ' the value 1 is pushed, and it leads back to Reinicia_Disquete. An empty stack at
        ' Retorna_Pilha raises an error that ends in the error handler.
        Dim vrNivelPilha As New Stack(Of Integer)
		Dim Retorno As Short
		Dim Retorno2 As Boolean

		Dim TextoRem As String
		Dim posRem As Short
		Dim vrNomeArq As String
		Dim svAux As String
		Dim sAux As String
		Dim nsql As String

		Dim nrContr As Short
		Dim ArqAberto As Boolean
		Dim auxContr As Single
		Dim vContProg As Integer
		Dim vTotReg As Integer
		Dim vAux1 As String
		Dim vCodSind1 As String
		Dim vCodSind2 As String

		Dim vAxValTrab As Short
		Dim vAxValDoAdm As Short
		Dim auxCont1 As Double

		Dim ResFerias As Double
		Dim ResHorExtras As Double
		Dim ResHorExtrasM As Short
		Dim ResAcrSalar As Double
		Dim ResAcrSalarM As Short
		Dim ResOutrAcrSalar As Double
		Dim ResOutrAcrSalarM As Short
		Dim ResMultaFGTS As Double
		Dim ValorContrAssocP1 As Double
		Dim ValorContrAssociativaP2 As Double
		Dim ValorContrSindical As Double
		Dim ValorContrAssistencial As Double
		Dim ValorContrConfederativa As Double
		Dim vrRegOK As Boolean
		Dim nro As Short

		Dim vCont1 As Short
		Dim vCont3 As Short

		Dim VincAux As Short
        Dim vrAux As String

		Dim MesAux As Object
		Dim DtAux As Object
		Dim dtLotAux As String
		Dim seqLotAux As String
		Dim dtEntradaAux As Object

		Dim vrFlag1CNPJ As Short
		Dim vEmpAux As String
		Dim vFilAnt As Short

        ' Every runtime error, including the one raised when the save dialog is cancelled, goes to
        ' Erro_Imprimir_Click. That handler can resume at Seleciona_Arquivo, retry, skip the
        ' failing statement or close the file.
        On Error GoTo Erro_Imprimir_Click


			' Validation happens in tab order: tab 0 (year, rectification date, PAT, value), tab 1
			' (person types, generation date), tab 2 (responsible party). On the first failure the
			' code switches SSTab1 to the tab that holds the bad field, focuses it where possible
			' and leaves before any file or table is touched.
			If ((Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999)) Then

				RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 0
				txeAnoRef.SetFocus()
				Exit Sub
			End If

			' A rectification date is needed only when the second rectification option is
			' selected.
			If (opRaisRetif(1).Value = True) Then
				If Not VB6Methods.IsDate6(txeDtRetif.Text) Then
					RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
					SSTab1.Tab = 0
					txeDtRetif.SetFocus()
					Exit Sub
				End If
			End If


			' One of the two PAT participation options must be selected. Later, opPartPAT(0)
			' counts every worker in the PAT totals, and opPartPAT(1) counts only those flagged
			' through a user field.
			If ((Not opPartPAT(0).Value And Not opPartPAT(1).Value)) Then
				VB6Methods.MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", MsgBoxStyle.Information, "Crítica")
				SSTab1.Tab = 0
				Exit Sub
			End If

			' A non-numeric or zero value is rejected, because it is used to build Lim5SM below.
			If Not VB6Methods.IsNumeric6(txVal.Text) Or Val(txVal.Text) = 0 Then
				RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 0
				txVal.SetFocus()
				Exit Sub
			End If

			' Lim5SM is five times the entered value. For example, 415 gives 2075. In phase 3 each
			' link's salary is compared with it to split the PAT counts into Vinc5SM (at or below)
			' and VincAc5SM (above).
			Lim5SM = CDbl(txVal.Text)
			Lim5SM = Lim5SM * 5



		' Each selected person-type entry is cut at its first hyphen, so "01-Employee" stores
		' "01". The codes go into vtTpPess(1..nro), and phases 1 and 2 OR them into their queries.
		' nro = 0 means nothing was selected and stops the run.
		nro = 0
		For vCont = 0 To lstTpPes.ListCount - 1
			If lstTpPes.Selected(vCont) Then
				TextoRem = lstTpPes.List(vCont)
				posRem = InStr(TextoRem, "-")
				TextoRem = Strings.Left(TextoRem, posRem - 1)
				nro = nro + 1
				vtTpPess(nro) = TextoRem
			End If
        Next vCont

        If nro = 0 Then
            RetComando = CR77Lib.oErr.CR_Msg(264, 64, "Crítica")
            SSTab1.Tab = 1
            Exit Sub
        End If

			If Not VB6Methods.IsDate6(Trim(txeDtGeracao.Text)) Then
				RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 1
				txeDtGeracao.SetFocus()
				Exit Sub
			End If

			' One inscription type must be chosen, and its matching field (CNPJ, CEI or CPF) must
			' not be empty.
			If ((Not opTpPess(0).Value And Not opTpPess(1).Value And Not opTpPess(2).Value)) Then
				VB6Methods.MsgBox6("Selecione o tipo de inscrição do responsável!", MsgBoxStyle.Information, "Crítica")
				SSTab1.Tab = 2
				Exit Sub
			Else
				If opTpPess(0).Value = True Then
					If CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
						RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
						SSTab1.Tab = 2
						txeCGC.SetFocus()
						Exit Sub
					End If
				ElseIf opTpPess(1).Value = True Then
					If CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI) = "" Then
						RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
						SSTab1.Tab = 2
						txeCEI.SetFocus()
						Exit Sub
					End If
				Else

					If CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF) = "" Then
						RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
						SSTab1.Tab = 2
						txeCPF.SetFocus()
						Exit Sub
					End If

					' An 11-digit CPF is checked with CR_fCalcDgCPF. A CPF with a bad check digit,
					' or with a length other than 11, is not rejected outright. The user is asked
					' to confirm, and only a vbYes answer lets generation go on.
					sAux = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
					If VB6Methods.Len6(sAux) = 11 Then
						If CR77Lib.oLib.CR_fCalcDgCPF(sAux) = False Then
							If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
								SSTab1.Tab = 2
								txeCPF.SetFocus()
								Exit Sub
							End If
						End If
					Else
						RetComando = CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
						If RetComando <> vbYes Then
							SSTab1.Tab = 2
							txeCPF.SetFocus()
							Exit Sub
						End If
					End If

				End If
			End If


			If Trim(txNomeResp.Text) = "" Then
				RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 2
				txNomeResp.SetFocus()
				Exit Sub
			End If

			If Trim(txEndRua.Text) = "" Then
				RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 2
				txEndRua.SetFocus()
				Exit Sub
			End If

			' The state is optional. When given, it is upper-cased in place and must be known to
			' CR_fGetDescrCarac under "ESTADO", otherwise the run stops.
			If Trim(txEndEstado.Text) <> "" Then
				txEndEstado.Text = UCase(txEndEstado.Text)
				If CR77Lib.oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
					RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
					SSTab1.Tab = 2
					txEndEstado.SetFocus()
					Exit Sub
				End If
			End If

			' The phone must have the form area-hyphen-number with both parts numeric. For
			' example, "11-55551234" sets DDDTelefone "11" and NroTelefone "55551234" for the
			' record writers. Text with no hyphen, or with a non-numeric part, is rejected.
			vCont = InStr(txTelefone.Text, "-")
			If vCont = 0 Then
				RetComando = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
				SSTab1.Tab = 2
				txTelefone.SetFocus()
				Exit Sub
			Else
				vrRegOK = VB6Methods.IsNumeric6(Mid(txTelefone.Text, 1, vCont - 1))
				If vrRegOK Then vrRegOK = VB6Methods.IsNumeric6(Mid(txTelefone.Text, vCont + 1, VB6Methods.Len6(txTelefone.Text)))
				If Not vrRegOK Then
					RetComando = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
					SSTab1.Tab = 2
					txTelefone.SetFocus()
					Exit Sub
				Else
					DDDTelefone = Mid(txTelefone.Text, 1, vCont - 1)
					NroTelefone = Mid(txTelefone.Text, vCont + 1, VB6Methods.Len6(txTelefone.Text))
				End If
			End If


			If CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega) = "" Then
				RetComando = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 2
				txeCpfRespEntrega.SetFocus()
				Exit Sub
			End If


			' Same confirm-to-continue CPF rule as above, applied to the person responsible for
			' delivery.
			sAux = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega)
			If VB6Methods.Len6(sAux) = 11 Then
				If CR77Lib.oLib.CR_fCalcDgCPF(sAux) = False Then
					If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
						SSTab1.Tab = 2
						txeCpfRespEntrega.SetFocus()
						Exit Sub
					End If
				End If
			Else
				RetComando = CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
				If RetComando <> vbYes Then
					SSTab1.Tab = 2
					txeCpfRespEntrega.SetFocus()
					Exit Sub
				End If
			End If


		' In global mode the company list comes from the security restrictions as comma-separated
		' codes. The trailing comma is appended so that the parser at Proxima_Empresa finds a
		' terminator after the last code too.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            ' seleciona as empresas para geração do RAIS
            sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crTRestEmpresa)
            sListaEmp &= ","
        End If
' The drive and path errors 71 and 76 on the first file send control back here through Resume, so
' this block must be able to run again. It therefore clears ArqAberto and reopens the dialog.
Seleciona_Arquivo:
        ArqAberto = False
        oCmDialog.DialogTitle = "Salva arquivo RAIS como"
        oCmDialog.Filter = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        oCmDialog.FileName = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			oCmDialog.InitDir = ""
			' With CancelError set, pressing Cancel raises an error instead of returning, and the
			' handler catches it and leaves quietly.
			oCmDialog.CancelError = True
			oCmDialog.Action = 2
			VB6Methods.DoEvents6()
			Me.Refresh()
			vrNomeArq = oCmDialog.FileName
			svAux = Strings.Left(vrNomeArq, 1)

			' The first character of the chosen path is checked as a drive letter. Options 0 and 1
			' refuse a path on drive A or B, and option 2 (removable disk) requires one.
			If (opMgDest(0).Value Or opMgDest(1).Value) Then
				If svAux = "A" Or svAux = "B" Then
					RetComando = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
					Exit Sub
				End If
			End If
			If opMgDest(2).Value Then
				If ((svAux <> "A") And (svAux <> "B")) Then
					RetComando = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
					Exit Sub
				End If
			End If

			If vrNomeArq = "" Then
                Exit Sub
            End If

			' With option 1 the file gets the extension ".001". Troca_Disquete later replaces the
			' last three characters with the next counter, so the second file ends in ".002".
			If opMgDest(1).Value Then
				vrNomeArq = vrNomeArq & ".001"
			End If


			nrContr = 1

			' The file is opened for output with a free handle kept in the form-level ArqMagto.
			' ArqAberto records that Fecha_Arquivo and the error paths must close it.
			ArqMagto = VB6FileMethods.FreeFile6(0)
			VB6FileMethods.FileOpen6(ArqMagto, vrNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 550)

			ArqAberto = True

			MyBase.MousePointer = VBRUN.MousePointerConstants.vbHourglass


			' The PAT counter array is reset once per run, not per company, so totals for each
			' filial and link add up across every company processed. Index 0 is a valid slot that
			' the searches in phase 3 start from.
			ReDim vtVincRais(0)

			' In unified mode fMontaProcUnif prepares the tables that the queries and filial
			' mappings below read (tbEmpUnif, tbEmp, tbFil, tbFilUni, sCodEmpUnif). A result of -1
			' aborts the run and closes the file.
			If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
				Retorno = fMontaProcUnif()
				If Retorno = -1 Then
					GoTo Fecha_Arquivo
				End If
			End If

			vrCodGrupo = 8

			' Global mode clears RAIS_TRAB and RAIS for everything up front with Exclui(1).
			' Single-company mode clears only the current company later, with Exclui(0) after
			' setting CodEmpresa.
			If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked) Then
				' exclui todos os arquivos RAIS_TRAB e RAIS
				oRaisTrab.Exclui(1)
				oRais.Exclui(1)
			End If

			' Run-wide counters shared with the record writers are reset here. IdReg0 = 0 lets
			' global mode write its single header record only once, and vrRegDisq counts records
			' on the current disk.
			iIndEmp = 0
			iNrEmpProc = 0
			vr_Tp1_Tot = 0
			vr_Tp2_Tot = 0
			vrNrSeq = 0
			vrRegDisq = 0
			vTerminou = 0
			IdReg0 = 0
			IdReg9 = 0

' Global mode takes the next code from sListaEmp by scanning from iIndEmp to the next comma. With
' "001,002," the first pass takes positions 1-3 ("001") and leaves iIndEmp at 4. The second pass
' takes "002" and leaves it at 8. The third pass finds no comma after position 9 and jumps to
' Gera_Trailer.
Proxima_Empresa:
			' seleciona as empresas para geração do RAIS
			If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked) Then

				iIndEmp = iIndEmp + 1
				vCont = InStr(iIndEmp, sListaEmp, ",", CompareMethod.Binary)
				If vCont = 0 Then GoTo Gera_Trailer
				sCodEmp = Mid(sListaEmp, iIndEmp, vCont - iIndEmp)
				iNrEmpProc = iNrEmpProc + 1
				iIndEmp = vCont
			Else
				iNrEmpProc += 1
				sCodEmp = CR77LibLogin.HSIS.CodEmpresa
			End If


				Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

			' In single-company mode only this company's staging and RAIS rows are removed, so a
			' rerun replaces its earlier data.
			If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked) Then
				With oRaisTrab
					.CodEmpresa = sCodEmp
					.Exclui(0)
				End With
			End If

			If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked) Then
				With oRais
					.CodEmpresa = sCodEmp
					.Exclui(0)
				End With
			End If


			' pesquisa filiais procuracao
			Retorno = fPesqPrRaisFil()
			' fPesqPrRaisFil must run before phase 1, because the filial filter below reads vtFil,
			' NroFil and vtPrFil. A result of -1 aborts.
			If Retorno = -1 Then
				GoTo Fecha_Arquivo
			End If


			Dim vrAchou As Boolean

			' Phase 1 selects people with an external registration who take part in RAIS, whose
			' contract began by DtFinal and who had no termination before dtInicio. Unified mode
			' ORs every company in tbEmpUnif. The closing parenthesis at the end belongs to the
			' person-type filter, which therefore needs nro >= 1, as checked earlier.
			sAux = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC,"
			sAux = sAux & " PESSOA_PESS"

			If (chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked) Then
				sAux = sAux & " WHERE mteCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			Else
				For vCont = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
					If vCont = 1 Then
						sAux = sAux & " WHERE (mteCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
					Else
						sAux = sAux & " OR mteCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
					End If
                Next vCont
                sAux = sAux & ")"
            End If

            sAux = sAux & " AND mteCodPessoa = pesCodPessoa"
            sAux = sAux & " AND pesCodPessoa = pfuCodPessoa"
            sAux = sAux & " AND pfuCodPessoa = pffCodPessoa"
            sAux = sAux & " AND pffRAISPartcipa = 1"

            sAux = sAux & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
            sAux = sAux & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
            sAux = sAux & " OR  pffDtRescisao is Null)"

            For vCont = 1 To nro
                If vCont = 1 Then
                    sAux = sAux & " AND (pesTipoPessoa = '" & Replace(CStr(vtTpPess(vCont)), "'", "''") & "'"
                Else
                    sAux = sAux & " OR pesTipoPessoa = '" & Replace(CStr(vtTpPess(vCont)), "'", "''") & "'"
                End If
            Next vCont
            sAux = sAux & ")"


            ' The progress step is 100 divided by the row count. With 400 rows auxContr is 0.25,
            ' so row 200 shows 50%. Each phase recomputes it from its own count.
            vTotReg = 0
			nsql = "SELECT Count(*) AS C" & sAux
			dset = CR77LibLogin.HSIS.BDConexao.Execute(nsql)
			vTotReg = dset.Fields("c").Value
			If vTotReg > 0 Then
				auxContr = 100 / vTotReg
				vContProg = 0
			End If


			' The same FROM/WHERE text used for the count is reused here, so the total matches the
			' rows that are read.
			nsql = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno" & sAux

            nsql = nsql & " ORDER BY mteNroFilial, mteCodPessoa ASC"
			dset = CR77LibLogin.HSIS.BDConexao.Execute(nsql)


				Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

' Phase 1 row loop. Each row either ends at Fase1_Proximo or leaves through Fecha_Arquivo on a
' fatal inconsistency.
Fase1_Loop:
			If dset.EOF Then GoTo Fase1_Fim

			' When the second situation option is set, each row's filial must be found in the
			' filial table, or in the company/filial pairs in unified mode. A missing filial stops
			' the whole run, and a filial whose column 9 flag is "N" is skipped.
			If opSitEst(1).Value Then
				If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then

					For Retorno = 1 To NroFil
						If vtFil(Retorno) = dset.Fields("mteNroFilial").Value Then Exit For
                    Next Retorno
                    If Retorno > NroFil Then
                        VB6Methods.MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
                        GoTo Fecha_Arquivo
                    End If
                    If (vtPrFil(Retorno, 9) = "N") Then GoTo Fase1_Proximo
                Else
                    For Retorno = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                        If (dset.Fields("MteCodEmpresa").Value = tbEmp(Retorno)) And (dset.Fields("mteNroFilial").Value = tbFil(Retorno)) Then Exit For
                    Next Retorno
                    If Retorno > VB6ArrayMethods.UBound6(tbEmp, 1) Then
                        VB6Methods.MsgBox6("Filial Inexistente! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
                        GoTo Fecha_Arquivo
                    End If

                    If (vtPrFil(Retorno, 9) = "N") Then GoTo Fase1_Proximo
                End If

            End If

            ' A person with an entry movement (CE, FE, IE or TE) dated after DtFinal is not staged
            ' from the registration, because the current registration then stems from an entry
            ' after the reference period. Unified mode looks up history under the unified company
            ' and the mapped filial from tbFilUni.
            sAux = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value

            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                sAux = sAux & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
            Else
                sAux = sAux & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"

                vrAchou = False
                For Retorno = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                    If (dset.Fields("MteCodEmpresa").Value = tbEmp(Retorno)) And (dset.Fields("mteNroFilial").Value = tbFil(Retorno)) Then
                        sAux = sAux & " AND hmvNroFilial = " & CStr(tbFilUni(Retorno))
                        vrAchou = True
                    End If
                Next Retorno

                ' A company/filial pair with no match in tbEmp/tbFil has no unified filial number,
                ' so the run stops instead of querying history without a filial filter.
                If vrAchou = False Then
                    VB6Methods.MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
                    GoTo Fecha_Arquivo
                End If
            End If

            sAux = sAux & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
            sAux = sAux & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
            sAux = sAux & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
            sAux = sAux & " ORDER BY hmvDataMovimentacao DESC"

            dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sAux)
            If dsetvt.EOF = False Then GoTo Fase1_Proximo

				' The person is staged under the processing company with origin "C". In unified
				' mode the filial is the unified filial number. A nonzero Retorno from Salva
				' aborts.
				With oRaisTrab
					.CodEmpresa = sCodEmp
					If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
						.NroFilial = dset.Fields("mteNroFilial").Value
					Else
						vrAchou = False
						For Retorno = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
							If (dset.Fields("MteCodEmpresa").Value = tbEmp(Retorno)) And (dset.Fields("mteNroFilial").Value = tbFil(Retorno)) Then
								.NroFilial = tbFilUni(Retorno)
								vrAchou = True
							End If
						Next Retorno
						If vrAchou = False Then
							VB6Methods.MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
							GoTo Fecha_Arquivo
						End If
					End If
					.CodPessoa = dset.Fields("mteCodPessoa").Value
					.Origem = "C"
					.Salva()
					If .Retorno <> 0 Then GoTo Fecha_Arquivo
				End With


Fase1_Proximo:
			vContProg = vContProg + 1

            Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/4", CShort(vContProg * auxContr))

			dset.MoveNext()
			VB6Methods.DoEvents6()
			GoTo Fase1_Loop

Fase1_Fim:

			' localiza os assalariados com data movimentacao
			' ausentes do historico mas que tenha data de alteração
			' no mês a ser processado
			sAux = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
			sAux = sAux & " PESSOA_PESS"
			If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
				sAux = sAux & " WHERE hmvCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			Else
				sAux = sAux & " WHERE hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
			End If
			sAux = sAux & " AND hmvCodPessoa = pesCodPessoa"
			sAux = sAux & " AND pesCodPessoa = pfuCodPessoa"
			sAux = sAux & " AND pfuCodPessoa = pffCodPessoa"
			sAux = sAux & " AND pffRAISPartcipa = 1"

			sAux = sAux & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
			sAux = sAux & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
			sAux = sAux & " OR  pffDtRescisao is Null)"


			' Phase 2 takes history rows with an entry movement on or before DtFinal, or an exit
			' movement on or after dtInicio. This catches people who left during the year or whose
			' registration no longer points to this company.
			sAux = sAux & " AND ((hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
			sAux = sAux & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
			sAux = sAux & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"
			sAux = sAux & " OR (hmvDataMovimentacao >=" & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
			sAux = sAux & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
			sAux = sAux & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"


			For vCont = 1 To nro

				If vCont = 1 Then
					sAux = sAux & " AND (pesTipoPessoa = '" & Replace(CStr(vtTpPess(vCont)), "'", "''") & "'"
				Else
					sAux = sAux & " OR pesTipoPessoa = '" & Replace(CStr(vtTpPess(vCont)), "'", "''") & "'"
				End If
            Next vCont
            sAux = sAux & ")"


            vTotReg = 0
			nsql = "SELECT Count(*) AS C" & sAux
			dset = CR77LibLogin.HSIS.BDConexao.Execute(nsql)
			vTotReg = dset.Fields("c").Value
			If vTotReg > 0 Then
				auxContr = 100 / vTotReg
				vContProg = 0
			End If

			nsql = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna" & sAux
			nsql = nsql & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"
			dset = CR77LibLogin.HSIS.BDConexao.Execute(nsql)

			Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

Fase2_Loop:
			If dset.EOF Then GoTo Fase2_Fim

			' Unlike phase 1, this lookup always uses vtFil/NroFil, with no unified-mode branch.
			If opSitEst(1).Value Then
				For Retorno = 1 To NroFil
					If vtFil(Retorno) = dset.Fields("hmvNroFilial").Value Then Exit For
                Next Retorno
                If Retorno > NroFil Then
                    VB6Methods.MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields("hmvNroFilial").Value & " (Matr." & dset.Fields("pesMatrExterna").Value & ")", MsgBoxStyle.Critical, "RAIS")
                    GoTo Fecha_Arquivo
                End If
                If vtPrFil(Retorno, 9) = "N" Then GoTo Fase2_Proximo
            End If

            ' For a movement dated before dtInicio the person is skipped if a later entry movement
            ' exists, because that newer entry supersedes it. Dates are compared as yyyy/mm/dd
            ' text, which sorts in the same order as the dates.
            If VB6Methods.Format6(dset.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") < VB6Methods.Format6(dtInicio, "yyyy/mm/dd") Then
                sAux = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value
                If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                    sAux = sAux & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                Else
                    sAux = sAux & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
                End If
					sAux = sAux & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(CStr(dset.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
					sAux = sAux & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
					sAux = sAux & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
					sAux = sAux & " ORDER BY hmvDataMovimentacao DESC"
					dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sAux)
					If dsetvt.EOF = False Then GoTo Fase2_Proximo
				End If

				With oRaisTrab
					.CodEmpresa = sCodEmp
					.NroFilial = dset.Fields("hmvNroFilial").Value
					.CodPessoa = dset.Fields("hmvCodPessoa").Value
					' RegJaExiste stops phase 2 from duplicating a person already staged in phase 1
					' or by an earlier history row. Only people not yet staged are saved, with
					' origin "H".
					If Not .RegJaExiste() Then
						.Origem = "H"
						.Salva()
						If .Retorno <> 0 Then GoTo Fecha_Arquivo
					End If
				End With

Fase2_Proximo:
				vContProg = vContProg + 1

                Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/4", CShort(vContProg * auxContr))

				dset.MoveNext()
				GoTo Fase2_Loop

Fase2_Fim:

			' Phase 3 joins the staged people with person, contract, company, filial and
			' work-schedule data. The joins are inner joins, so a staged person without a matching
			' schedule group, person row or filial gives no row and gets no RAIS record.
			sAux = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
			sAux = sAux & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
			sAux = sAux & " WHERE  ratCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			sAux = sAux & " AND ratCodPessoa = pesCodPessoa"
			sAux = sAux & " AND pesCodPessoa = pfuCodPessoa"
			sAux = sAux & " AND pfuCodPessoa = pffCodPessoa"
			sAux = sAux & " AND pffCodPessoa = pfiCodPessoa"
			sAux = sAux & " AND pffCodHorario = H.CodHorario"
			' Schedules are matched only under company code '000', whichever company is being
			' processed.
			sAux = sAux & " AND H.CodEmpresa = '000'"
			sAux = sAux & " AND H.CodEmpresa = GH.CodEmpresa"
			sAux = sAux & " AND H.CodGrupo = GH.CodGrupo"
			sAux = sAux & " AND ratCodEmpresa = empCodEmpresa"
			sAux = sAux & " AND ratCodEmpresa = filCodEmpresa"
			sAux = sAux & " AND ratNroFilial = filNroFilial"


			vTotReg = 0
			nsql = "SELECT Count(*) AS C" & sAux
			dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(nsql)
			vTotReg = dsetrat.Fields("c").Value
			If vTotReg > 0 Then
				auxContr = 100 / vTotReg
				vContProg = 0
			End If

			nsql = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
			nsql = nsql & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
			nsql = nsql & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
			nsql = nsql & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
			nsql = nsql & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
			nsql = nsql & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
			nsql = nsql & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
			nsql = nsql & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
			nsql = nsql & " pffRacaCor,"
			nsql = nsql & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
			nsql = nsql & sAux
			nsql = nsql & " ORDER BY ratNroFilial, ratCodPessoa ASC"
			dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(nsql)

            ' vtFilEx marks filial numbers 1..9999 that receive at least one worker in phase 3.
            ' After the loop, unmarked filials whose flag allows it get a negative declaration.
            ' Filial numbers must therefore stay within 1..9999.
            For vCont = 1 To 9999
                vtFilEx(vCont) = 0
            Next vCont

            Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
Fase3_Loop:
            If dsetrat.EOF Then GoTo Fase3_Fim

            ' fGetRemun is called for each staged person before the link loop. The loop then reads
            ' the per-month arrays (vtVinc, vtRaisGlo, vtVincSind) and the link list (iNroVincDif,
            ' vtVincDifCod, vtVincDifInscr, vtVincCodGRPS) as they stand after that call. A result
            ' of -1 aborts.
            Retorno = fGetRemun()
            If Retorno = -1 Then
                GoTo Fecha_Arquivo
            End If

            vtFilEx(dsetrat.Fields.Item("ratNroFilial").Value) = 1

            ' One RAIS row is built for each distinct link, so a person who changed link during
            ' the year gets several rows. In each row the monthly and total values count only the
            ' months m where vtVinc(m) equals the current link code.
            For vCont = 1 To iNroVincDif

                With oRais
                    .CodEmpresa = sCodEmp
                    .NroFilial = dsetrat.Fields("ratNroFilial").Value
                    .CodPessoa = dsetrat.Fields("ratCodPessoa").Value
                    .Negativa = 0
                    ' PIS and CPF are padded to 11 digits, with "00000000000" when null. The name
                    ' is cut to 30 characters.
                    .PisPasep = If(IsDBNull(dsetrat.Fields("pfiPISNumeroDigito").Value), "00000000000", VB6Methods.Format6(dsetrat.Fields("pfiPISNumeroDigito").Value, "00000000000"))
                    .Nome = Strings.Left(dsetrat.Fields("pesNomeExtenso").Value, 30)
                    ' Dates in the record are plain digits with no separators. A birth date of 5
                    ' March 1980 becomes "05031980".
                    .DtNasc = VB6Methods.Format6(Day(dsetrat.Fields("pfiDataNascim").Value), "00") & VB6Methods.Format6(Month(dsetrat.Fields("pfiDataNascim").Value), "00") & VB6Methods.Format6(Year(dsetrat.Fields("pfiDataNascim").Value), "0000")
                    .Nacion = If(IsDBNull(dsetrat.Fields("pfiNacionalidade").Value), "00", dsetrat.Fields("pfiNacionalidade").Value)
                    ' The arrival year is filled only for a nationality other than "10" with an
                    ' arrival date present. In every other case it is "0000".
                    If IsDBNull(dsetrat.Fields("pfiNacionalidade").Value) OrElse Trim(dsetrat.Fields("pfiNacionalidade").Value) <> "10" Then
                        If Not IsDBNull(dsetrat.Fields("pfiDtChegada").Value) Then
                            .AnoCheg = VB6Methods.Format6(Year(dsetrat.Fields("pfiDtChegada").Value), "0000")
                        Else
                            .AnoCheg = "0000"
                        End If
                    Else
                        .AnoCheg = "0000"
                    End If
                    If Not IsDBNull(dsetrat.Fields("pfiGrauInstrucao").Value) Then
                        vrCodRAIS = fGetCodRAIS("GRAUINST", dsetrat.Fields("pfiGrauInstrucao").Value)
                        If (Trim(vrCodRAIS) = "") Then
                            .GrauInstr = "0"
                        Else
                            .GrauInstr = vrCodRAIS
                        End If
                    Else
                        .GrauInstr = "0"
                    End If
                    .CPF = If(IsDBNull(dsetrat.Fields("pfiCPFNumeroDigito").Value), "00000000000", VB6Methods.Format6(dsetrat.Fields("pfiCPFNumeroDigito").Value, "00000000000"))
                    ' The CTPS number goes through Val, which drops leading zeros and any
                    ' non-numeric tail. It is then left-padded to 8 digits, or cut to its first 8
                    ' when longer. "12345" becomes "00012345". The series follows the same rule
                    ' with 5 digits.
                    If Not IsDBNull(dsetrat.Fields("pfiCTPSNumero").Value) Then
                        vAux1 = CStr(Val(dsetrat.Fields("pfiCTPSNumero").Value))
                        RetComando = VB6Methods.Len6(vAux1)
                        If RetComando > 8 Then
                            .NumCart = Strings.Left(vAux1, 8)
                        Else
                            .NumCart = Strings.Right("00000000" & vAux1, 8)
                        End If
                    Else
                        .NumCart = "00000000"
                    End If
                    If Not IsDBNull(dsetrat.Fields("pfiCTPSSerie").Value) Then
                        vAux1 = CStr(Val(dsetrat.Fields("pfiCTPSSerie").Value))
                        RetComando = VB6Methods.Len6(vAux1)
                        If RetComando > 5 Then
                            .SerieCart = Strings.Left(vAux1, 5)
                        Else
                            .SerieCart = Strings.Right("00000" & vAux1, 5)
                        End If
                    Else
                        .SerieCart = "00000"
                    End If


                    ' The admission date comes from fGetDtEntr when the link has no separate
                    ' inscription (14 zeros) or is the person's first link. Later links start at a
                    ' boundary derived from the link's months, with admission type "4" and the
                    ' current company/filial as the previous employer.
                    If vtVincDifInscr(vCont) = New String("0", 14) Then
                        Retorno = fGetDtEntr()
                    Else
                        If vCont = 1 Then
                            Retorno = fGetDtEntr()
                        Else
                            VincAux = 0
                            ' Exit For stops at the first month that belongs to this link, so
                            ' VincAux is the month the link starts.
                            For vCont1 = 1 To 12
                                If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                                    VincAux = vCont1
                                    Exit For
                                End If
                            Next vCont1
                            If VincAux <> 0 Then
                                ' MesAux is the last day of that month, for example "31/03/2008"
                                ' for month 3 of 2008. The person's lotação history is read as of
                                ' that date.
                                MesAux = VB6Methods.Format6(CStr(CR77Lib.oLib.CR_fUltimoDiaMes(VincAux, CShort(txeAnoRef.Text))) & "/" & VB6Methods.Format6(VincAux, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                Retorno2 = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, CStr(MesAux), dtLotAux, seqLotAux, dtEntradaAux)
                                If Retorno2 And (dtEntradaAux <> "") Then
                                    MesAux = VB6Methods.Format6("01/" & VB6Methods.Format6(VincAux, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                    ' An entry date on or after the first of the month becomes the
                                    ' admission date, so an entry on 15/03/2008 gives "15032008".
                                    ' An earlier entry, or a lookup with no entry date, gives the
                                    ' first of the month, "01032008".
                                    If VB6Methods.Format6(dtEntradaAux, "yyyy/mm/dd") >= VB6Methods.Format6(MesAux, "yyyy/mm/dd") Then
                                        .dtAdm = VB6Methods.Format6(Day(CDate(dtEntradaAux)), "00") & VB6Methods.Format6(Month(CDate(dtEntradaAux)), "00") & VB6Methods.Format6(Year(CDate(dtEntradaAux)), "0000")
                                        .TpAdm = "4"
                                        .CodEmpresaAnt = sCodEmp
                                        .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    Else
                                        .dtAdm = "01" & VB6Methods.Format6(Month(CDate(MesAux)), "00") & VB6Methods.Format6(Year(CDate(MesAux)), "0000")
                                        .TpAdm = "4"
                                        .CodEmpresaAnt = sCodEmp
                                        .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    End If
                                Else
                                    .dtAdm = "01" & VB6Methods.Format6(Month(CDate(MesAux)), "00") & VB6Methods.Format6(Year(CDate(MesAux)), "0000")
                                    .TpAdm = "4"
                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                End If
                            Else
                                Retorno = fGetDtEntr()
                            End If
                        End If
                    End If
                    If Retorno = -1 Then
                        GoTo Fecha_Arquivo
                    End If

                    If Not IsDBNull(dsetrat.Fields("pffRAISTpSalario").Value) Then
                        vrCodRAIS = fGetCodRAIS("TPSLRAIS", dsetrat.Fields("pffRAISTpSalario").Value)
                        If (Trim(vrCodRAIS) = "") Then
                            .TipoSal = "0"
                        Else
                            .TipoSal = vrCodRAIS
                        End If
                    Else
                        .TipoSal = "0"
                    End If

                    If IsDBNull(dsetrat.Fields("CHSemanal").Value) Then
                        .Horas = "00"
                    Else
                        .Horas = VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrat.Fields("CHSemanal").Value), "00")
                    End If

                    If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
                        vrCodRAIS = fGetCodRAIS("VINCRAIS", dsetrat.Fields("pffRAISTpVinculo").Value)
                        If (Trim(vrCodRAIS) = "") Then
                            .VincEmpr = "00"
                        Else
                            .VincEmpr = VB6Methods.Format6(vrCodRAIS, "00")
                        End If
                    Else
                        .VincEmpr = "00"
                    End If
                    If Not IsDBNull(dsetrat.Fields("pffFGTSDtOpcao").Value) Then
                        .Opcao = "1"
                        .MesOpcao = VB6Methods.Format6(Month(dsetrat.Fields("pffFGTSDtOpcao").Value), "00")
                        .AnoOpcao = VB6Methods.Format6(Year(dsetrat.Fields("pffFGTSDtOpcao").Value), "0000")
                    Else
                        .Opcao = "2"
                        .MesOpcao = "00"
                        .AnoOpcao = "0000"
                    End If
                    ' Leaving mirrors admission. fGetDtDeslg handles the plain case and the last
                    ' link, and earlier links end at a derived date with cause "31".
                    If vtVincDifInscr(vCont) = New String("0", 14) Then
                        Retorno = fGetDtDeslg()
                    Else
                        If vCont = iNroVincDif Then
                            Retorno = fGetDtDeslg()
                        Else
                            VincAux = 0
                            ' There is no Exit For here, so VincAux ends at the last month that
                            ' belongs to this link.
                            For vCont1 = 1 To 12
                                If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                                    VincAux = vCont1
                                End If
                            Next vCont1
                            If VincAux <> 0 Then
                                MesAux = VB6Methods.Format6(CStr(CR77Lib.oLib.CR_fUltimoDiaMes(VincAux, CShort(txeAnoRef.Text))) & "/" & VB6Methods.Format6(VincAux, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                ' The lookup date is the day after that month's last day, which is
                                ' the first day of the following month. The lotação in force there
                                ' shows when the next link began.
                                MesAux = VB6VariantMethods.DateAdd6("d", 1, MesAux)
                                Retorno2 = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, CStr(MesAux), dtLotAux, seqLotAux, dtEntradaAux)
                                If Retorno2 And (dtEntradaAux <> "") Then
                                    MesAux = VB6Methods.Format6("01/" & VB6Methods.Format6(VincAux, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                    ' A next entry after the first of the link's last month ends
                                    ' this link one day earlier. An entry on 10/07 gives DtDeslig
                                    ' "0907" (day and month only). Otherwise the link ends on the
                                    ' last day of its last month, for example "3006" for June.
                                    If VB6Methods.Format6(dtEntradaAux, "yyyy/mm/dd") > VB6Methods.Format6(MesAux, "yyyy/mm/dd") Then
                                        dtEntradaAux = VB6VariantMethods.DateAdd6("d", -1, dtEntradaAux)
                                        .DtDeslig = VB6Methods.Format6(Day(CDate(dtEntradaAux)), "00") & VB6Methods.Format6(Month(CDate(dtEntradaAux)), "00")
                                        .CausaDeslig = "31"
                                    Else
                                        .DtDeslig = VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(VincAux, CShort(txeAnoRef.Text)), "00") & VB6Methods.Format6(Month(CDate(MesAux)), "00")
                                        .CausaDeslig = "31"
                                    End If
                                Else
                                    .DtDeslig = VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(VincAux, CShort(txeAnoRef.Text)), "00") & VB6Methods.Format6(VincAux, "00")
                                    .CausaDeslig = "31"
                                End If
                            Else
                                Retorno = fGetDtDeslg()
                            End If
                        End If
                    End If
                    If Retorno = -1 Then
                        GoTo Fecha_Arquivo
                    End If

                    ' Contract salary is looked up at the final date (dtSaida) for the plain or
                    ' last link. An earlier link uses the last day of its last month.
                    If vtVincDifInscr(vCont) = New String("0", 14) Then
                        Retorno = fGetSalContr(dtSaida)
                    Else
                        If vCont = iNroVincDif Then
                            Retorno = fGetSalContr(dtSaida)
                        Else
                            VincAux = 0
                            For vCont1 = 1 To 12
                                If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                                    VincAux = vCont1
                                End If
                            Next vCont1

                            If VincAux <> 0 Then
                                MesAux = VB6Methods.Format6(CStr(CR77Lib.oLib.CR_fUltimoDiaMes(VincAux, CShort(txeAnoRef.Text))) & "/" & VB6Methods.Format6(VincAux, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                Retorno = fGetSalContr(MesAux)
                            Else
                                Retorno = fGetSalContr(dtSaida)
                            End If
                        End If
                    End If
                    If Retorno = -1 Then
                        GoTo Fecha_Arquivo
                    End If


                    ' Absences are searched over the same period as the row. For a plain link that
                    ' is from the later of dtEntrada and dtInicio up to dtSaida. For a split link
                    ' it runs from the first day of its first month to the last day of its last
                    ' month, and a link with no matching month falls back to the whole reference
                    ' period.
                    If vtVincDifInscr(vCont) = New String("0", 14) Then
                        If VB6Methods.Format6(dtEntrada, "yyyy/mm/dd") < VB6Methods.Format6(dtInicio, "yyyy/mm/dd") Then
                            vrAchou = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, dtSaida)
                        Else
                            vrAchou = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtEntrada, dtSaida)
                        End If
                    Else
                        vAxValTrab = 0
                        vAxValDoAdm = 0
                        For VincAux = 1 To 12
                            If vtVinc(VincAux) = vtVincDifCod(vCont) Then
                                If vAxValTrab = 0 Then
                                    vAxValTrab = VincAux
                                End If
                                vAxValDoAdm = VincAux
                            End If
                        Next VincAux
                        If vAxValTrab <> 0 And vAxValDoAdm <> 0 Then
                            MesAux = VB6Methods.Format6("01/" & VB6Methods.Format6(vAxValTrab, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                            DtAux = VB6Methods.Format6(CStr(CR77Lib.oLib.CR_fUltimoDiaMes(vAxValDoAdm, CShort(txeAnoRef.Text))) & "/" & VB6Methods.Format6(vAxValDoAdm, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                            vrAchou = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, MesAux, DtAux)
                        Else
                            vrAchou = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, DtFinal)
                        End If
                    End If
                    ' All three absence slots are cleared first, so empty slots are written as
                    ' "00"/"0000" and nothing carries over from the previous link or person.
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
                    If vrAchou Then
                        ' With fewer than four entries in vt_RaisAfast the entries fill slots 1 to
                        ' 3 in order.
                        If VB6ArrayMethods.UBound6(vt_RaisAfast, 1) < 4 Then
                            For vCont1 = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                                If vCont1 = 1 Then
                                    .MotAf1 = vt_RaisAfast(vCont1).MotvoAfa
                                    .DtIniAf1 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00")
                                    .DtFimAf1 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00")
                                ElseIf vCont1 = 2 Then
                                    .MotAf2 = vt_RaisAfast(vCont1).MotvoAfa
                                    .DtIniAf2 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00")
                                    .DtFimAf2 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00")
                                ElseIf vCont1 = 3 Then
                                    .MotAf3 = vt_RaisAfast(vCont1).MotvoAfa
                                    .DtIniAf3 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00")
                                    .DtFimAf3 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00")
                                End If
                            Next vCont1
                        Else
                            ' With four or more entries the code picks three entries in three
                            ' passes. Each pass marks the unmarked entry with the most days
                            ' (QtDiaAfa) by setting SituaAfa to "1", and with ">" a tie keeps the
                            ' earlier entry. The slots are then filled in the list's original
                            ' order, not by length. For days 10, 40, 5 and 20, the entries with
                            ' 10, 40 and 20 days fill slots 1 to 3.
                            For VincAux = 1 To 3
                                vAxValTrab = 0
                                vAxValDoAdm = 0
                                For vCont1 = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                                    If vt_RaisAfast(vCont1).SituaAfa = "" Then
                                        If vt_RaisAfast(vCont1).QtDiaAfa > vAxValTrab Then
                                            vAxValTrab = vt_RaisAfast(vCont1).QtDiaAfa
                                            vAxValDoAdm = vCont1
                                        End If
                                    End If
                                Next vCont1
                                vt_RaisAfast(vAxValDoAdm).SituaAfa = "1"
                            Next VincAux

                            VincAux = 0
                            For vCont1 = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                                If vt_RaisAfast(vCont1).SituaAfa = "1" Then
                                    VincAux = VincAux + 1

                                    If VincAux = 1 Then
                                        .MotAf1 = vt_RaisAfast(vCont1).MotvoAfa
                                        .DtIniAf1 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00")
                                        .DtFimAf1 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00")
                                    ElseIf VincAux = 2 Then
                                        .MotAf2 = vt_RaisAfast(vCont1).MotvoAfa
                                        .DtIniAf2 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00")
                                        .DtFimAf2 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00")
                                    ElseIf VincAux = 3 Then
                                        .MotAf3 = vt_RaisAfast(vCont1).MotvoAfa
                                        .DtIniAf3 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtIniAfa)), "00")
                                        .DtFimAf3 = VB6Methods.Format6(Day(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00") & VB6Methods.Format6(Month(CDate(vt_RaisAfast(vCont1).DtFimAfa)), "00")
                                    End If
                                End If
                            Next vCont1
                        End If
                        .QtdeDiasAf = iTotDiasAfast
                    End If

                    ' The CBO code is padded to six digits, and its rightmost six are kept. A null
                    ' value gives "000000".
                    .CBO = If(IsDBNull(cboColab), "000000", Strings.Right(VB6Methods.Format6(cboColab, "000000"), 6))


                    ' The salary reported, and compared with Lim5SM, is salContr plus vlrDiretor
                    ' for link type "80", plus totComis when the commission flag is 1 or 2.
                    auxCont1 = 0
                    auxCont1 = salContr

                    If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
                        If (dsetrat.Fields("pffRAISTpVinculo").Value = "80") Then
                            auxCont1 = auxCont1 + vlrDiretor
                        End If
                    End If

                    If dsetrat.Fields("pffRAISComissao").Value = 1 Or dsetrat.Fields("pffRAISComissao").Value = 2 Then
                        auxCont1 = auxCont1 + totComis
                    End If

                    .salContr = auxCont1

                    ' Each monthly remuneration comes from column 1 of vtRaisGlo, but only in
                    ' months that belong to the current link. Every other month is written as 0.
                    If vtVinc(1) = vtVincDifCod(vCont) Then
                        .RemJan = vtRaisGlo(1, 1)
                    Else
                        .RemJan = 0
                    End If
                    If vtVinc(2) = vtVincDifCod(vCont) Then
                        .RemFev = vtRaisGlo(2, 1)
                    Else
                        .RemFev = 0
                    End If

                    If vtVinc(3) = vtVincDifCod(vCont) Then
                        .RemMar = vtRaisGlo(3, 1)
                    Else
                        .RemMar = 0
                    End If
                    If vtVinc(4) = vtVincDifCod(vCont) Then
                        .RemAbr = vtRaisGlo(4, 1)
                    Else
                        .RemAbr = 0
                    End If
                    If vtVinc(5) = vtVincDifCod(vCont) Then
                        .RemMai = vtRaisGlo(5, 1)
                    Else
                        .RemMai = 0
                    End If
                    If vtVinc(6) = vtVincDifCod(vCont) Then
                        .RemJun = vtRaisGlo(6, 1)
                    Else
                        .RemJun = 0
                    End If
                    If vtVinc(7) = vtVincDifCod(vCont) Then
                        .RemJul = vtRaisGlo(7, 1)
                    Else
                        .RemJul = 0
                    End If
                    If vtVinc(8) = vtVincDifCod(vCont) Then
                        .RemAgo = vtRaisGlo(8, 1)
                    Else
                        .RemAgo = 0
                    End If
                    If vtVinc(9) = vtVincDifCod(vCont) Then
                        .RemSet = vtRaisGlo(9, 1)
                    Else
                        .RemSet = 0
                    End If
                    If vtVinc(10) = vtVincDifCod(vCont) Then
                        .RemOut = vtRaisGlo(10, 1)
                    Else
                        .RemOut = 0
                    End If
                    If vtVinc(11) = vtVincDifCod(vCont) Then
                        .RemNov = vtRaisGlo(11, 1)
                    Else
                        .RemNov = 0
                    End If
                    If vtVinc(12) = vtVincDifCod(vCont) Then
                        .RemDez = vtRaisGlo(12, 1)
                    Else
                        .RemDez = 0
                    End If

                    ' Columns 2 and 3 hold the 13th-salary advance and the 13th salary. Both are
                    ' summed over the link's months, and a nonzero total is what makes the
                    ' matching month field be filled.
                    totAdt13 = 0
                    tot13Sal = 0
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            totAdt13 = totAdt13 + vtRaisGlo(vCont1, 2)
                            tot13Sal = tot13Sal + vtRaisGlo(vCont1, 3)
                        End If
                    Next vCont1
                    .RemAd13 = totAdt13
                    .Rem13Sal = tot13Sal

                    ' The advance month is the person's own month when it is set and nonzero,
                    ' otherwise the form-level mesAdt13. It is "00" when no advance was paid.
                    If totAdt13 <> 0 Then
                        If (Not IsDBNull(dsetrat.Fields("pffRAISMesAdt13Sal").Value)) Then
                            If dsetrat.Fields("pffRAISMesAdt13Sal").Value <> 0 Then
                                .MesAd13 = VB6Methods.Format6(Trim(dsetrat.Fields("pffRAISMesAdt13Sal").Value), "00")
                            Else
                                .MesAd13 = VB6Methods.Format6(mesAdt13, "00")
                            End If
                        Else
                            .MesAd13 = VB6Methods.Format6(mesAdt13, "00")
                        End If
                    Else
                        .MesAd13 = New String("0", 2)
                    End If

                    ' Filial parameter 24, or for a real link its group parameter with the filial
                    ' as fallback, is read here because it decides the 13th-salary month below.
                    If vtVincDifInscr(vCont) = New String("0", 14) Then
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                        vrAux = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
                    Else
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                        vrAux = CR77Lib.oModObj.CR_fPesqPrGrp(vtVincCodGRPS(vCont), 24)
                        If (Trim(vrAux) = "") Then vrAux = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
                    End If
                    ' The 13th-salary month is the person's own nonzero month, otherwise "99" when
                    ' that parameter is "S", otherwise the form-level mes13Sal. It is "00" when
                    ' nothing was paid.
                    If tot13Sal <> 0 Then
                        If (Not IsDBNull(dsetrat.Fields("pffRAISMes13Sal").Value)) Then
                            If dsetrat.Fields("pffRAISMes13Sal").Value <> 0 Then
                                .mes13Sal = VB6Methods.Format6(Trim(dsetrat.Fields("pffRAISMes13Sal").Value), "00")
                            Else
                                If UCase(vrAux) = "S" Then
                                    .mes13Sal = "99"
                                Else
                                    .mes13Sal = VB6Methods.Format6(mes13Sal, "00")
                                End If
                            End If
                        Else
                            If UCase(vrAux) = "S" Then
                                .mes13Sal = "99"
                            Else
                                .mes13Sal = VB6Methods.Format6(mes13Sal, "00")
                            End If
                        End If
                    Else
                        .mes13Sal = New String("0", 2)
                    End If

                    'Regra 3.2.3.4 Item 2
                    If Not IsDBNull(dsetrat.Fields("pffRacaCor").Value) Then
                        ' A stored race/colour of "0" is written as "1", and any other value keeps
                        ' its last character. When the field is null the form's txRacaCor default
                        ' is used, or a blank if that is empty too.
                        If (Trim(dsetrat.Fields("pffRacaCor").Value) = "0") Then
                            .RacaCor = "1"
                        Else
                            .RacaCor = Strings.Right(Trim(dsetrat.Fields("pffRacaCor").Value), 1)
                        End If
                    Else
                        If (txRacaCor.Text <> "") Then
                            .RacaCor = Strings.Right(Trim(txRacaCor.Text), 1)
                        Else
                            .RacaCor = Space(1)
                        End If
                    End If

                    ' Disability values 2 and 5 are written as 6, and 0, 3 and 4 as 0. Any other
                    ' value takes its type through the TPDEFIC table, blank when unmapped or null.
                    ' A null disability flag gives "0".
                    If Not IsDBNull(dsetrat.Fields("pfiDeficFisico").Value) Then
                        Select Case dsetrat.Fields("pfiDeficFisico").Value
                            Case 2, 5
                                .DeficFisico = 6
                            Case 0, 3, 4
                                .DeficFisico = 0
                            Case Else
                                If Not IsDBNull(dsetrat.Fields("pfiTipoDeficiencia").Value) Then
                                    vrTipoDefic = fGetCodRAIS("TPDEFIC", dsetrat.Fields("pfiTipoDeficiencia").Value)
                                    If (Trim(vrTipoDefic) = "") Then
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

                    'Regra 3.2.3.1 Item 1
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(9)
                    ' Global parameter 9 holds the number of a user field. A person whose field
                    ' reads "S" gets "1". A missing parameter, a missing field or any other value
                    ' gives "2".
                    If Not VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        .IndAlvara = "2"
                    Else
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            If (UCase(oEstCUs.VcuString) = "S") Then
                                .IndAlvara = "1"
                            Else
                                .IndAlvara = "2"
                            End If
                        Else
                            .IndAlvara = "2"
                        End If
                    End If

                    ' A sex value of 0 is written as "2", and any other value as "1".
                    If (dsetrat.Fields("pfiSexo").Value = 0) Then
                        .Sexo = "2"
                    Else
                        .Sexo = "1"
                    End If

                    ' Totals like this one add the matching vtRaisGlo column over the link's
                    ' months. Column 6 is notice pay, and columns 7 to 11 and 13 to 16 feed the
                    ' fields that follow.
                    AvisoPrevio = 0
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            AvisoPrevio = AvisoPrevio + vtRaisGlo(vCont1, 6)
                        End If
                    Next vCont1
                    .AvPrevioInd = AvisoPrevio

                    ResFerias = 0
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            ResFerias = ResFerias + vtRaisGlo(vCont1, 7)
                        End If
                    Next vCont1

                    'Regra 3.2.6.1
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(20)
                    ' When global parameter 20 names a user field and the person has a value
                    ' there, that value replaces the summed total instead of adding to it.
                    ' Parameters 21 to 27 follow the same override rule, and their month-count
                    ' fields (22, 24, 26) have no summed default and stay 0 without the field.
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            ResFerias = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResFerias = ResFerias

                    ResHorExtras = 0
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            ResHorExtras = ResHorExtras + vtRaisGlo(vCont1, 8)
                        End If
                    Next vCont1

                    'Regra 3.2.6.1
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(21)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            ResHorExtras = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResHorExtras = ResHorExtras

                    'Regra 3.2.6.1
                    ResHorExtrasM = 0
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(22)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            ResHorExtrasM = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResHorExtrasM = ResHorExtrasM


                    ResAcrSalar = 0
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            ResAcrSalar = ResAcrSalar + vtRaisGlo(vCont1, 9)
                        End If
                    Next vCont1

                    'Regra 3.2.6.1
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(23)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            ResAcrSalar = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResAcrSalar = ResAcrSalar

                    'Regra 3.2.6.1
                    ResAcrSalarM = 0
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(24)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            ResAcrSalarM = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResAcrSalarM = ResAcrSalarM


                    ResOutrAcrSalar = 0
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            ResOutrAcrSalar = ResOutrAcrSalar + vtRaisGlo(vCont1, 10)
                        End If
                    Next vCont1

                    'Regra 3.2.6.1
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(25)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            ResOutrAcrSalar = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResOutrAcrSalar = ResOutrAcrSalar

                    'Regra 3.2.6.1
                    ResOutrAcrSalarM = 0
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(26)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            ResOutrAcrSalarM = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResOutrAcrSalarM = ResOutrAcrSalarM

                    ResMultaFGTS = 0
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            ResMultaFGTS = ResMultaFGTS + vtRaisGlo(vCont1, 11)
                        End If
                    Next vCont1

                    'Regra 3.2.6.1
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(27)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            ResMultaFGTS = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResMultaFGTS = ResMultaFGTS

                    ValorContrAssocP1 = 0
                    ValorContrAssociativaP2 = 0
                    vCodSind1 = ""
                    vCodSind2 = ""
                    vCont1 = 1

                    ' Associative contributions (column 12) are split by union. The first union
                    ' code with a nonzero amount becomes union 1, and its later months add to
                    ' value 1. Any other union code goes to value 2, which takes the CNPJ of the
                    ' first such code, so a third distinct union also adds into value 2.
                    Do
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            If vtRaisGlo(vCont1, 12) <> 0 Then
                                If vCodSind1 = "" Then
                                    vCodSind1 = vtVincSind(vCont1)
                                    ValorContrAssocP1 = ValorContrAssocP1 + vtRaisGlo(vCont1, 12)
                                Else
                                    If vCodSind1 = vtVincSind(vCont1) Then
                                        ValorContrAssocP1 = ValorContrAssocP1 + vtRaisGlo(vCont1, 12)
                                    Else
                                        If vCodSind2 = "" Then
                                            vCodSind2 = vtVincSind(vCont1)
                                            ValorContrAssociativaP2 = ValorContrAssociativaP2 + vtRaisGlo(vCont1, 12)
                                        Else
                                            ValorContrAssociativaP2 = ValorContrAssociativaP2 + vtRaisGlo(vCont1, 12)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        vCont1 = vCont1 + 1
                    Loop Until vCont1 > 12

                    .ValorContrAssociativa1 = ValorContrAssocP1
                    If vCodSind1 <> "" Then
                        .CNPJContrAssociativa1 = CR77Lib.oModObj.CR_fGetCNPJSind(vCodSind1)
                    Else
                        .CNPJContrAssociativa1 = New String("0", 14)
                    End If
                    .ValorContrAssociativa2 = ValorContrAssociativaP2
                    If vCodSind2 <> "" Then
                        .CNPJContrAssociativa2 = CR77Lib.oModObj.CR_fGetCNPJSind(vCodSind2)
                    Else
                        .CNPJContrAssociativa2 = New String("0", 14)
                    End If

                    ' Union, assistance and confederative contributions each sum their column over
                    ' the link's months and report one CNPJ. That CNPJ comes from the first month
                    ' with a nonzero amount, or is 14 zeros when none had one.
                    ValorContrSindical = 0
                    vCodSind1 = ""
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            ValorContrSindical = ValorContrSindical + vtRaisGlo(vCont1, 13)

                            If vtRaisGlo(vCont1, 13) <> 0 Then
                                If vCodSind1 = "" Then
                                    vCodSind1 = vtVincSind(vCont1)
                                End If
                            End If
                        End If

                    Next vCont1

                    .ValorContrSindical = ValorContrSindical

                    If vCodSind1 <> "" Then
                        .CNPJContrSindical = CR77Lib.oModObj.CR_fGetCNPJSind(vCodSind1)
                    Else
                        .CNPJContrSindical = New String("0", 14)
                    End If
                    ValorContrAssistencial = 0
                    vCodSind1 = ""
                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            ValorContrAssistencial = ValorContrAssistencial + vtRaisGlo(vCont1, 14)

                            If vtRaisGlo(vCont1, 14) <> 0 Then
                                If vCodSind1 = "" Then
                                    vCodSind1 = vtVincSind(vCont1)
                                End If
                            End If
                        End If
                    Next vCont1

                    .ValorContrAssistencial = ValorContrAssistencial

                    If vCodSind1 <> "" Then
                        .CNPJContrAssistencial = CR77Lib.oModObj.CR_fGetCNPJSind(vCodSind1)
                    Else
                        .CNPJContrAssistencial = New String("0", 14)
                    End If


                    ValorContrConfederativa = 0
                    vCodSind1 = ""

                    For vCont1 = 1 To 12
                        If vtVinc(vCont1) = vtVincDifCod(vCont) Then
                            ValorContrConfederativa = ValorContrConfederativa + vtRaisGlo(vCont1, 15)

                            If vtRaisGlo(vCont1, 15) <> 0 Then
                                If vCodSind1 = "" Then
                                    vCodSind1 = vtVincSind(vCont1)
                                End If
                            End If
                        End If
                    Next vCont1

                    .ValorContrConfederativa = ValorContrConfederativa
                    If vCodSind1 <> "" Then
                        .CNPJContrConfederativa = CR77Lib.oModObj.CR_fGetCNPJSind(vCodSind1)
                    Else
                        .CNPJContrConfederativa = New String("0", 14)
                    End If

                    ' The work municipality defaults to seven zeros and is replaced only by a
                    ' non-empty user field named in global parameter 28.
                    .CodMunicipioTrabalho = New String("0", 7)

                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(28)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            If oEstCUs.VcuString <> "" Then
                                .CodMunicipioTrabalho = oEstCUs.VcuString
                            End If
                        End If
                    End If

                    ' Monthly hours (column 16) are rounded to whole hours, with a fraction above
                    ' 0.5 rounding up and exactly 0.5 rounding down. 7.6 becomes 8 and 7.5 becomes
                    ' 7, and months outside the link are 0.
                    If vtVinc(1) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(1, 16) - Int(vtRaisGlo(1, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabJan = Int(vtRaisGlo(1, 16)) + 1
                        Else
                            .HorasTrabJan = Int(vtRaisGlo(1, 16))
                        End If
                    Else
                        .HorasTrabJan = 0
                    End If
                    If vtVinc(2) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(2, 16) - Int(vtRaisGlo(2, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabFev = Int(vtRaisGlo(2, 16)) + 1
                        Else
                            .HorasTrabFev = Int(vtRaisGlo(2, 16))
                        End If
                    Else
                        .HorasTrabFev = 0
                    End If
                    If vtVinc(3) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(3, 16) - Int(vtRaisGlo(3, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabMar = Int(vtRaisGlo(3, 16)) + 1
                        Else
                            .HorasTrabMar = Int(vtRaisGlo(3, 16))
                        End If
                    Else
                        .HorasTrabMar = 0
                    End If
                    If vtVinc(4) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(4, 16) - Int(vtRaisGlo(4, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabAbr = Int(vtRaisGlo(4, 16)) + 1
                        Else
                            .HorasTrabAbr = Int(vtRaisGlo(4, 16))
                        End If
                    Else
                        .HorasTrabAbr = 0
                    End If
                    If vtVinc(5) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(5, 16) - Int(vtRaisGlo(5, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabMai = Int(vtRaisGlo(5, 16)) + 1
                        Else
                            .HorasTrabMai = Int(vtRaisGlo(5, 16))
                        End If
                    Else
                        .HorasTrabMai = 0
                    End If
                    If vtVinc(6) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(6, 16) - Int(vtRaisGlo(6, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabJun = Int(vtRaisGlo(6, 16)) + 1
                        Else
                            .HorasTrabJun = Int(vtRaisGlo(6, 16))
                        End If
                    Else
                        .HorasTrabJun = 0
                    End If
                    If vtVinc(7) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(7, 16) - Int(vtRaisGlo(7, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabJul = Int(vtRaisGlo(7, 16)) + 1
                        Else
                            .HorasTrabJul = Int(vtRaisGlo(7, 16))
                        End If
                    Else
                        .HorasTrabJul = 0
                    End If
                    If vtVinc(8) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(8, 16) - Int(vtRaisGlo(8, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabAgo = Int(vtRaisGlo(8, 16)) + 1
                        Else
                            .HorasTrabAgo = Int(vtRaisGlo(8, 16))
                        End If
                    Else
                        .HorasTrabAgo = 0
                    End If
                    If vtVinc(9) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(9, 16) - Int(vtRaisGlo(9, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabSet = Int(vtRaisGlo(9, 16)) + 1
                        Else
                            .HorasTrabSet = Int(vtRaisGlo(9, 16))
                        End If
                    Else
                        .HorasTrabSet = 0
                    End If
                    If vtVinc(10) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(10, 16) - Int(vtRaisGlo(10, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabOut = Int(vtRaisGlo(10, 16)) + 1
                        Else
                            .HorasTrabOut = Int(vtRaisGlo(10, 16))
                        End If
                    Else
                        .HorasTrabOut = 0
                    End If
                    If vtVinc(11) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(11, 16) - Int(vtRaisGlo(11, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabNov = Int(vtRaisGlo(11, 16)) + 1
                        Else
                            .HorasTrabNov = Int(vtRaisGlo(11, 16))
                        End If
                    Else
                        .HorasTrabNov = 0
                    End If
                    If vtVinc(12) = vtVincDifCod(vCont) Then
                        If (VB6Methods.Format6(vtRaisGlo(12, 16) - Int(vtRaisGlo(12, 16)), "#,##0.00") > 0.5) Then
                            .HorasTrabDez = Int(vtRaisGlo(12, 16)) + 1
                        Else
                            .HorasTrabDez = Int(vtRaisGlo(12, 16))
                        End If
                    Else
                        .HorasTrabDez = 0
                    End If

                    ' The union-member flag starts from the form option. A user field named in
                    ' global parameter 47 overrides it for this person: "S" gives "1" and anything
                    ' else "2".
                    If (opSindical(0).Value) Then
                        .IndSindicalizado = "1"
                    Else
                        .IndSindicalizado = "2"
                    End If
                    'Regra 3.2.10.1
                    vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(47)
                    If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                        Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                        If Retorno2 Then
                            If (UCase(oEstCUs.VcuString) = "S") Then
                                .IndSindicalizado = "1"
                            Else
                                .IndSindicalizado = "2"
                            End If
                        End If
                    End If

                    .MATRIC = dsetrat.Fields("pesMatrExterna").Value
                    .CodVinc = vtVincDifCod(vCont)
                    'recebe o cnpj porque nao pode ter a filial no nro de inscricao da empresa virtual

                    If (dsetrat.Fields("empTipoEmpresa").Value = "1") Then
                        ' The main inscription is the full CNPJ for company type "1" and the CEI
                        ' number otherwise, both padded to 14 digits. The link inscription and
                        ' GRPS code come from the current link.
                        .InscrPrinc = VB6Methods.Format6(dsetrat.Fields("filCGCCompleto").Value, "00000000000000")
                    Else
                        .InscrPrinc = VB6Methods.Format6(dsetrat.Fields("filCEINumero").Value, "00000000000000")
                    End If


                    .InscrVinc = vtVincDifInscr(vCont)
                    .CodGRPS = vtVincCodGRPS(vCont)


                    ' PAT counts are kept per (filial, link inscription) pair in vtVincRais. The
                    ' first option counts every link, and the second counts only people whose user
                    ' field from global parameter 8 reads "S". The row flags IdVinc5SM and
                    ' IdVincAc5SM record which counter the link went into.
                    If opPartPAT(0).Value Then
                        'sem limite de 5 SM
                        vrRegOK = False
                        ' If the pair is not found, vCont3 ends one past the upper bound, and
                        ' ReDim Preserve grows the array to make that slot. With only slot 0 in
                        ' use, a new pair lands in slot 1.
                        For vCont3 = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                            If (vtVincRais(vCont3).FilialPrinc = dsetrat.Fields("ratNroFilial").Value) And (vtVincRais(vCont3).InscrVinc = vtVincDifInscr(vCont)) Then
                                vrRegOK = True
                                Exit For
                            End If
                        Next vCont3
                        If Not vrRegOK Then
                            ReDim Preserve vtVincRais(vCont3)
                            vtVincRais(vCont3).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
                            vtVincRais(vCont3).InscrVinc = vtVincDifInscr(vCont)
                        End If
                        ' A salary above Lim5SM goes into VincAc5SM, and one equal to or below it
                        ' goes into Vinc5SM. With a limit of 2075, a salary of 2075.00 counts in
                        ' Vinc5SM.
                        If auxCont1 > Lim5SM Then
                            vtVincRais(vCont3).VincAc5SM = vtVincRais(vCont3).VincAc5SM + 1
                            .IdVincAc5SM = 1
                            .IdVinc5SM = 0
                        Else
                            vtVincRais(vCont3).Vinc5SM = vtVincRais(vCont3).Vinc5SM + 1
                            .IdVincAc5SM = 0
                            .IdVinc5SM = 1
                        End If
                    Else
                        vrAux = CR77Lib.oModObj.CR_fGetParamGlobal(8)
                        If VB6Methods.IsNumeric6(Trim(vrAux)) Then
                            Retorno2 = oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(vrAux)))
                            If Retorno2 Then
                                If UCase(oEstCUs.VcuString) = "S" Then
                                    vrRegOK = False
                                    For vCont3 = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                                        If (vtVincRais(vCont3).FilialPrinc = dsetrat.Fields("ratNroFilial").Value) And (vtVincRais(vCont3).InscrVinc = vtVincDifInscr(vCont)) Then
                                            vrRegOK = True
                                            Exit For
                                        End If
                                    Next vCont3
                                    If Not vrRegOK Then
                                        ReDim Preserve vtVincRais(vCont3)
                                        vtVincRais(vCont3).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
                                        vtVincRais(vCont3).InscrVinc = vtVincDifInscr(vCont)
                                    End If

                                    If auxCont1 > Lim5SM Then
                                        vtVincRais(vCont3).VincAc5SM = vtVincRais(vCont3).VincAc5SM + 1
                                        .IdVincAc5SM = 1
                                        .IdVinc5SM = 0
                                    Else
                                        vtVincRais(vCont3).Vinc5SM = vtVincRais(vCont3).Vinc5SM + 1
                                        .IdVincAc5SM = 0
                                        .IdVinc5SM = 1
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' BuscaChave runs right before Salva(1) on the filled object. Any nonzero
                    ' Retorno after saving aborts the run.
                    RetComando = .BuscaChave()

                    .Salva(1)
                    If .Retorno <> 0 Then GoTo Fecha_Arquivo
                End With
                VB6Methods.DoEvents6()
            Next vCont

            vContProg = vContProg + 1
            Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/4", CShort(vContProg * auxContr))

            dsetrat.MoveNext()
            GoTo Fase3_Loop

Fase3_Fim:

            ' After phase 3, each filial that got no worker but whose column 9 flag is "S" gets a
            ' negative declaration row: person 0, Negativa 1, link 1 and a zero link inscription.
            ' Phase 4 then writes establishment records for it but no employee record.
            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                For vCont = 1 To NroFil
                    If vtFilEx(vtFil(vCont)) = 0 Then
                        For vCont1 = 1 To NroFil
                            If vtFil(vCont1) = vCont Then Exit For
                        Next vCont1
                        If vtPrFil(vCont, 9) = "S" Then
                            With oRais
                                .CodEmpresa = sCodEmp
                                .NroFilial = vtFil(vCont)
                                .CodPessoa = 0
                                .Negativa = 1
                                .CodEmpresaAnt = sCodEmp
                                .NroFilialAnt = vtFil(vCont)
                                .CodVinc = 1
                                .InscrPrinc = CStr(vtFil(vCont))
                                .InscrVinc = New String("0", 14)
                                .CodGRPS = 0
                                .IdVinc5SM = 0
                                .IdVincAc5SM = 0
                                RetComando = .BuscaChave()
                                .Salva(1)
                                If .Retorno <> 0 Then GoTo Fecha_Arquivo
                            End With
                        End If
                    End If
                    VB6Methods.DoEvents6()
                Next vCont
            Else
                ' In unified mode the filial is tracked by its unified number, and marking vtFilEx
                ' afterwards keeps a unified filial shared by several source pairs from getting a
                ' second negative row.
                For vCont = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                    If vtFilEx(tbFilUni(vCont)) = 0 Then
                        For vCont1 = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                            If vtFil(vCont1) = vCont Then Exit For
                        Next vCont1
                        If vtPrFil(vCont, 9) = "S" Then
                            With oRais
                                .CodEmpresa = sCodEmp
                                .NroFilial = tbFilUni(vCont)
                                .CodPessoa = 0
                                .Negativa = 1
                                .CodEmpresaAnt = sCodEmp
                                .NroFilialAnt = tbFilUni(vCont)
                                .CodVinc = 1
                                .InscrPrinc = CStr(vtFil(vCont))
                                .InscrVinc = New String("0", 14)
                                .CodGRPS = 0
                                .IdVinc5SM = 0
                                .IdVincAc5SM = 0
                                RetComando = .BuscaChave()
                                .Salva(1)
                                If .Retorno <> 0 Then GoTo Fecha_Arquivo
                            End With
                            vtFilEx(tbFilUni(vCont)) = 1
                        End If
                    End If
                    VB6Methods.DoEvents6()
                Next vCont
            End If

            ' Single-company mode resets the record totals and disk counters before phase 4, so
            ' each run writes a self-contained file. Global mode keeps them running so that the
            ' one header and the final trailer cover every company.
            If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked) Then
                vr_Tp1_Tot = 0
                vr_Tp2_Tot = 0
                vrNrSeq = 0
                vrRegDisq = 0
                vTerminou = 0
            End If

				' Phase 4 reads every RAIS row of the company joined with its filial. The sort by
				' filial, then link inscription, then PIS, matters because the break logic below
				' writes a new establishment record whenever the filial or the link inscription
				' changes.
				sAux = " FROM EMPRESA, FILIAL, RAIS"
				sAux = sAux & " WHERE empCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "' AND"
				sAux = sAux & " empCodEmpresa = filCodEmpresa"
				sAux = sAux & " AND filCodEmpresa = raiCodEmpresa"
				sAux = sAux & " AND filNroFilial = raiNroFilial"

				vTotReg = 0
				nsql = "SELECT Count(raiCodPessoa) AS C" & sAux

            dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(nsql)


            vTotReg = dsetrai.Fields("c").Value
				' A company with no RAIS rows shows a message and skips phase 4, and global mode
				' then moves on to the next company.
				If vTotReg = 0 Then
					RetComando = CR77Lib.oErr.CR_Msg(289, 64, "Crítica")
					GoTo Fim_Empresa
				End If
				If vTotReg > 0 Then
					auxContr = 100 / vTotReg
					vContProg = 0
				End If
            nsql = "SELECT * " & sAux
            nsql = nsql & " ORDER BY raiCodEmpresa, raiNroFilial, "
            nsql = nsql & " raiInscrVinc, raiPisPasep ASC"
            dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(nsql)

				Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields.Item("raiCodEmpresa").Value, "", 0)
				' vrFlag1CNPJ marks the first row of the company, which must open with the header
				' (once per run in global mode, through IdReg0, otherwise every time) and an
				' establishment record. iNroPrefixo = -1, sVincAnt and filial_ant start the
				' control-break state shared with the writers.
				vrFlag1CNPJ = 0 ' inicia controle para geração O1
				iNroPrefixo = -1
				sVincAnt = ""
				filial_ant = 0
Fase4_Loop:
				If dsetrai.EOF Then GoTo Fim_Empresa

					If (vrFlag1CNPJ = 0) Then
						vrFlag1CNPJ = 1
						If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked) Then

							If (IdReg0 = 0) Then
								Retorno = fGeraReg0()
								If Retorno = -1 Then
									GoTo Fecha_Arquivo
								End If
								IdReg0 = 1
							End If
						Else
							Retorno = fGeraReg0()
							If Retorno = -1 Then
								GoTo Fecha_Arquivo
							End If
						End If

						Retorno = fGeraReg1()
					If Retorno = -1 Then
						GoTo Fecha_Arquivo
					End If

						filial_ant = dsetrai.Fields.Item("raiNroFilial").Value
						vEmpAux = dsetrai.Fields.Item("raiCodEmpresaAnt").Value
						vFilAnt = dsetrai.Fields.Item("raiNroFilialAnt").Value
						sVincAnt = dsetrai.Fields.Item("raiInscrVinc").Value

					Else
                        ' A change of filial resets iNroPrefixo and writes a new establishment
                        ' record. A change of link inside the same filial writes one without the
                        ' reset.
                        If (dsetrai.Fields.Item("raiNroFilial").Value <> filial_ant) Then
                            iNroPrefixo = -1
                            Retorno = fGeraReg1()
                            If Retorno = -1 Then
                                GoTo Fecha_Arquivo
                            End If
                            filial_ant = dsetrai.Fields.Item("raiNroFilial").Value
                            vEmpAux = dsetrai.Fields.Item("raiCodEmpresaAnt").Value
                            vFilAnt = dsetrai.Fields.Item("raiNroFilialAnt").Value
                        ElseIf (dsetrai.Fields.Item("raiInscrVinc").Value <> sVincAnt) Then
                            Retorno = fGeraReg1()
                            If Retorno = -1 Then
                                GoTo Fecha_Arquivo
                            End If
                            vEmpAux = dsetrai.Fields.Item("raiCodEmpresaAnt").Value
                            vFilAnt = dsetrai.Fields.Item("raiNroFilialAnt").Value
                        End If

						sVincAnt = dsetrai.Fields.Item("raiInscrVinc").Value
					End If
					' A disk change is considered only while UltTipo equals 2 and the destination
					' is not option 0. After more than 4500 records on the current disk the
					' trailer is written, and marker 1 is pushed so that Retorna_Pilha returns to
					' Reinicia_Disquete once the new file is open.
					If (UltTipo = 2) Then
						If (opMgDest(0).Value = False) Then
							If (vrRegDisq > 4500) Then
								Retorno = fGeraReg9()
								If Retorno = -1 Then
									GoTo Fecha_Arquivo
								End If
								vrNivelPilha.Push(1)
                        GoTo Troca_Disquete
                    End If
                End If
            End If
            GoTo Gera_Registro2

' After a disk change the new file repeats the header and the current establishment record before
' the pending employee record. A cancelled change (vTerminou = -1) closes the run instead, and no
' final trailer is written.
Reinicia_Disquete:
            If vTerminou = -1 Then GoTo Fecha_Arquivo
            Retorno = fGeraReg0()
            If Retorno = -1 Then
                GoTo Fecha_Arquivo
            End If
            Retorno = fGeraReg1()
            If Retorno = -1 Then
                GoTo Fecha_Arquivo
            End If

Gera_Registro2:

						' Negative declaration rows (Negativa 1) have no employee record, so only
						' normal rows reach fGeraReg2.
						If dsetrai.Fields.Item("raiNegativa").Value = 0 Then
                Retorno = fGeraReg2()
                If Retorno = -1 Then
                    GoTo Fecha_Arquivo
                End If
            End If

            vContProg = vContProg + 1
            Retorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & dsetrai.Fields.Item("raiCodEmpresa").Value, "Fase 4/4", CShort(vContProg * auxContr))

            dsetrai.MoveNext()
				VB6Methods.DoEvents6()
			GoTo Fase4_Loop


' Global mode goes back to Proxima_Empresa for the next code, and only the exhausted list leads to
' the trailer. Single-company mode falls straight through to it.
Fim_Empresa:
			If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked) Then
				GoTo Proxima_Empresa
			End If

' The trailer is written once at the normal end of the run. Its result is not checked, because
' Fecha_Arquivo follows anyway.
Gera_Trailer:
			Retorno = fGeraReg9()

' This is the shared exit for success and for every abort. The file is closed only when ArqAberto
' is set, which matters because Troca_Disquete can leave it closed.
Fecha_Arquivo:

			CR77Lib.CR_sResetProgresso()
			Me.Refresh()
			If ArqAberto Then
				VB6FileMethods.FileClose6(ArqMagto)
			End If


			MyBase.MousePointer = VBRUN.MousePointerConstants.vbDefault

			Exit Sub

' Cancelling the save dialog ends the handler with no message.
Erro_Imprimir_Click:
			If Err.Number = 32755 Then
				MyBase.MousePointer = VBRUN.MousePointerConstants.vbDefault

				Exit Sub
			End If

			' Once a disk change has happened (nrContr > 1), drive-not-ready or path errors stop
			' the run. On the first file the same errors close any open file and send the user
			' back to choose the path again.
			If nrContr > 1 Then
                If Err.Number = 71 Then '** Disquete não preparado **'
                    VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")

						GoTo Fecha_Arquivo
					ElseIf Err.Number = 76 Then
						VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
						GoTo Fecha_Arquivo
					End If
				Else
					If Err.Number = 71 Then '** Disquete não preparado **'
						VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")

						If ArqAberto Then VB6FileMethods.FileClose6(ArqMagto)
						Resume Seleciona_Arquivo
                    ElseIf Err.Number = 76 Then '** Permite ao usuário informar outro caminho **'
                        VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
                        If ArqAberto Then VB6FileMethods.FileClose6(ArqMagto)
                        Resume Seleciona_Arquivo
                    End If
                End If
                '** Trata Erros que estão na tabela ERRO_TAB **'

                RetComando = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Rotina Principal")
			' Other errors go to CR_TrataErros. A result of 4 retries the failing statement, 5
			' continues after it, and any other result resets progress and closes through
			' Fecha_Arquivo.
			Select Case RetComando
				Case 4
					Resume
				Case 5
					Resume Next
			End Select

			CR77Lib.CR_sResetProgresso()
				Resume Fecha_Arquivo
				Resume

' Reached only through GoTo after a trailer is written. The current file is closed first, so a
' failure while opening the next one is not left with the old handle open.
Troca_Disquete:
			If ArqAberto Then
				VB6FileMethods.FileClose6(ArqMagto)
			End If

			ArqAberto = False

			' For the removable-disk option the user must confirm a new disk. Cancel sets
			' vTerminou = -1 and skips reopening, so Reinicia_Disquete sees it and goes to
			' Fecha_Arquivo.
			If (opMgDest(2).Value = True) Then
				RetComando = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
				If (RetComando = MsgBoxResult.Cancel) Then
					vTerminou = -1
					GoTo Retorna_Pilha

				Else
					vTerminou = 0
				End If
			Else
				vTerminou = 0
			End If

			nrContr = nrContr + 1

			' For option 1 the three-character extension takes the new counter, so the second file
			' ends in ".002". For the other options the same name is reopened for output, which
			' replaces what was there.
			If opMgDest(1).Value Then
				vrNomeArq = Mid(vrNomeArq, 1, VB6Methods.Len6(vrNomeArq) - 3)
				vrNomeArq = vrNomeArq & VB6Methods.Format6(nrContr, "000")
			End If
			ArqMagto = VB6FileMethods.FreeFile6(0)
			VB6FileMethods.FileOpen6(ArqMagto, vrNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 550)

			ArqAberto = True
			vrRegDisq = 0

' The popped marker decides where the disk change returns to. Marker 1 goes to Reinicia_Disquete,
' whether the change succeeded or was cancelled.
Retorna_Pilha:
            If vrNivelPilha.Count = 0 Then
                Err.Raise(3)
            End If

            Dim LocAux As Integer
            LocAux = vrNivelPilha.Pop()
            If LocAux = 1 Then
                GoTo Reinicia_Disquete
            End If
		End Sub

#End Region

End Class
