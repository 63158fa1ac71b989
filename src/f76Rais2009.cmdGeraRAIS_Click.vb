' Checks the RAIS parameters on the form, asks for an output file, and then builds the declaration
' for one company or for each company in the user's restriction list. Phases 1 and 2 collect the
' people into RAIS_TRAB through oRaisTrab. Phase 3 saves one oRais row per distinct vinculo, plus
' negative rows for filials with nobody. Phase 4 reads the RAIS rows back in order and writes
' records through fGeraReg0, fGeraReg1, fGeraReg2 and fGeraReg9. Control runs through labels.
' ArqMagto, iTipo and many module-level counters and arrays are shared with the helper functions
' called here.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.ADODBConverter
Partial Friend Class f76Rais2009
	Inherits VB6Form
	
	''' <summary>
	''' The labels work as follows. L2 shows the save dialog again after a drive error. L3 starts
	''' the next company in global mode. L11 and L12 end a company and the whole run. L14 is the
	''' single exit that resets progress and closes the file. L16 is the error handler. L19 switches
	''' to a new output file and returns through the vrNivelPilha stack. Every helper returning -1
	''' sends control to L14, so a failure midway leaves the file as written up to that point.
	''' </summary>
	Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click
		
		Dim I, P1, P2, iPos, iProcIns, ip1, ip2, dddftel As Short
		Dim iRetorno, iRetFunc As Short
		' Holds the return codes for the L19 routine, which is entered with GoTo instead of a
		' call. Code 1 returns to L8.
		Dim vrNivelPilha As New Stack(Of Integer)
		Dim j As String = ""
		Dim j1 As String = ""
		Dim j2 As String = ""
		Dim sComp As String = ""
		Dim sql As String = ""
		Dim info_adic As String = ""
		Dim vscgc As String = ""
		Dim X As String = ""
		Dim vsDescrVinc As String
		Dim iNroFilialAnt As Short
		' iTipo is -1 while ArqMagto is open and 0 otherwise, and every close is guarded by it.
		' iCancela becomes -1 when the user cancels a disk change. iQtArq counts the output files
		' opened so far.
		Dim iTotReg, iTipo, iCancela, iQtArq As Short
		Dim iQtReg, iSeq As Integer
		Dim fFator As Single
		Dim ftot, dtaux, dSalario As Double
		' inserviu is reused as a general found flag: for the unifier lookup, for the result of
		' fGetAfast and for the PAT table search. Each use sets it again before testing it.
		Dim inserviu, existe As Boolean
		Dim indcargo, indafast As Short
		Dim dtcalculo As Object = Nothing
		Dim data_lot As Object = Nothing
		Dim vdata_lot As Object = Nothing
		Dim vl_calc1 As String = ""
		Dim vl_calc As String = ""
		Dim sNome As New VB6FixedString(30)

		On Error GoTo L16

		' The reference year must lie between 1900 and 9999. Val of a non-numeric text gives 0, so
		' such text also fails here.
		If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
			iRetorno = oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 0
			txeAnoRef.SetFocus()
			Exit Sub
		End If
		
		' A rectifying declaration requires a valid rectification date. An original one ignores
		' txeDtRetif.
		If opRaisRetif(1).Value Then
			
			If Not VB6Methods.IsDate6(txeDtRetif.Text) Then
				iRetorno = oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 0
				txeDtRetif.SetFocus()
				Exit Sub
			End If
		End If
		
		'Forma de participação dos colaboradores no PAT
		If opPartPAT(0).Value = False And opPartPAT(1).Value = False Then
			VB6Methods.MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", MsgBoxStyle.Information, "Crítica")
			SSTab1.Tab = 0
			Exit Sub
		End If
		
		' The value must be numeric and non-zero because Lim5SM is derived from it. For example,
		' 500 gives a limit of 2500.
		If VB6Methods.IsNumeric6(txVal.Text) = False Or Val(txVal.Text) = 0 Then
			iRetorno = oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 0
			txVal.SetFocus()
			Exit Sub
		End If
		
		' Lim5SM is compared in phase 3 with each vinculo's contractual salary to count vinculos
		' above or at most this limit for the PAT table.
		Lim5SM = CDbl(txVal.Text) * 5
		
		If opGrupo(1).Value = True Then
			
			' When grouping option 1 is chosen, a group name is mandatory. Focus goes to the list
			' button of that group instead of the text box.
			If Trim(txDenomGrupo.Text) = "" Then
				iRetorno = oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 0
				cmdPLst(4).SetFocus()
				Exit Sub
			End If
		End If
		
		If opGrupo(0).Value Then
			vrCodGrupo = 8
		End If
		
		iProcIns = 0
		' Each selected person-type item must contain a hyphen. The text before the first hyphen
		' becomes the type code. For example, "01-Empregado" gives iPos 3 and code "01", stored in
		' vtTpPess from index 1 upward.
		For I = 0 To lstTpPes.ListCount - 1
			
			If lstTpPes.Selected(I) Then
				sComp = lstTpPes.List(I)
				iPos = InStr(sComp, "-")
				sComp = VB.Left(sComp, iPos - 1)
				iProcIns = iProcIns + 1
				vtTpPess(iProcIns) = sComp
			End If
		Next I
		
		' At least one type is required. The SQL filters below open a parenthesis with the first
		' type and close it after the loop, so zero types would leave them unbalanced.
		If iProcIns = 0 Then
			iRetorno = oErr.CR_Msg(264, 64, "Crítica")
			SSTab1.Tab = 1
			Exit Sub
		End If
		
		If Not VB6Methods.IsDate6(Trim(txeDtGeracao.Text)) Then
			iRetorno = oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 1
			txeDtGeracao.SetFocus()
			Exit Sub
		End If
		
		If Not opTpPess(0).Value And Not opTpPess(1).Value And Not opTpPess(2).Value Then
			VB6Methods.MsgBox6("Selecione o tipo de inscrição do responsável!", MsgBoxStyle.Information, "Crítica")
			SSTab1.Tab = 2
			Exit Sub
		End If

        ' Exactly one of the three inscription types is checked. The first two only need a
        ' non-empty value, while the third also runs the CPF digit check below.
        If opTpPess(0).Value = True Then
            If CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
                iRetorno = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txeCGC.SetFocus()
                Exit Sub
            End If
        Else
            If opTpPess(1).Value = True Then
                If CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI) = "" Then
                    iRetorno = oErr.CR_Msg(24, 64, "Crítica")
                    SSTab1.Tab = 2
                    txeCEI.SetFocus()
                    Exit Sub
                End If
            Else
                If CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF) = "" Then
                    iRetorno = oErr.CR_Msg(24, 64, "Crítica")
                    SSTab1.Tab = 2
                    txeCPF.SetFocus()
                    Exit Sub
                Else
                    vscgc = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF))
                    ' An 11-character CPF whose check digits fail, or a CPF of any other length,
                    ' only asks for confirmation. Any answer other than 6 returns the user to the
                    ' field, and 6 lets generation go on with that value.
                    If VB6Methods.Len6(vscgc) = 11 Then
                        If oLib.CR_fCalcDgCPF(vscgc) = False Then
                            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                                SSTab1.Tab = 2
                                txeCPF.SetFocus()
                                Exit Sub
                            End If
                        End If
                    Else
                        If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                            SSTab1.Tab = 2
                            txeCPF.SetFocus()
                            Exit Sub
                        End If
                    End If

                End If
            End If
        End If

        If Trim(txNomeResp.Text) = "" Then
            iRetorno = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txNomeResp.SetFocus()
            Exit Sub
        End If
		
		If Trim(txEndRua.Text) = "" Then
			iRetorno = oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 2
			txEndRua.SetFocus()
			Exit Sub
		End If

        ' The state is optional. When given, it is upper-cased in the text box first and must then
        ' have a description in the "ESTADO" characteristic table.
        If Trim(txEndEstado.Text) <> "" Then
            txEndEstado.Text = VB.UCase(txEndEstado.Text)
            If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
                iRetorno = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txEndEstado.SetFocus()
                Exit Sub
            End If
        End If

        ' The telephone must have the form area-hyphen-number with both parts numeric. For
        ' example, "11-12345678" gives dddftel 3, DDDTelefone "11" and NroTelefone "12345678". A
        ' text without a hyphen is rejected before Mid is asked for a length of -1.
        dddftel = InStr(txTelefone.Text, "-")
        If dddftel = 0 Then
            iRetorno = oErr.CR_Msg(374, 64, "Crítica")
            SSTab1.Tab = 2
            txTelefone.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsNumeric6(Mid(txTelefone.Text, 1, dddftel - 1)) Then
            iRetorno = oErr.CR_Msg(374, 64, "Crítica")
            SSTab1.Tab = 2
            txTelefone.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsNumeric6(Mid(txTelefone.Text, dddftel + 1, VB6Methods.Len6(txTelefone.Text))) Then
            iRetorno = oErr.CR_Msg(374, 64, "Crítica")
            SSTab1.Tab = 2
            txTelefone.SetFocus()
            Exit Sub
        End If

        DDDTelefone = Mid(txTelefone.Text, 1, dddftel - 1)
        NroTelefone = Mid(txTelefone.Text, dddftel + 1, VB6Methods.Len6(txTelefone.Text))

		' The CPF of the person responsible for delivery follows the same rule as the
		' responsible's CPF: empty is rejected, and a wrong length or bad digits need
		' confirmation.
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega) = "" Then
			iRetorno = oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 2
			txeCpfRespEntrega.SetFocus()
			Exit Sub
        Else
            vscgc = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega))
            If VB6Methods.Len6(vscgc) = 11 Then
                If oLib.CR_fCalcDgCPF(vscgc) = False Then
                    If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                        SSTab1.Tab = 2
                        txeCpfRespEntrega.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                    SSTab1.Tab = 2
                    txeCpfRespEntrega.SetFocus()
                    Exit Sub
                End If
            End If

        End If

        If Not VB6Methods.IsDate6(txeDtNascResp.FormattedText) Then
            iRetorno = oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 2
            txeDtNascResp.SetFocus()
            Exit Sub
        End If

		' In global mode the company list comes from the user's company restriction. A trailing
		' comma is appended so the parser at L3 finds a terminator after the last code. For
		' example, "001,002" becomes "001,002,".
		If chkGlobal.Value = 1 Then
			sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crpEmpresa)
			sListaEmp += ","
		End If

' Reached at the start and again after a drive error on the first file. A file left open by the
' earlier attempt is closed before the dialog is shown again.
L2:
        If iTipo = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If
        iTipo = 0
        oCmDialog.DialogTitle = "Salva arquivo RAIS como"
        oCmDialog.Filter = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        oCmDialog.FileName = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        oCmDialog.InitDir = ""
        ' With CancelError set, cancelling the save dialog raises an error instead of returning,
        ' and the handler at L16 then ends the click. Action 2 opens the dialog in save mode.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2

		VB6Methods.DoEvents6()
		Me.Refresh()
		j = oCmDialog.FileName
		' Only the first character of the chosen name is checked. Options 0 and 1 reject a name
		' starting with "A" or "B", while option 2 requires one of them. For example, "A:\RAIS"
		' passes only under option 2.
		j1 = VB.Left(j, 1)
		
		
		If opMgDest(0).Value Or opMgDest(1).Value Then
			If j1 = "A" Or j1 = "B" Then
				iRetorno = oErr.CR_Msg(279, 64, "Crítica")
				Exit Sub
			End If
			
		End If
		
		If opMgDest(2).Value Then
			
			If j1 <> "A" And j1 <> "B" Then
				iRetorno = oErr.CR_Msg(279, 64, "Crítica")
				Exit Sub
			End If
			
		End If
		
		
		If j = "" Then
			Exit Sub
		End If
		
		' Option 1 writes numbered parts. The first file gets the suffix ".001", and L19 later
		' replaces the last three characters with the next counter.
		If opMgDest(1).Value Then
			j = j & ".001"
		End If
		
		iQtArq = 1
		
		ArqMagto = VB6FileMethods.FreeFile6(0)
		' Each output record is opened with a record length of 550. iTipo is set right after so
		' that every exit path knows to close the file.
		VB6FileMethods.FileOpen6(ArqMagto, j, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 550)
		
		iTipo = -1
		
		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
		
		
		' Starts the PAT table with one element once per click. In global mode its counters
		' therefore accumulate across all companies processed.
		ReDim vtVincRais(0)
		
		' The unified process runs fMontaProcUnif once, before the company loop. The unified
		' branches below read tbEmpUnif, tbEmp, tbFil, tbFilUni and sCodEmpUnif.
		If chkProcUnif.Value = 1 Then
			iRetFunc = fMontaProcUnif()
			If iRetFunc = -1 Then
				GoTo L14
			End If
		End If

		' Global mode clears both work tables once with Exclui(1). Single-company runs clear them
		' per company with Exclui(0) after setting CodEmpresa.
		If chkGlobal.Value = 1 Then
			oRaisTrab.Exclui(1)
			oRais.Exclui(1)
		End If

		' These counters and flags span the whole click. IdReg0 makes fGeraReg0 run only once per
		' file in global mode, and vrRegDisq drives the file split in phase 4.
		iIndEmp = 0
		iNrEmpProc = 0
		vr_Tp1_Tot = 0
		vr_Tp2_Tot = 0
		vrNrSeq = 0
		vrRegDisq = 0
		iCancela = 0
		IdReg0 = 0
		IdReg9 = 0
L3:
		
		' Parses the next code from sListaEmp. iIndEmp points at the last comma consumed. With
		' "001,002,", the first pass reads positions 1 to 3 and leaves iIndEmp at 4. The second
		' pass reads "002" and leaves 8. The third pass finds no comma after position 9 and jumps
		' to L12 to close the file.
		If chkGlobal.Value = 1 Then
			iIndEmp = iIndEmp + 1
			P2 = InStr(iIndEmp, sListaEmp, ",")
			If P2 = 0 Then
				GoTo L12
			End If
			sCodEmp = VB.Mid(sListaEmp, iIndEmp, P2 - iIndEmp)
			iNrEmpProc = iNrEmpProc + 1
			iIndEmp = P2
		Else
			iNrEmpProc = iNrEmpProc + 1
			sCodEmp = HSIS.CodEmpresa
		End If
		
		iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

		' Single-company mode removes the rows earlier runs left for this company before phase 1
		' writes new ones.
		If chkGlobal.Value = 0 Then
            With oRaisTrab
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
        End If

        If chkGlobal.Value = 0 Then
            With oRais
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
        End If

		' Per-company filial parameters are loaded before phase 1. The filial checks below read
		' vtFil, NroFil and vtPrFil.
		iRetFunc = fPesqPrRaisFil()
		If iRetFunc = -1 Then
			GoTo L14
		End If
		
		
		' The shared FROM/WHERE text is used both by the count and by the row query, so the
		' progress percentage matches the rows read. Apostrophes in codes are doubled so each code
		' stays one quoted literal.
		sql = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC, PESSOA_PESS"
		If chkProcUnif.Value = 0 Then
			sql = sql & " WHERE mteCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			
			' In unified mode every company of the group is accepted. With two codes the text
			' becomes "WHERE (mteCodEmpresa = '001' OR mteCodEmpresa = '002')".
			For P1 = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If P1 = 1 Then
					sql = sql & " WHERE (mteCodEmpresa = '" & Replace(tbEmpUnif(P1), "'", "''") & "'"
				Else
					sql = sql & " OR mteCodEmpresa = '" & Replace(tbEmpUnif(P1), "'", "''") & "'"
				End If
			Next P1
			sql = sql & ")"
		End If
		sql = sql & " AND mteCodPessoa = pesCodPessoa"
		sql = sql & " AND pesCodPessoa = pfuCodPessoa"
		sql = sql & " AND pfuCodPessoa = pffCodPessoa"
		sql = sql & " AND pffRAISPartcipa = 1"
		' A person qualifies when the contract started by DtFinal and the rescission, if any, is
		' on or after dtInicio, that is, when the contract overlaps the reference period.
		sql = sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		sql = sql & " AND (pffDtRescisao >= " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
		sql = sql & " OR  pffDtRescisao is Null)"
		
		' Adds the selected person types as one OR group. For example, codes "01" and "02" give
		' AND (pesTipoPessoa = '01' OR pesTipoPessoa = '02').
		For P1 = 1 To iProcIns
			If P1 = 1 Then
				sql = sql & " AND (pesTipoPessoa = '" & Replace(vtTpPess(P1), "'", "''") & "'"
			Else
				sql = sql & " OR pesTipoPessoa = '" & Replace(vtTpPess(P1), "'", "''") & "'"
			End If
		Next P1
		sql = sql & ")"
		iQtReg = 0
		
		sComp = "SELECT Count(*) AS C" & sql
		dset = HSIS.BDConexao.Execute(sComp)
		iQtReg = dset.Fields("c").Value
		' fFator converts a row counter into a percentage for the progress bar. For example, 400
		' rows give 0.25, so row 200 shows 50. With no rows the loop below never runs, so the old
		' factor is not used.
		If iQtReg > 0 Then
			fFator = CSng(100 / iQtReg)
			iSeq = 0
		End If
		
		sComp = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno" & sql
		sComp = sComp & " ORDER BY mteNroFilial, mteCodPessoa ASC"
		dset = HSIS.BDConexao.Execute(sComp)
		iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
		
		Do While Not dset.EOF
			' When option 1 of opSitEst is on, each row's filial must appear in vtFil, or
			' generation stops with a message. A filial whose parameter 9 in vtPrFil is "N" is
			' skipped, while the progress counter still advances at L5.
			If opSitEst(1).Value = True Then
				If chkProcUnif.Value = 0 Then
					For P1 = 1 To NroFil
						If vtFil(P1) = dset.Fields("mteNroFilial").Value Then
							Exit For
						End If
					Next P1
					If P1 > NroFil Then
						VB6Methods.MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
						GoTo L14
					End If
					
					If vtPrFil(P1, 9) = "N" Then
						GoTo L5
					End If
					
				Else
					' In unified mode the filial is matched on company and filial together in
					' tbEmp and tbFil. The index P1 found here also selects the vtPrFil row.
					For P1 = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
						If dset.Fields("MteCodEmpresa").Value = tbEmp(P1) And dset.Fields("mteNroFilial").Value = tbFil(P1) Then
							Exit For
						End If
					Next P1
					If P1 > VB6ArrayMethods.UBound6(tbEmp, 1) Then
						VB6Methods.MsgBox6("Filial Inexistente! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
						GoTo L14
					End If
					
					If vtPrFil(P1, 9) = "N" Then
						GoTo L5
					End If
				End If
				
			End If

            ' Looks for an entry-type movement (CE, FE, IE or TE) dated after DtFinal for this
            ' person. Only a person without such a movement is stored by the Else branch below
            ' with Origem "C".
            sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value
			If chkProcUnif.Value = 0 Then
				sql = sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
			Else
				' In unified mode history is read under sCodEmpUnif. The filial is translated
				' through tbFilUni, and a missing mapping stops generation with the H1 message.
				sql = sql & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
				inserviu = False
				For P1 = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
					If dset.Fields("MteCodEmpresa").Value = tbEmp(P1) And dset.Fields("mteNroFilial").Value = tbFil(P1) Then
						sql = sql & " AND hmvNroFilial = " & CStr(tbFilUni(P1))
						inserviu = True
					End If
				Next P1
				If Not inserviu Then
					VB6Methods.MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
					GoTo L14
				End If
			End If
			sql = sql & " AND hmvDataMovimentacao > " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
            sql = sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
            sql = sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
            sql = sql & " ORDER BY hmvDataMovimentacao DESC"

            dsetvt = HSIS.BDConexao.Execute(sql)

            If Not dsetvt.EOF Then
            Else

                ' The person is stored under the company being processed. In unified mode the
                ' filial number stored is the unified one from tbFilUni, so later phases group by
                ' the unified filial.
                With oRaisTrab
                    .CodEmpresa = sCodEmp
                    If chkProcUnif.Value = 0 Then
                        .NroFilial = dset.Fields("mteNroFilial").Value
                    Else

                        inserviu = False
                        'Procura empresa no array de filiais
                        For P1 = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                            If dset.Fields("MteCodEmpresa").Value = tbEmp(P1) And dset.Fields("mteNroFilial").Value = tbFil(P1) Then
                                .NroFilial = tbFilUni(P1)
                                inserviu = True
                            End If
                        Next P1
                        If Not inserviu Then
                            VB6Methods.MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
                            GoTo L14
                        End If
                    End If
                    .CodPessoa = dset.Fields("mteCodPessoa").Value
                    .Origem = "C"
                    .Salva()
                    If .Retorno <> 0 Then
                        GoTo L14
                    End If
                End With
            End If
' Skipped rows also land here, so the progress counter still reaches 100 for phase 1.
L5:
			iSeq = iSeq + 1
			iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/4", CShort(iSeq * fFator))
			
			dset.MoveNext()
			
			VB6Methods.DoEvents6()
			
		Loop 

        ' Phase 2 takes people from movement history. It accepts entry-type movements (CE, FE, IE,
        ' TE) up to DtFinal, or exit-type movements (CS, FS, IS, TS) from dtInicio on. The
        ' contract and person-type filters are the same as in phase 1.
        sql = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
        sql = sql & " PESSOA_PESS"
        If chkProcUnif.Value = 0 Then
            sql = sql & " WHERE hmvCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            sql = sql & " WHERE hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
        End If
        sql = sql & " AND hmvCodPessoa = pesCodPessoa"
        sql = sql & " AND pesCodPessoa = pfuCodPessoa"
        sql = sql & " AND pfuCodPessoa = pffCodPessoa"
        sql = sql & " AND pffRAISPartcipa = 1"
        sql = sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		sql = sql & " AND (pffDtRescisao >= " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
		sql = sql & " OR  pffDtRescisao is Null)"
        sql = sql & " AND ((hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        sql = sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        sql = sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"
        sql = sql & " OR (hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        sql = sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        sql = sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"
        For P1 = 1 To iProcIns
            If P1 = 1 Then
                sql = sql & " AND (pesTipoPessoa = '" & Replace(vtTpPess(P1), "'", "''") & "'"
            Else
                sql = sql & " OR pesTipoPessoa = '" & Replace(vtTpPess(P1), "'", "''") & "'"
            End If
        Next P1
        sql = sql & ")"

        iQtReg = 0
		
		sComp = "SELECT Count(*) AS C" & sql
		dset = HSIS.BDConexao.Execute(sComp)
		iQtReg = dset.Fields("c").Value
        If iQtReg > 0 Then
            fFator = CSng(100 / iQtReg)
            iSeq = 0
        End If
		
        sComp = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna" & sql
        sComp = sComp & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"
        dset = HSIS.BDConexao.Execute(sComp)
        iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        Do While Not dset.EOF
            ' Phase 2 filial checks use vtFil even in unified mode, because history rows carry the
            ' filial under which they were recorded.
            If opSitEst(1).Value = True Then
                For P1 = 1 To NroFil
                    If vtFil(P1) = dset.Fields("hmvNroFilial").Value Then
                        Exit For
                    End If
                Next P1
                If P1 > NroFil Then
                    VB6Methods.MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields("hmvNroFilial").Value & " (Matr." & dset.Fields("pesMatrExterna").Value & ")", MsgBoxStyle.Critical, "RAIS")
                    GoTo L14
                End If

                If vtPrFil(P1, 9) = "N" Then
                    GoTo L6
                End If
            End If

            ' Dates are compared as "yyyy/mm/dd" strings so that text order equals date order. A
            ' movement before dtInicio counts only if no later entry-type movement exists for the
            ' person. Otherwise the person is skipped.
            If VB6Methods.Format6(dset.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value
                If chkProcUnif.Value = 0 Then
                    sql = sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                Else
                    sql = sql & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
                End If
                sql = sql & " AND hmvDataMovimentacao > " & oLib.CR_FormatData(dset.Fields("hmvDataMovimentacao").Value, HSIS.BDClasse)
                sql = sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
                sql = sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
                sql = sql & " ORDER BY hmvDataMovimentacao DESC"
                dsetvt = HSIS.BDConexao.Execute(sql)

                If Not dsetvt.EOF Then
                    GoTo L6
                End If

            End If

            ' Unlike phase 1, the history filial is stored as it is and Origem becomes "H".
            With oRaisTrab
                .CodEmpresa = sCodEmp
                .NroFilial = dset.Fields("hmvNroFilial").Value
                .CodPessoa = dset.Fields("hmvCodPessoa").Value
                ' When RegJaExiste is True nothing is saved, so a person already stored keeps their
                ' first Origem.
                If .RegJaExiste() = False Then
                    .Origem = "H"
                    .Salva()
                    If .Retorno <> 0 Then
                        GoTo L14
                    End If
                End If
            End With
L6:
            iSeq = iSeq + 1
            iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/4", CShort(iSeq * fFator))

            dset.MoveNext()

        Loop 

		' Phase 3 joins every stored person with personal, contract, company, filial and schedule
		' data. Because these are inner joins, a person whose schedule has no row in RGL_HORARIO
		' for company '000' and its group is left out.
		sql = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
        sql = sql & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
        sql = sql & " WHERE  ratCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        sql = sql & " AND ratCodPessoa = pesCodPessoa"
        sql = sql & " AND pesCodPessoa = pfuCodPessoa"
        sql = sql & " AND pfuCodPessoa = pffCodPessoa"
        sql = sql & " AND pffCodPessoa = pfiCodPessoa"
        sql = sql & " AND pffCodHorario = H.CodHorario"
        sql = sql & " AND H.CodEmpresa = '000'"
        sql = sql & " AND H.CodEmpresa = GH.CodEmpresa"
        sql = sql & " AND H.CodGrupo = GH.CodGrupo"
        sql = sql & " AND ratCodEmpresa = empCodEmpresa"
		sql = sql & " AND ratCodEmpresa = filCodEmpresa"
		sql = sql & " AND ratNroFilial = filNroFilial"
		
		iQtReg = 0
		
		sComp = "SELECT Count(*) AS C" & sql
		dsetrat = HSIS.BDConexao.Execute(sComp)
		iQtReg = dsetrat.Fields("c").Value
		If iQtReg > 0 Then
			fFator = CSng(100 / iQtReg)
			iSeq = 0
		End If
		
		sComp = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
		sComp = sComp & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
		sComp = sComp & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
		sComp = sComp & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
        sComp = sComp & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
        sComp = sComp & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
		sComp = sComp & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
		sComp = sComp & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
		sComp = sComp & " pffRacaCor,"
        sComp = sComp & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
        sComp = sComp & sql
		sComp = sComp & " ORDER BY ratNroFilial, ratCodPessoa ASC"
		dsetrat = HSIS.BDConexao.Execute(sComp)
		' vtFilEx marks, by filial number from 1 to 9999, the filials that received at least one
		' person. It is cleared per company and read after the loop to write negative rows.
		For I = 1 To 9999
			vtFilEx(I) = 0
		Next I
		
		iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
		
		Do While Not dsetrat.EOF
			
			' fGetRemun runs once per person before the vinculo loop. The loop then reads
			' iNroVincDif, vtVinc, vtVincDifCod, vtVincDifInscr, vtVincCodGRPS, vtVincSind and
			' vtRaisGlo as this person's data.
			iRetFunc = fGetRemun()
			If iRetFunc = -1 Then
				GoTo L14
			End If
			
			vtFilEx(CInt(dsetrat.Fields("ratNroFilial").Value)) = 1
			
			I = 0
			Do
				I = I + 1
				If I > iNroVincDif Then
					Exit Do
				End If
				
				With oRais
					.CodEmpresa = sCodEmp
					.NroFilial = dsetrat.Fields("ratNroFilial").Value
					.CodPessoa = dsetrat.Fields("ratCodPessoa").Value
					.Negativa = 0

                    ' Missing PIS and CPF values become eleven zeros. Present values are padded
                    ' with leading zeros to eleven digits.
                    .PisPasep = If(IsDBNull(dsetrat.Fields("pfiPISNumeroDigito").Value), "00000000000", VB6Methods.Format6(dsetrat.Fields("pfiPISNumeroDigito").Value, "00000000000", 0, 0))

                    sNome.Value = Trim(dsetrat.Fields("pesNomeExtenso").Value)
                    .Nome = Mid(Trim(sNome.Value), 1, 52)

                    ' The birth date is written as ddmmyyyy. For example, the 5th of March of a
                    ' year gives "0503" followed by the four-digit year.
                    .DtNasc = VB6Methods.Format6(DateAndTime.Day(CDate(dsetrat.Fields("pfiDataNascim").Value)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(dsetrat.Fields("pfiDataNascim").Value)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Year(CDate(dsetrat.Fields("pfiDataNascim").Value)), "0000", 0, 0)

                    .Nacion = If(IsDBNull(dsetrat.Fields("pfiNacionalidade").Value), "00", dsetrat.Fields("pfiNacionalidade").Value)

                    ' The arrival year is filled only when the nationality is missing or differs
                    ' from "10" and an arrival date exists. Otherwise it is "0000".
                    If IsDBNull(dsetrat.Fields("pfiNacionalidade").Value) OrElse Trim(dsetrat.Fields("pfiNacionalidade").Value) <> "10" Then
                        If Not IsDBNull(dsetrat.Fields("pfiDtChegada").Value) Then
                            .AnoCheg = VB6Methods.Format6(DateAndTime.Year(CDate(dsetrat.Fields("pfiDtChegada").Value)), "0000", 0, 0)
                        Else
                            .AnoCheg = "0000"
                        End If
                    Else
                        .AnoCheg = "0000"
                    End If

                    ' Coded fields go through fGetCodRAIS with a table name. A null source or an
                    ' empty translation falls back to "0", or "00" for the vinculo type.
                    If Not IsDBNull(dsetrat.Fields("pfiGrauInstrucao").Value) Then
                        vrCodRAIS = fGetCodRAIS("GRAUINST", CStr(dsetrat.Fields("pfiGrauInstrucao").Value))
                        If Trim(vrCodRAIS) = "" Then
                            .GrauInstr = "0"
                        Else
                            .GrauInstr = vrCodRAIS
                        End If
                    Else
                        .GrauInstr = "0"
                    End If
                    .CPF = If(IsDBNull(dsetrat.Fields("pfiCPFNumeroDigito").Value), "00000000000", VB6Methods.Format6(dsetrat.Fields("pfiCPFNumeroDigito").Value, "00000000000", 0, 0))
                    ' Val drops non-numeric trailing text and leading zeros. The result is
                    ' left-padded to 8 digits, or cut to its first 8 when longer. For example,
                    ' "1234" gives "00001234" and "123456789" gives "12345678". The series follows
                    ' the same rule with 5 digits.
                    If Not IsDBNull(dsetrat.Fields("pfiCTPSNumero").Value) Then
                        info_adic = CStr(Val(dsetrat.Fields("pfiCTPSNumero").Value))
                        iRetorno = VB6Methods.Len6(info_adic)
                        If iRetorno > 8 Then
                            .NumCart = VB.Left(info_adic, 8)
                        Else
                            .NumCart = VB.Right("00000000" & info_adic, 8)
                        End If
                    Else
                        .NumCart = "00000000"
                    End If

                    If Not IsDBNull(dsetrat.Fields("pfiCTPSSerie").Value) Then
                        info_adic = CStr(Val(dsetrat.Fields("pfiCTPSSerie").Value))
                        iRetorno = VB6Methods.Len6(info_adic)
                        If iRetorno > 5 Then
                            .SerieCart = VB.Left(info_adic, 5)
                        Else
                            .SerieCart = VB.Right("00000" & info_adic, 5)
                        End If
                    Else
                        .SerieCart = "00000"
                    End If

                    ' The inscription of fourteen zeros marks a vinculo without its own
                    ' inscription, and so does the first vinculo. Both take the admission from
                    ' fGetDtEntr. Later vinculos start in the first month whose vtVinc matches
                    ' their code, and their admission type is "4".
                    If vtVincDifInscr(I) = VB6Methods.String6(14, "0") Then
                        iRetFunc = fGetDtEntr()
                    Else
                        If I = 1 Then
                            iRetFunc = fGetDtEntr()
                        Else
                            indcargo = 0
                            For P2 = 1 To 12
                                If vtVinc(P2) = vtVincDifCod(I) Then
                                    indcargo = P2
                                    Exit For
                                End If
                            Next P2
                            If indcargo <> 0 Then
                                ' The date built here uses CR_fUltimoDiaMes for that month as the
                                ' day. j1 and j2 are reused as scratch outputs of
                                ' CR_fGetLotHistPessoa, and data_lot receives the lotação date
                                ' valid then.
                                dtcalculo = VB6Methods.Format6(oLib.CR_fUltimoDiaMes(indcargo, txeAnoRef.Text) & "/" & VB6Methods.Format6(indcargo, "0#", 0, 0) & "/" & txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
                                existe = oModObj.CR_fGetLotHistPessoa((dsetrat.Fields("ratCodPessoa").Value), CStr(dtcalculo), j1, j2, data_lot)
                                If existe And data_lot <> "" Then
                                    dtcalculo = VB6Methods.Format6("01/" & VB6Methods.Format6(indcargo, "0#", 0, 0) & "/" & txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
                                    ' A lotação date on or after the first of the month becomes
                                    ' the admission. Otherwise the first day of the month is used.
                                    ' For example, with July as the month, a date of 15 July gives
                                    ' "1507" plus the year, and an earlier date gives "0107" plus
                                    ' the year.
                                    If VB6Methods.Format6(data_lot, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtcalculo, "yyyy/mm/dd", 0, 0) Then
                                        .dtAdm = VB6Methods.Format6(DateAndTime.Day(CDate(data_lot)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(data_lot)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Year(CDate(data_lot)), "0000", 0, 0)
                                        .TpAdm = "4"
                                        .CodEmpresaAnt = sCodEmp
                                        .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    Else
                                        .dtAdm = "01" & VB6Methods.Format6(DateAndTime.Month(CDate(dtcalculo)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Year(CDate(dtcalculo)), "0000", 0, 0)
                                        .TpAdm = "4"
                                        .CodEmpresaAnt = sCodEmp
                                        .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    End If
                                Else
                                    .dtAdm = "01" & VB6Methods.Format6(DateAndTime.Month(CDate(dtcalculo)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Year(CDate(dtcalculo)), "0000", 0, 0)
                                    .TpAdm = "4"
                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                End If
                            Else
                                iRetFunc = fGetDtEntr()
                            End If
                        End If
                    End If
                    If iRetFunc = -1 Then
                        GoTo L14
                    End If

                    If Not IsDBNull(dsetrat.Fields("pffRAISTpSalario").Value) Then
                        vrCodRAIS = fGetCodRAIS("TPSLRAIS", CStr(dsetrat.Fields("pffRAISTpSalario").Value))
                        If Trim(vrCodRAIS) = "" Then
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
                        .Horas = VB6Methods.Format6(oLib.CR_fFormataValor(dsetrat.Fields("CHSemanal").Value), "00", 0, 0)
                    End If
                    If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
                        vrCodRAIS = fGetCodRAIS("VINCRAIS", CStr(dsetrat.Fields("pffRAISTpVinculo").Value))
                        If Trim(vrCodRAIS) = "" Then
                            .VincEmpr = "00"
                        Else
                            .VincEmpr = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
                        End If
                    Else
                        .VincEmpr = "00"
                    End If

                    If Not IsDBNull(dsetrat.Fields("pffFGTSDtOpcao").Value) Then
                        .Opcao = "1"
                        .MesOpcao = VB6Methods.Format6(DateAndTime.Month(CDate(dsetrat.Fields("pffFGTSDtOpcao").Value)), "00", 0, 0)
                        .AnoOpcao = VB6Methods.Format6(DateAndTime.Year(CDate(dsetrat.Fields("pffFGTSDtOpcao").Value)), "0000", 0, 0)
                    Else
                        .Opcao = "2"
                        .MesOpcao = "00"
                        .AnoOpcao = "0000"
                    End If

                    ' The last vinculo and those without inscription take the exit from
                    ' fGetDtDeslg. Other vinculos end in the last matching month, because this
                    ' loop has no Exit For. Their cause is "31".
                    If vtVincDifInscr(I) = VB6Methods.String6(14, "0") Then
                        iRetFunc = fGetDtDeslg()
                    Else
                        If I = iNroVincDif Then
                            iRetFunc = fGetDtDeslg()
                        Else
                            indcargo = 0
                            For P2 = 1 To 12
                                If vtVinc(P2) = vtVincDifCod(I) Then
                                    indcargo = P2
                                End If
                            Next P2
                            If indcargo <> 0 Then
                                dtcalculo = VB6Methods.Format6(oLib.CR_fUltimoDiaMes(indcargo, txeAnoRef.Text) & "/" & VB6Methods.Format6(indcargo, "0#", 0, 0) & "/" & txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
                                ' Looks up the lotação on the day after the month ends. For
                                ' example, July gives the first of August. A change dated after
                                ' the first of the month ends the vinculo the day before it: 20
                                ' July gives "1907". Otherwise the exit is the month's last day.
                                dtcalculo = VB6VariantMethods.DateAdd6("d", 1, dtcalculo)
                                existe = oModObj.CR_fGetLotHistPessoa((dsetrat.Fields("ratCodPessoa").Value), CStr(dtcalculo), j1, j2, data_lot)
                                If existe And data_lot <> "" Then
                                    dtcalculo = VB6Methods.Format6("01/" & VB6Methods.Format6(indcargo, "0#", 0, 0) & "/" & txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
                                    If VB6Methods.Format6(data_lot, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(dtcalculo, "yyyy/mm/dd", 0, 0) Then
                                        data_lot = VB6VariantMethods.DateAdd6("d", -1, data_lot)
                                        .DtDeslig = VB6Methods.Format6(DateAndTime.Day(CDate(data_lot)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(data_lot)), "00", 0, 0)
                                        .CausaDeslig = "31"
                                    Else
                                        .DtDeslig = VB6Methods.Format6(oLib.CR_fUltimoDiaMes(indcargo, txeAnoRef.Text), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(dtcalculo)), "00", 0, 0)
                                        .CausaDeslig = "31"
                                    End If
                                Else
                                    .DtDeslig = VB6Methods.Format6(oLib.CR_fUltimoDiaMes(indcargo, txeAnoRef.Text), "00", 0, 0) & VB6Methods.Format6(indcargo, "00", 0, 0)
                                    .CausaDeslig = "31"
                                End If
                            Else
                                iRetFunc = fGetDtDeslg()
                            End If
                        End If
                    End If
                    If iRetFunc = -1 Then
                        GoTo L14
                    End If

                    ' Contractual salary is read at dtSaida, except for an intermediate vinculo.
                    ' That one uses the CR_fUltimoDiaMes date of its last matching month.
                    If vtVincDifInscr(I) = VB6Methods.String6(14, "0") Then
                        iRetFunc = fGetSalContr(dtSaida)
                    Else
                        If I = iNroVincDif Then
                            iRetFunc = fGetSalContr(dtSaida)
                        Else
                            indcargo = 0
                            For P2 = 1 To 12
                                If vtVinc(P2) = vtVincDifCod(I) Then
                                    indcargo = P2
                                End If
                            Next P2
                            If indcargo <> 0 Then
                                dtcalculo = VB6Methods.Format6(oLib.CR_fUltimoDiaMes(indcargo, txeAnoRef.Text) & "/" & VB6Methods.Format6(indcargo, "0#", 0, 0) & "/" & txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
                                iRetFunc = fGetSalContr(dtcalculo)
                            Else
                                iRetFunc = fGetSalContr(dtSaida)
                            End If
                        End If
                    End If
                    If iRetFunc = -1 Then
                        GoTo L14
                    End If

                    ' Absences are searched over the vinculo's span. For a default inscription the
                    ' span runs from the later of dtEntrada and dtInicio to dtSaida. Otherwise it
                    ' runs from the first of the first matching month to the month-end date of the
                    ' last one, for example from 01/03 to the end of May for months 3 to 5.
                    If vtVincDifInscr(I) = VB6Methods.String6(14, "0") Then
                        If VB6Methods.Format6(dtEntrada, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                            inserviu = fGetAfast((dsetrat.Fields("ratCodPessoa").Value), dtInicio, dtSaida)
                        Else
                            inserviu = fGetAfast((dsetrat.Fields("ratCodPessoa").Value), dtEntrada, dtSaida)
                        End If
                    Else
                        ip1 = 0
                        ip2 = 0
                        For P2 = 1 To 12
                            If vtVinc(P2) = vtVincDifCod(I) Then
                                If ip1 = 0 Then
                                    ip1 = P2
                                End If
                                ip2 = P2
                            End If
                        Next P2
                        If ip1 <> 0 And ip2 <> 0 Then
                            vdata_lot = VB6Methods.Format6("01/" & VB6Methods.Format6(ip1, "0#", 0, 0) & "/" & txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
                            dtcalculo = VB6Methods.Format6(oLib.CR_fUltimoDiaMes(ip2, txeAnoRef.Text) & "/" & VB6Methods.Format6(ip2, "0#", 0, 0) & "/" & txeAnoRef.Text, "dd/mm/yyyy", 0, 0)
                            inserviu = fGetAfast((dsetrat.Fields("ratCodPessoa").Value), vdata_lot, dtcalculo)
                        Else
                            inserviu = fGetAfast((dsetrat.Fields("ratCodPessoa").Value), dtInicio, DtFinal)
                        End If
                    End If
                    ' All three absence slots are reset first, so a vinculo with no absences
                    ' writes zeros instead of the previous vinculo's values.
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
                    If inserviu = True Then
                        ' With at most three absences they are copied in order into slots 1 to 3.
                        ' Start and end dates are written as ddmm.
                        If VB6ArrayMethods.UBound6(vt_RaisAfast, 1) < 4 Then
                            For ip1 = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                                If ip1 = 1 Then
                                    .MotAf1 = vt_RaisAfast(ip1).MotvoAfa
                                    .DtIniAf1 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(ip1).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(ip1).DtIniAfa)), "00", 0, 0)
                                    .DtFimAf1 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(ip1).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(ip1).DtFimAfa)), "00", 0, 0)
                                ElseIf ip1 = 2 Then
                                    .MotAf2 = vt_RaisAfast(ip1).MotvoAfa
                                    .DtIniAf2 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(ip1).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(ip1).DtIniAfa)), "00", 0, 0)
                                    .DtFimAf2 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(ip1).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(ip1).DtFimAfa)), "00", 0, 0)
                                ElseIf ip1 = 3 Then
                                    .MotAf3 = vt_RaisAfast(ip1).MotvoAfa
                                    .DtIniAf3 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(ip1).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(ip1).DtIniAfa)), "00", 0, 0)
                                    .DtFimAf3 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(ip1).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(ip1).DtFimAfa)), "00", 0, 0)
                                End If
                            Next ip1
                        Else
                            ' With four or more absences, three passes each mark the unmarked
                            ' absence with the most days. Because the test is strictly greater,
                            ' the earlier entry wins a tie. The marked ones are then written in
                            ' their original array order, not by size.
                            For ip1 = 1 To 3
                                ip2 = 0
                                indcargo = 0
                                For P2 = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                                    If vt_RaisAfast(P2).SituaAfa = "" Then
                                        If vt_RaisAfast(P2).QtDiaAfa > ip2 Then
                                            ip2 = vt_RaisAfast(P2).QtDiaAfa
                                            indcargo = P2
                                        End If
                                    End If
                                Next P2
                                vt_RaisAfast(indcargo).SituaAfa = "1"
                            Next ip1
                            indafast = 0
                            For P2 = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                                If vt_RaisAfast(P2).SituaAfa = "1" Then
                                    indafast = indafast + 1
                                    If indafast = 1 Then
                                        .MotAf1 = vt_RaisAfast(P2).MotvoAfa
                                        .DtIniAf1 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(P2).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(P2).DtIniAfa)), "00", 0, 0)
                                        .DtFimAf1 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(P2).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(P2).DtFimAfa)), "00", 0, 0)
                                    ElseIf indafast = 2 Then
                                        .MotAf2 = vt_RaisAfast(P2).MotvoAfa
                                        .DtIniAf2 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(P2).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(P2).DtIniAfa)), "00", 0, 0)
                                        .DtFimAf2 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(P2).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(P2).DtFimAfa)), "00", 0, 0)
                                    ElseIf indafast = 3 Then
                                        .MotAf3 = vt_RaisAfast(P2).MotvoAfa
                                        .DtIniAf3 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(P2).DtIniAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(P2).DtIniAfa)), "00", 0, 0)
                                        .DtFimAf3 = VB6Methods.Format6(DateAndTime.Day(CDate(vt_RaisAfast(P2).DtFimAfa)), "00", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(vt_RaisAfast(P2).DtFimAfa)), "00", 0, 0)
                                    End If
                                End If
                            Next P2
                        End If
                        ' The total absence days come from iTotDiasAfast, set outside this loop,
                        ' even when only three absences fit in the slots.
                        .QtdeDiasAf = iTotDiasAfast
                    End If
                    .CBO = If(IsDBNull(cboColab), "000000", VB.Right(VB6Methods.Format6(cboColab, "000000", 0, 0), 6))
                    dSalario = 0
                    ' The declared salary starts from salContr, set by fGetSalContr. vlrDiretor is
                    ' added for vinculo type "80", and totComis for commission flags 1 or 2. For
                    ' example, 3000 plus a commission of 500 gives 3500.
                    dSalario = salContr
                    If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
                        If dsetrat.Fields("pffRAISTpVinculo").Value = "80" Then
                            dSalario = dSalario + vlrDiretor
                        End If
                    End If
                    If dsetrat.Fields("pffRAISComissao").Value = 1 Or dsetrat.Fields("pffRAISComissao").Value = 2 Then
                        dSalario = dSalario + totComis
                    End If
                    .salContr = dSalario
                    ' Each month's remuneration goes only to the vinculo whose code that month
                    ' carries in vtVinc. Other vinculos of the same person get 0, so the months
                    ' are split between their rows.
                    If vtVinc(1) = vtVincDifCod(I) Then
                        .RemJan = vtRaisGlo(1, 1)
                    Else
                        .RemJan = 0
                    End If
                    If vtVinc(2) = vtVincDifCod(I) Then
                        .RemFev = vtRaisGlo(2, 1)
                    Else
                        .RemFev = 0
                    End If
                    If vtVinc(3) = vtVincDifCod(I) Then
                        .RemMar = vtRaisGlo(3, 1)
                    Else
                        .RemMar = 0
                    End If
                    If vtVinc(4) = vtVincDifCod(I) Then
                        .RemAbr = vtRaisGlo(4, 1)
                    Else
                        .RemAbr = 0
                    End If
                    If vtVinc(5) = vtVincDifCod(I) Then
                        .RemMai = vtRaisGlo(5, 1)
                    Else
                        .RemMai = 0
                    End If
                    If vtVinc(6) = vtVincDifCod(I) Then
                        .RemJun = vtRaisGlo(6, 1)
                    Else
                        .RemJun = 0
                    End If
                    If vtVinc(7) = vtVincDifCod(I) Then
                        .RemJul = vtRaisGlo(7, 1)
                    Else
                        .RemJul = 0
                    End If
                    If vtVinc(8) = vtVincDifCod(I) Then
                        .RemAgo = vtRaisGlo(8, 1)
                    Else
                        .RemAgo = 0
                    End If
                    If vtVinc(9) = vtVincDifCod(I) Then
                        .RemSet = vtRaisGlo(9, 1)
                    Else
                        .RemSet = 0
                    End If
                    If vtVinc(10) = vtVincDifCod(I) Then
                        .RemOut = vtRaisGlo(10, 1)
                    Else
                        .RemOut = 0
                    End If
                    If vtVinc(11) = vtVincDifCod(I) Then
                        .RemNov = vtRaisGlo(11, 1)
                    Else
                        .RemNov = 0
                    End If
                    If vtVinc(12) = vtVincDifCod(I) Then
                        .RemDez = vtRaisGlo(12, 1)
                    Else
                        .RemDez = 0
                    End If
                    ' The 13th-salary advance and the 13th salary add up columns 2 and 3 of
                    ' vtRaisGlo over the months of this vinculo.
                    totAdt13 = 0
                    tot13Sal = 0
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            totAdt13 = totAdt13 + vtRaisGlo(P2, 2)
                            tot13Sal = tot13Sal + vtRaisGlo(P2, 3)
                        End If
                    Next P2
                    .RemAd13 = totAdt13
                    .Rem13Sal = tot13Sal
                    ' The advance month comes from the person's own field when it is present and
                    ' non-zero. Otherwise mesAdt13 is used, and with no advance it is "00".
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
                    ' Filial parameter 24, or the group's parameter 24 with the filial's as
                    ' fallback, decides the 13th-salary month. A value of "S" writes "99" when the
                    ' person has no month of their own.
                    If vtVincDifInscr(I) = VB6Methods.String6(14, "0") Then
                        oModObj.CR_CodEmpresa = sCodEmp
                        sComp = oModObj.CR_fPesqPrFil((dsetrat.Fields("ratNroFilial").Value), 24)
                    Else
                        oModObj.CR_CodEmpresa = sCodEmp
                        sComp = oModObj.CR_fPesqPrGrp(vtVincCodGRPS(I), 24)
                        If Trim(sComp) = "" Then
                            sComp = oModObj.CR_fPesqPrFil((dsetrat.Fields("ratNroFilial").Value), 24)
                        End If
                    End If
                    If tot13Sal <> 0 Then
                        If Not IsDBNull(dsetrat.Fields("pffRAISMes13Sal").Value) Then
                            If dsetrat.Fields("pffRAISMes13Sal").Value <> 0 Then
                                .mes13Sal = VB6Methods.Format6(Trim(dsetrat.Fields("pffRAISMes13Sal").Value), "00", 0, 0)
                            Else
                                If UCase(sComp) = "S" Then
                                    .mes13Sal = "99"
                                Else
                                    .mes13Sal = VB6Methods.Format6(mes13Sal, "00", 0, 0)
                                    ' For this custom ID, when the 13th month equals a non-zero
                                    ' advance month, the advance month moves back by one. For
                                    ' example, "12" and "12" make the advance 11. A result below 0
                                    ' is held at 0.
                                    If HSIS.CustomID = "CST0027" Then
                                        If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
                                            .MesAd13 = Val(.MesAd13) - 1
                                            If CDbl(.MesAd13) < 0 Then
                                                .MesAd13 = 0
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            If UCase(sComp) = "S" Then
                                .mes13Sal = "99"
                            Else
                                .mes13Sal = VB6Methods.Format6(mes13Sal, "00", 0, 0)
                                If HSIS.CustomID = "CST0027" Then
                                    If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
                                        .MesAd13 = Val(.MesAd13) - 1
                                        If CDbl(.MesAd13) < 0 Then
                                            .MesAd13 = 0
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        .mes13Sal = VB6Methods.String6(2, "0")
                    End If

                    ' A stored race/color of "0" becomes "1", and any other value keeps its last
                    ' character. Without a stored value, the form default txRacaCor is used, or a
                    ' single space.
                    If Not IsDBNull(dsetrat.Fields("pffRacaCor").Value) Then
                        If Trim(dsetrat.Fields("pffRacaCor").Value) = "0" Then
                            .RacaCor = "1"
                        Else
                            .RacaCor = VB.Right(Trim(dsetrat.Fields("pffRacaCor").Value), 1)
                        End If
                    Else
                        If txRacaCor.Text <> "" Then
                            .RacaCor = VB.Right(Trim(txRacaCor.Text), 1)
                        Else
                            .RacaCor = Space(1)
                        End If
                    End If
                    If Not IsDBNull(dsetrat.Fields("pfiDeficFisico").Value) Then
                        ' Disability codes 2 and 5 map to 6, and 0, 3 and 4 map to 0. Any other
                        ' code uses the TPDEFIC translation of the disability type, with a space
                        ' when no translation exists.
                        Select Case dsetrat.Fields("pfiDeficFisico").Value
                            Case 2, 5
                                .DeficFisico = 6
                            Case 0, 3, 4
                                .DeficFisico = 0
                            Case Else
                                If Not IsDBNull(dsetrat.Fields("pfiTipoDeficiencia").Value) Then
                                    vrTipoDefic = fGetCodRAIS("TPDEFIC", CStr(dsetrat.Fields("pfiTipoDeficiencia").Value))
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
                    ' Global parameter 9 holds a user-field number. When it is numeric and the
                    ' person has that field, "S" gives "1"; every other case gives "2". The same
                    ' lookup pattern overrides several values below.
                    X = oModObj.CR_fGetParamGlobal(9)
                    If VB6Methods.IsNumeric6(Trim(X)) = False Then
                        .IndAlvara = "2"
                    Else
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            If UCase(oEstCUs.VcuString) = "S" Then
                                .IndAlvara = "1"
                            Else
                                .IndAlvara = "2"
                            End If
                        Else
                            .IndAlvara = "2"
                        End If
                    End If
                    If dsetrat.Fields("pfiSexo").Value = 0 Then
                        .Sexo = "2"
                    Else
                        .Sexo = "1"
                    End If
                    ' Notice pay, vacation, overtime, salary additions and FGTS fine are summed
                    ' from their vtRaisGlo columns over this vinculo's months. When the global
                    ' parameter points to a user field the person has, that field's value replaces
                    ' the sum.
                    AvisoPrevio = 0
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            AvisoPrevio = AvisoPrevio + vtRaisGlo(P2, 6)
                        End If
                    Next P2
                    .AvPrevioInd = AvisoPrevio
                    ftot = 0
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            ftot = ftot + vtRaisGlo(P2, 7)
                        End If
                    Next P2
                    X = oModObj.CR_fGetParamGlobal(20)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            ftot = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResFerias = ftot
                    ftot = 0
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            ftot = ftot + vtRaisGlo(P2, 8)
                        End If
                    Next P2
                    X = oModObj.CR_fGetParamGlobal(21)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            ftot = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResHorExtras = ftot
                    ' The month counts for overtime and salary additions have no column in
                    ' vtRaisGlo. They stay 0 unless the user field named by parameters 22, 24 or
                    ' 26 supplies an integer.
                    ftot = 0
                    X = oModObj.CR_fGetParamGlobal(22)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            ftot = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResHorExtrasM = ftot
                    ftot = 0
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            ftot = ftot + vtRaisGlo(P2, 9)
                        End If
                    Next P2
                    X = oModObj.CR_fGetParamGlobal(23)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            ftot = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResAcrSalar = ftot
                    ftot = 0
                    X = oModObj.CR_fGetParamGlobal(24)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            ftot = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResAcrSalarM = ftot
                    ftot = 0
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            ftot = ftot + vtRaisGlo(P2, 10)
                        End If
                    Next P2
                    X = oModObj.CR_fGetParamGlobal(25)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            ftot = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResOutrAcrSalar = ftot
                    ftot = 0
                    X = oModObj.CR_fGetParamGlobal(26)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            ftot = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResOutrAcrSalarM = ftot
                    ftot = 0
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            ftot = ftot + vtRaisGlo(P2, 11)
                        End If
                    Next P2
                    X = oModObj.CR_fGetParamGlobal(27)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            ftot = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResMultaFGTS = ftot
                    ftot = 0
                    dtaux = 0
                    vl_calc1 = ""
                    vl_calc = ""
                    ' Associative contributions keep two slots. The first union found in a
                    ' non-zero month fills slot 1, and every month from any other union adds to
                    ' slot 2 under the second union seen. For example, 10 from union A, 5 from B
                    ' and 3 from C give slot 1 = 10 for A and slot 2 = 8 for B.
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            If vtRaisGlo(P2, 12) <> 0 Then
                                If vl_calc1 = "" Then
                                    vl_calc1 = vtVincSind(P2)
                                    ftot = ftot + vtRaisGlo(P2, 12)
                                Else
                                    If vl_calc1 = vtVincSind(P2) Then
                                        ftot = ftot + vtRaisGlo(P2, 12)
                                    Else
                                        If vl_calc = "" Then
                                            vl_calc = vtVincSind(P2)
                                            dtaux = dtaux + vtRaisGlo(P2, 12)
                                        Else
                                            dtaux = dtaux + vtRaisGlo(P2, 12)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next P2
                    .ValorContrAssociativa1 = ftot
                    If vl_calc1 = "" Then
                        .CNPJContrAssociativa1 = VB6Methods.String6(14, "0")
                    Else
                        .CNPJContrAssociativa1 = oModObj.CR_fGetCNPJSind(vl_calc1)
                    End If
                    .ValorContrAssociativa2 = dtaux
                    If vl_calc = "" Then
                        .CNPJContrAssociativa2 = VB6Methods.String6(14, "0")
                    Else
                        .CNPJContrAssociativa2 = oModObj.CR_fGetCNPJSind(vl_calc)
                    End If
                    ' Union, assistance and confederative contributions each add up all months of
                    ' the vinculo. Each is credited to the union of the first non-zero month, and
                    ' with no union the CNPJ is fourteen zeros.
                    ftot = 0
                    vl_calc1 = ""
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            ftot = ftot + vtRaisGlo(P2, 13)
                            If vtRaisGlo(P2, 13) <> 0 Then
                                If vl_calc1 = "" Then
                                    vl_calc1 = vtVincSind(P2)
                                End If
                            End If
                        End If
                    Next P2
                    .ValorContrSindical = ftot
                    If vl_calc1 = "" Then
                        .CNPJContrSindical = VB6Methods.String6(14, "0")
                    Else
                        .CNPJContrSindical = oModObj.CR_fGetCNPJSind(vl_calc1)
                    End If
                    ftot = 0
                    vl_calc1 = ""
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            ftot = ftot + vtRaisGlo(P2, 14)
                            If vtRaisGlo(P2, 14) <> 0 Then
                                If vl_calc1 = "" Then
                                    vl_calc1 = vtVincSind(P2)
                                End If
                            End If
                        End If
                    Next P2
                    .ValorContrAssistencial = ftot
                    If vl_calc1 = "" Then
                        .CNPJContrAssistencial = VB6Methods.String6(14, "0")
                    Else
                        .CNPJContrAssistencial = oModObj.CR_fGetCNPJSind(vl_calc1)
                    End If
                    ftot = 0
                    vl_calc1 = ""
                    For P2 = 1 To 12
                        If vtVinc(P2) = vtVincDifCod(I) Then
                            ftot = ftot + vtRaisGlo(P2, 15)
                            If vtRaisGlo(P2, 15) <> 0 Then
                                If vl_calc1 = "" Then
                                    vl_calc1 = vtVincSind(P2)
                                End If
                            End If
                        End If
                    Next P2
                    .ValorContrConfederativa = ftot
                    If vl_calc1 = "" Then
                        .CNPJContrConfederativa = VB6Methods.String6(14, "0")
                    Else
                        .CNPJContrConfederativa = oModObj.CR_fGetCNPJSind(vl_calc1)
                    End If
                    ' The work municipality defaults to seven zeros. It changes only when the user
                    ' field named by parameter 28 exists and is not empty.
                    .CodMunicipioTrabalho = VB6Methods.String6(7, "0")
                    X = oModObj.CR_fGetParamGlobal(28)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            If oEstCUs.VcuString <> "" Then
                                .CodMunicipioTrabalho = oEstCUs.VcuString
                            End If
                        End If
                    End If
                    ' Monthly hours round up only when the two-decimal fraction is above 0.5. For
                    ' example, 170.51 gives 171 and 170.50 gives 170. A month not belonging to
                    ' this vinculo gives 0.
                    If vtVinc(1) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(1, 16) - Int(vtRaisGlo(1, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabJan = Int(vtRaisGlo(1, 16)) + 1
                        Else
                            .HorasTrabJan = Int(vtRaisGlo(1, 16))
                        End If
                    Else
                        .HorasTrabJan = 0
                    End If
                    If vtVinc(2) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(2, 16) - Int(vtRaisGlo(2, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabFev = Int(vtRaisGlo(2, 16)) + 1
                        Else
                            .HorasTrabFev = Int(vtRaisGlo(2, 16))
                        End If
                    Else
                        .HorasTrabFev = 0
                    End If
                    If vtVinc(3) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(3, 16) - Int(vtRaisGlo(3, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabMar = Int(vtRaisGlo(3, 16)) + 1
                        Else
                            .HorasTrabMar = Int(vtRaisGlo(3, 16))
                        End If
                    Else
                        .HorasTrabMar = 0
                    End If
                    If vtVinc(4) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(4, 16) - Int(vtRaisGlo(4, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabAbr = Int(vtRaisGlo(4, 16)) + 1
                        Else
                            .HorasTrabAbr = Int(vtRaisGlo(4, 16))
                        End If
                    Else
                        .HorasTrabAbr = 0
                    End If
                    If vtVinc(5) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(5, 16) - Int(vtRaisGlo(5, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabMai = Int(vtRaisGlo(5, 16)) + 1
                        Else
                            .HorasTrabMai = Int(vtRaisGlo(5, 16))
                        End If
                    Else
                        .HorasTrabMai = 0
                    End If
                    If vtVinc(6) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(6, 16) - Int(vtRaisGlo(6, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabJun = Int(vtRaisGlo(6, 16)) + 1
                        Else
                            .HorasTrabJun = Int(vtRaisGlo(6, 16))
                        End If
                    Else
                        .HorasTrabJun = 0
                    End If
                    If vtVinc(7) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(7, 16) - Int(vtRaisGlo(7, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabJul = Int(vtRaisGlo(7, 16)) + 1
                        Else
                            .HorasTrabJul = Int(vtRaisGlo(7, 16))
                        End If
                    Else
                        .HorasTrabJul = 0
                    End If
                    If vtVinc(8) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(8, 16) - Int(vtRaisGlo(8, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabAgo = Int(vtRaisGlo(8, 16)) + 1
                        Else
                            .HorasTrabAgo = Int(vtRaisGlo(8, 16))
                        End If
                    Else
                        .HorasTrabAgo = 0
                    End If
                    If vtVinc(9) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(9, 16) - Int(vtRaisGlo(9, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabSet = Int(vtRaisGlo(9, 16)) + 1
                        Else
                            .HorasTrabSet = Int(vtRaisGlo(9, 16))
                        End If
                    Else
                        .HorasTrabSet = 0
                    End If
                    If vtVinc(10) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(10, 16) - Int(vtRaisGlo(10, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabOut = Int(vtRaisGlo(10, 16)) + 1
                        Else
                            .HorasTrabOut = Int(vtRaisGlo(10, 16))
                        End If
                    Else
                        .HorasTrabOut = 0
                    End If
                    If vtVinc(11) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(11, 16) - Int(vtRaisGlo(11, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabNov = Int(vtRaisGlo(11, 16)) + 1
                        Else
                            .HorasTrabNov = Int(vtRaisGlo(11, 16))
                        End If
                    Else
                        .HorasTrabNov = 0
                    End If
                    If vtVinc(12) = vtVincDifCod(I) Then
                        If CDbl(VB6Methods.Format6(vtRaisGlo(12, 16) - Int(vtRaisGlo(12, 16)), "#,##0.00", 0, 0)) > 0.5 Then
                            .HorasTrabDez = Int(vtRaisGlo(12, 16)) + 1
                        Else
                            .HorasTrabDez = Int(vtRaisGlo(12, 16))
                        End If
                    Else
                        .HorasTrabDez = 0
                    End If
                    ' Union membership starts from the form option. The user field named by
                    ' parameter 47, when present for the person, overrides it with "1" for "S" and
                    ' "2" otherwise.
                    If opSindical(0).Value = True Then
                        .IndSindicalizado = "1"
                    Else
                        .IndSindicalizado = "2"
                    End If
                    X = oModObj.CR_fGetParamGlobal(47)
                    If VB6Methods.IsNumeric6(Trim(X)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                            If UCase(oEstCUs.VcuString) = "S" Then
                                .IndSindicalizado = "1"
                            Else
                                .IndSindicalizado = "2"
                            End If
                        End If
                    End If
                    .MATRIC = dsetrat.Fields("pesMatrExterna").Value
                    .CodVinc = vtVincDifCod(I)
                    ' The main inscription is the filial's CGC for company type "1" and its CEI
                    ' otherwise, padded to fourteen digits.
                    If dsetrat.Fields("empTipoEmpresa").Value = "1" Then
                        .InscrPrinc = VB6Methods.Format6(dsetrat.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                    Else
                        .InscrPrinc = VB6Methods.Format6(dsetrat.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                    End If
                    .InscrVinc = vtVincDifInscr(I)
                    .CodGRPS = vtVincCodGRPS(I)
                    ' PAT option 0 counts every vinculo. Otherwise only people whose user field
                    ' from parameter 8 is "S" are counted. vtVincRais is keyed by filial plus
                    ' inscription, and a missing key is appended at UBound+1, the index left by
                    ' the finished search loop.
                    If opPartPAT(0).Value Then
                        inserviu = False
                        For P2 = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                            If vtVincRais(P2).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(P2).InscrVinc = vtVincDifInscr(I) Then
                                inserviu = True
                                Exit For
                            End If
                        Next P2
                        If Not inserviu Then
                            ReDim Preserve vtVincRais(P2)
                            vtVincRais(P2).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
                            vtVincRais(P2).InscrVinc = vtVincDifInscr(I)
                        End If
                        ' The salary is compared with five times the value entered. With Lim5SM
                        ' 2500, a salary of 3500 counts as above the limit and 2500 counts in
                        ' Vinc5SM.
                        If dSalario > Lim5SM Then
                            vtVincRais(P2).VincAc5SM = vtVincRais(P2).VincAc5SM + 1
                            .IdVincAc5SM = 1
                            .IdVinc5SM = 0
                        Else
                            vtVincRais(P2).Vinc5SM = vtVincRais(P2).Vinc5SM + 1
                            .IdVincAc5SM = 0
                            .IdVinc5SM = 1
                        End If
                    Else
                        X = oModObj.CR_fGetParamGlobal(8)
                        If VB6Methods.IsNumeric6(Trim(X)) Then
                            If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(X))) Then
                                If UCase(oEstCUs.VcuString) = "S" Then
                                    inserviu = False
                                    For P2 = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                                        If vtVincRais(P2).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(P2).InscrVinc = vtVincDifInscr(I) Then
                                            inserviu = True
                                            Exit For
                                        End If
                                    Next P2
                                    If Not inserviu Then
                                        ReDim Preserve vtVincRais(P2)
                                        vtVincRais(P2).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
                                        vtVincRais(P2).InscrVinc = vtVincDifInscr(I)
                                    End If
                                    If dSalario > Lim5SM Then
                                        vtVincRais(P2).VincAc5SM = vtVincRais(P2).VincAc5SM + 1
                                        .IdVincAc5SM = 1
                                        .IdVinc5SM = 0
                                    Else
                                        vtVincRais(P2).Vinc5SM = vtVincRais(P2).Vinc5SM + 1
                                        .IdVincAc5SM = 0
                                        .IdVinc5SM = 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' BuscaChave positions the object on the key just filled before Salva(1)
                    ' stores the row. A failed save ends generation.
                    iRetorno = .BuscaChave
                    .Salva(1)
                    If .Retorno <> 0 Then
                        GoTo L14
                    End If
                End With
                VB6Methods.DoEvents6()
            Loop

            ' Progress advances once per person, not once per vinculo written.
            iSeq = iSeq + 1
			iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/4", CShort(iSeq * fFator))

            dsetrat.MoveNext()

        Loop


        ' Each filial with parameter 9 of "S" that received nobody in phase 3 gets one negative
        ' row. That row has CodPessoa 0, Negativa 1 and a fourteen-zero inscription, so phase 4
        ' still emits its filial header.
        If chkProcUnif.Value = 0 Then
            For P2 = 1 To NroFil
                If vtFilEx(vtFil(P2)) = 0 Then
                    For P1 = 1 To NroFil
                        If vtFil(P1) = P2 Then Exit For
                    Next P1
                    If vtPrFil(P2, 9) = "S" Then
                        With oRais
                            .CodEmpresa = sCodEmp
                            .NroFilial = vtFil(P2)
                            .CodPessoa = 0
                            .Negativa = 1
                            .CodEmpresaAnt = sCodEmp
                            .NroFilialAnt = vtFil(P2)
                            .CodVinc = 1
                            .InscrPrinc = CStr(vtFil(P2))
                            .InscrVinc = VB6Methods.String6(14, "0")
                            .CodGRPS = 0
                            .IdVinc5SM = 0
                            .IdVincAc5SM = 0
                            iRetorno = .BuscaChave
                            .Salva(1)
                            If .Retorno <> 0 Then
                                GoTo L14
                            End If
                        End With
                    End If
                End If
                VB6Methods.DoEvents6()
            Next P2
        Else
            For P2 = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                ' In unified mode several source filials can map to one unified filial. Marking
                ' vtFilEx after the save keeps that filial to a single negative row.
                If vtFilEx(tbFilUni(P2)) = 0 Then
                    For P1 = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                        If vtFil(P1) = P2 Then Exit For
                    Next P1
                    If vtPrFil(P2, 9) = "S" Then
                        With oRais
                            .CodEmpresa = sCodEmp
                            .NroFilial = tbFilUni(P2)
                            .CodPessoa = 0
                            .Negativa = 1
                            .CodEmpresaAnt = sCodEmp
                            .NroFilialAnt = tbFilUni(P2)
                            .CodVinc = 1
                            .InscrPrinc = CStr(vtFil(P2))
                            .InscrVinc = VB6Methods.String6(14, "0")
                            .CodGRPS = 0
                            .IdVinc5SM = 0
                            .IdVincAc5SM = 0
                            iRetorno = .BuscaChave
                            .Salva(1)
                            If .Retorno <> 0 Then
                                GoTo L14
                            End If
                        End With
                        vtFilEx(tbFilUni(P2)) = 1
                    End If
                End If
                VB6Methods.DoEvents6()
            Next P2
        End If
		
        ' Without global mode these totals and the record counter restart for each company. In
        ' global mode they carry on across companies, which all go into the same file.
        If chkGlobal.Value = 0 Then
            vr_Tp1_Tot = 0
            vr_Tp2_Tot = 0
            vrNrSeq = 0
            vrRegDisq = 0
            iCancela = 0
        End If
		sql = " FROM EMPRESA, FILIAL, RAIS"
		sql = sql & " WHERE empCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "' AND"
		sql = sql & " empCodEmpresa = filCodEmpresa"
		sql = sql & " AND filCodEmpresa = raiCodEmpresa"
		sql = sql & " AND filNroFilial = raiNroFilial"
		
        iQtReg = 0

        sComp = "SELECT Count(raiCodPessoa) AS C" & sql
        dsetrai = HSIS.BDConexao.Execute(sComp)
        iQtReg = dsetrai.Fields("c").Value
		' A company with no RAIS rows shows a message and skips phase 4. In global mode it then
		' moves on to the next company.
		If iQtReg = 0 Then
			iRetorno = oErr.CR_Msg(289, 64, "Crítica")
			GoTo L11
		End If
		
		If iQtReg > 0 Then
			fFator = CSng(100 / iQtReg)
			iSeq = 0
		End If
		
		' Rows are read ordered by company, filial, vinculo inscription and PIS, so filial and
		' inscription changes can be found by comparing each row with the previous one.
		sComp = "SELECT * " & sql
		sComp = sComp & " ORDER BY raiCodEmpresa, raiNroFilial, "
		sComp = sComp & " raiInscrVinc, raiPisPasep ASC"
		dsetrai = HSIS.BDConexao.Execute(sComp)
		iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "", 0)

        ' iTotReg marks whether the first row of this company was handled. iNroPrefixo, sVincAnt
        ' and filial_ant are shared with the record functions and are reset per company.
        iTotReg = 0
        iNroPrefixo = -1
		sVincAnt = ""
		filial_ant = 0
		Do While Not dsetrai.EOF
			' The first row writes the file header: once per file in global mode, using IdReg0,
			' and once per company otherwise. A filial header always follows.
			If iTotReg = 0 Then
				iTotReg = 1
                If chkGlobal.Value = 1 Then
                    If IdReg0 = 0 Then
                        iRetFunc = fGeraReg0()
                        If iRetFunc = -1 Then
                            GoTo L14
                        End If
                        IdReg0 = 1
                    End If
                Else
                    iRetFunc = fGeraReg0()
                    If iRetFunc = -1 Then
                        GoTo L14
                    End If
                End If
                iRetFunc = fGeraReg1()
                If iRetFunc = -1 Then
					GoTo L14
				End If
				filial_ant = dsetrai.Fields("raiNroFilial").Value
				vsDescrVinc = dsetrai.Fields("raiCodEmpresaAnt").Value
				iNroFilialAnt = dsetrai.Fields("raiNroFilialAnt").Value
				sVincAnt = dsetrai.Fields("raiInscrVinc").Value
			Else
				' A new filial resets iNroPrefixo and writes a new filial header. A new
				' inscription within the same filial writes another header without that reset.
				If dsetrai.Fields("raiNroFilial").Value <> filial_ant Then
                    iNroPrefixo = -1
                    iRetFunc = fGeraReg1()
                    If iRetFunc = -1 Then
						GoTo L14
					End If
					filial_ant = dsetrai.Fields("raiNroFilial").Value
					vsDescrVinc = dsetrai.Fields("raiCodEmpresaAnt").Value
					iNroFilialAnt = dsetrai.Fields("raiNroFilialAnt").Value
					sVincAnt = dsetrai.Fields("raiInscrVinc").Value
					
				Else
					
					If dsetrai.Fields("raiInscrVinc").Value <> sVincAnt Then
						iRetFunc = fGeraReg1()
						If iRetFunc = -1 Then
							GoTo L14
						End If
						
						vsDescrVinc = dsetrai.Fields("raiCodEmpresaAnt").Value
						iNroFilialAnt = dsetrai.Fields("raiNroFilialAnt").Value
						sVincAnt = dsetrai.Fields("raiInscrVinc").Value
					End If
				End If
			End If
			
			' When UltTipo is 2 and option 0 is off, more than 4500 records in the current file
			' ends it with the closing record. L19 opens the next file and returns to L8, where a
			' new file header and filial header are written before the row itself.
			If UltTipo = 2 Then
				If opMgDest(0).Value = False Then
					If vrRegDisq > 4500 Then
						iRetFunc = fGeraReg9()
						If iRetFunc = -1 Then
							GoTo L14
						End If
						vrNivelPilha.Push(1)
						GoTo L19
L8:
						If iCancela = -1 Then
							GoTo L14
						End If
						iRetFunc = fGeraReg0()
						If iRetFunc = -1 Then
							GoTo L14
						End If
						iRetFunc = fGeraReg1()
						If iRetFunc = -1 Then
							GoTo L14
						End If
					End If
				End If
			End If

			' Negative rows produce only headers. Employee records come only from rows with
			' Negativa 0.
			If dsetrai.Fields("raiNegativa").Value = 0 Then
				iRetFunc = fGeraReg2()
				If iRetFunc = -1 Then
					GoTo L14
				End If
			End If

            iSeq = iSeq + 1
            iRetorno = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "Fase 4/4", CShort(iSeq * fFator))

            dsetrai.MoveNext()

            VB6Methods.DoEvents6()

        Loop

L11:
		' Global mode goes back to L3 for the next company. The closing record at L12 is written
		' once, after the last company.
		If chkGlobal.Value = 1 Then
			GoTo L3
		End If
		
L12:
		iRetFunc = fGeraReg9()
		
' The common exit. A file is closed only when iTipo shows one open, so paths that already closed
' it, such as a cancelled disk change, do not close it twice.
L14:
		CR77Lib.CR_sResetProgresso()
		Me.Refresh()
		If iTipo = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
		Exit Sub
		
L16:
		' This error code restores the cursor and leaves at once, without going through L14.
		If Err.Number = 32755 Then
			Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
			Exit Sub
		End If
		' Drive errors on a second or later file stop generation. On the first file, Resume L2
		' lets the user choose another location.
		If iQtArq > 1 Then
			If Err.Number = 71 Then
				VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
				GoTo L14
			ElseIf Err.Number = 76 Then
				VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
				GoTo L14
			Else
				GoTo L17
			End If
		End If
		
		If Err.Number = 71 Then
			VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
			Resume L2
		End If
		If Err.Number = 76 Then
			VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal")
			Resume L2
		End If
L17:
		' CR_TrataErros decides the outcome. A return of 4 retries the failing statement, 5
		' continues after it, and anything else resets progress and ends through L14.
		iRetorno = oErr.CR_TrataErros((Err.Number), ErrorToString, 0, "Geração RAIS: Rotina Principal")
		
		Select Case iRetorno
			
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		
		CR77Lib.CR_sResetProgresso()
		Resume L14
		
		Resume
L19:
		' Closes the full file before opening the next one. While no file is open, iTipo is 0.
		If iTipo = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
		
		iTipo = 0
		
		' With option 2 the user must insert another disk. Cancel sets iCancela and skips opening
		' a file, and L8 then sees iCancela and ends through L14.
		If opMgDest(2).Value Then
			iRetorno = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
			If iRetorno = MsgBoxResult.Cancel Then
				iCancela = -1
                GoTo L20
            Else
                iCancela = 0
            End If
		Else
			iCancela = 0
		End If
		
		iQtArq = iQtArq + 1
		
		' Numbered parts replace the last three characters with the new counter, so "RAIS.001"
		' becomes "RAIS.002". Other options reuse the same name for the new file.
		If opMgDest(1).Value Then
			j = Mid(j, 1, VB6Methods.Len6(j) - 3)
			j = j & VB6Methods.Format6(iQtArq, "000", 0, 0)
		End If
		
		ArqMagto = VB6FileMethods.FreeFile6(0)
		VB6FileMethods.FileOpen6(ArqMagto, j, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 550)
		
		iTipo = -1
		
        ' The record counter restarts so the next file may again take up to 4500 records before it
        ' is split.
        vrRegDisq = 0
L20:
        If vrNivelPilha.Count = 0 Then
            ' Reaching here with an empty stack raises error 3, which the handler at L16 treats
            ' like any other error.
            Err.Raise(3)
        End If

        ' L19 works as a subroutine. The caller pushes a return code on vrNivelPilha and jumps here, and
        ' popping 1 resumes at L8. Any new caller of L19 needs its own code and a matching Case
        ' here.
        Select Case vrNivelPilha.Pop()
            Case 1
                GoTo L8
        End Select

    End Sub

End Class
