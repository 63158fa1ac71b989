' Builds part of a DIRF declaration form. Small handlers close the form, set up the shared PL1
' pick list and open the f76DirfEspImp form. fCargaDedDep fills the shared twelve-month array
' vtDedDep with per-dependent deduction values from fixed rubric 051 valid up to DtFinal.
' fGeraReg1 advances the shared counters vrRegDisq and vrNrSeq and fills the fixed-width fields of
' RegDirf01 from form options and shared company and branch values. It then concatenates them into
' RegDirf01Tx and passes them to fGravaDirf(1). Both functions read the error handler's result the
' same way: 4 retries, 5 skips, anything else returns -1.
Option Strict Off
Option Explicit On
Partial Friend Class f76Dirf2007Retr
	Inherits VBLibrary.VB6Form
	'17/09/2007 - Layout DIRF 2007.
	
	
	
	Private Sub cmdOK_Click() Handles cmdOK.Click
		VBLibrary.VB6Methods.Unload6(Me)
	End Sub
	
	''' <summary>
	''' Connection, class, type and index are set on PL1 before the case-specific settings, so every
	''' index shares them. Only index 4 adds a title, fields and SQL; any other index activates PL1
	''' with just the common settings.
	''' </summary>
	Private Sub cmdPLst_Click(ByRef Index As Short)
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		
		PL1.DBClasse = HSIS.BDClasse
		PL1.DBConexao = HSIS.BDConexao
		PL1.Tipo = CRPLst80.crEnumTipoPickList.crDDRelatorio
		PL1.Indice = Index
		
		Select Case Index
			Case 4
				PL1.Tipo = CRPLst80.crEnumTipoPickList.crDDRelatorio
				PL1.Titulo = "Grupos de Rubricas"
				PL1.Campo1 = "grpCodGrupo"
				PL1.Campo2 = "grpDenominacao"
				' Doubling single quotes keeps the company code inside the SQL literal, so O'X is
				' sent as O''X.
				PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
				PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
				
		End Select
		PL1.Ativa()
	End Sub
	
	''' <summary>
	''' Argument 0 shows the print form modeless, so this handler resets the pointer as soon as the
	''' form is open.
	''' </summary>
	Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		
		f76DirfEspImp.Show(0, Nothing)
		
		Refresh()
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	''' <summary>
	''' Returns 0 when all twelve months get a value and -1 when a month is missing or an error is
	''' not retried or skipped.
	''' </summary>
	Private Function fCargaDedDep() As Object
		Dim sMsg As String
		Dim iRetorno As Short
		Dim iCont As Short
		Dim rsDedDep As ADODB.Recordset
		'10/12/2005 - Dedução por dependente
		sMsg = ""
		On Error GoTo TrataErro
		
		'09/12/2005 - Dedução por dependente
		
		ReDim vtDedDep(12)
		' Zero marks a month as not yet filled; index 0 is never used.
		For iCont = 1 To 12
			vtDedDep(iCont) = 0
		Next iCont
		
		sMsg = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
		sMsg = sMsg & " AND rfxCodigoRubrica=051"
		sMsg = sMsg & " AND rfxDtInicioVigencia<=" & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		sMsg = sMsg & " AND rfxHabilitado='1'"
		' Newest start dates come first, so the first record that reaches a month fixes its value
		' and older records only fill earlier months. Example: a record starting in March with
		' value A fills months 12 down to 3. An older record with value B that starts before
		' dtInicio fills only months 1 and 2.
		sMsg = sMsg & " ORDER BY rfxDtInicioVigencia DESC"
		rsDedDep = HSIS.BDConexao.Execute(sMsg, , 0)
		With rsDedDep
			Do While Not .EOF
				' Both dates are compared as yyyy/mm/dd strings, which sort chronologically. A
				' start before dtInicio covers the year from January.
				If VBLibrary.VB6Methods.Format6(.Fields.Item("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
					iRetorno = 1
				Else
					' Otherwise the value applies from the start month through December.
					iRetorno = Month(.Fields.Item("rfxDtInicioVigencia").Value)
				End If
				For iCont = 12 To iRetorno Step -1
					If vtDedDep(iCont) = 0 Then
						vtDedDep(iCont) = oLib.CR_fFormataValor(.Fields.Item("rfxValor").Value)
					End If
				Next 
				.MoveNext()
				VBLibrary.VB6Methods.DoEvents6()
			Loop 
		End With
		fCargaDedDep = 0
		
		'11/12/2005 - Dedução por dependente
		For iCont = 1 To 12
			' A zero left in any month means no enabled rubric covered it. Message 294 is shown
			' once at the first gap and the function returns -1.
			If vtDedDep(iCont) = 0 Then
				iRetorno = oErr.CR_Msg(294, 64, "Crítica")
				fCargaDedDep = -1
				Exit For
			End If
		Next iCont
		
		
' Reached both on normal completion and through Resume Libera, so the recordset is closed on
' either path.
Libera: 
		If Not rsDedDep Is Nothing Then
			rsDedDep.Close()
		End If
		rsDedDep = Nothing
		
		Exit Function
		
TrataErro: 
		iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Dedução por Dependente")
		' A handler result of 4 retries the failing statement and 5 skips it. Anything else
		' returns -1 and still closes the recordset at Libera.
		Select Case iRetorno
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fCargaDedDep = -1
		Resume Libera
	End Function
	
	
	''' <summary>
	''' Returns -1 on a write or error failure; on success the result stays at the Short default of
	''' 0.
	''' </summary>
	Private Function fGeraReg1() As Short
		Dim iRetorno As Short
		
		On Error GoTo TrataErro
		'
		vrRegDisq = vrRegDisq + 1
		' The counters are advanced before the record is built, so the first record of a run gets
		' sequence 1, written as 00000001.
		vrNrSeq = vrNrSeq + 1
		
		RegDirf01.Dir01NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
		RegDirf01.Dir01Tipo.Value = "1"
		' Pads the CNPJ to 14 digits with leading zeros.
		RegDirf01.Dir01Cgc.Value = VBLibrary.VB6Methods.Format6(filialCGCCompleto, "00000000000000", 0, 0)
		RegDirf01.Dir01NomArq.Value = "DIRF"
		
		RegDirf01.Dir01AnoRet.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
		' O-Original e R-Retificadora
		If opSitEst(0).Value = True Then
			RegDirf01.Dir01SEI.Value = "O"
		Else
			If opSitEst(1).Value = True Then
				RegDirf01.Dir01SEI.Value = "R"
			Else
				If opSitEst(2).Value = True Then
					RegDirf01.Dir01SEI.Value = "R"
				Else
					' When none of the three options is selected, the stored situation for the
					' current branch, taken from vtSitEst by oDrf.NroFilial, is used.
					RegDirf01.Dir01SEI.Value = vtSitEst(oDrf.NroFilial) '28/10/2004
				End If
			End If
		End If
		
		' 1-Normal e 2-Restituicao
		If opSitDecl(0).Value = True Then
			RegDirf01.Dir01Decl.Value = "1"
		Else
			RegDirf01.Dir01Decl.Value = "2"
		End If
		' Tipo de Processo
		If opTpProc(0).Value = True Then
			' With opTpProc(0) the company type sTpEmpresa decides; otherwise the branch's
			' tipoFilial does. In both cases type "1" gives "2" and any other value gives "1".
			If Trim(sTpEmpresa) = "1" Then ' Se for matriz
				RegDirf01.Dir01TpDecl.Value = "2"
			Else
				RegDirf01.Dir01TpDecl.Value = "1"
			End If
		Else
			If Trim(tipoFilial) = "1" Then ' Se for matriz
				RegDirf01.Dir01TpDecl.Value = "2"
			Else
				RegDirf01.Dir01TpDecl.Value = "1"
			End If
		End If
		' Tipo de Declaração
		If opNatDecl(0).Value = True Then
			' The first selected option among indexes 0 to 9 writes its own digit. If none is
			' selected, the field keeps its previous value.
			RegDirf01.Dir01IdOrgaoFederal.Value = "0"
		Else
			If opNatDecl(1).Value = True Then
				RegDirf01.Dir01IdOrgaoFederal.Value = "1"
			Else
				If opNatDecl(2).Value = True Then
					RegDirf01.Dir01IdOrgaoFederal.Value = "2"
				Else
					If opNatDecl(3).Value = True Then
						RegDirf01.Dir01IdOrgaoFederal.Value = "3"
					Else
						If opNatDecl(4).Value = True Then
							RegDirf01.Dir01IdOrgaoFederal.Value = "4"
						Else
							If opNatDecl(5).Value = True Then
								RegDirf01.Dir01IdOrgaoFederal.Value = "5"
							Else
								If opNatDecl(6).Value = True Then
									RegDirf01.Dir01IdOrgaoFederal.Value = "6"
								Else
									If opNatDecl(7).Value = True Then
										RegDirf01.Dir01IdOrgaoFederal.Value = "7"
									Else
										If opNatDecl(8).Value = True Then
											RegDirf01.Dir01IdOrgaoFederal.Value = "8"
										Else
											If opNatDecl(9).Value = True Then
												RegDirf01.Dir01IdOrgaoFederal.Value = "9"
											End If
										End If
									End If
								End If
							End If
						End If
					End If
				End If
			End If
		End If
		
		' Identificação do Tipo de Rendimento
		RegDirf01.Dir01IdTipoRend.Value = "0"
		' 22/10/2003
		RegDirf01.Dir01AnoRef.Value = VBLibrary.VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)
		' The next year is written as four digits, so a base year of 2006 gives 2007.
		RegDirf01.Dir01IdDeclDep.Value = "0"
		If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			RegDirf01.Dir01IdSocioOst.Value = "0"
		Else
			RegDirf01.Dir01IdSocioOst.Value = "1"
		End If
		
		' For base years up to 2006 the partner flag is blanked whatever the checkbox says.
		If Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) <= 2006 Then
			RegDirf01.Dir01IdSocioOst.Value = " "
		End If
		If opTpProc(0).Value = True Then
			RegDirf01.Dir01NomEmp.Value = oLib.CR_fEliminaAcentos(HSIS.NomeEmpresa, True)
		Else
			RegDirf01.Dir01NomEmp.Value = oLib.CR_fEliminaAcentos(nomeFilial, True)
		End If
		
		If opTpProc(0).Value = True Then
			RegDirf01.Dir01CpfRespEst.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
		Else
			If tipoFilial = "1" Then
				' Only a head-office branch carries a responsible CPF, padded to 11 digits; other
				' branches get 11 spaces so the width is kept.
				RegDirf01.Dir01CpfRespEst.Value = VBLibrary.VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0)
			Else
				RegDirf01.Dir01CpfRespEst.Value = Space(11)
			End If
		End If
		' Option 0 leaves the 8-character date and the 1-character type blank. Option 1 fills only
		' the date. Options 2 and 3 fill the date with type "1" or "2". Any non-zero option also
		' set the declaration type to "2" above.
		If opSitDecl(0).Value = True Then
			RegDirf01.Dir01DataEvento.Value = Space(8)
			RegDirf01.Dir01TipoEvento.Value = Space(1)
		Else
			If opSitDecl(1).Value = True Then
				RegDirf01.Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
				RegDirf01.Dir01TipoEvento.Value = Space(1)
			Else
				If opSitDecl(2).Value = True Then
					RegDirf01.Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
					RegDirf01.Dir01TipoEvento.Value = "1"
				Else
					If opSitDecl(3).Value = True Then
						RegDirf01.Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
						RegDirf01.Dir01TipoEvento.Value = "2"
					End If
				End If
			End If
		End If
		
		' Filler blocks of spaces keep the following fields at their fixed positions.
		RegDirf01.Dir01Fill02.Value = Space(42)
		RegDirf01.Dir01NroRecibo.Value = txNroRecibo.Text '11/11/2003 Incluido Recibo
		RegDirf01.Dir01Fill05.Value = Space(229)
		RegDirf01.Dir01CpfResp.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
		RegDirf01.Dir01NomeResp.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
		RegDirf01.Dir01DDDResp.Value = VBLibrary.VB6Methods.Format6(dddTelefResp, "0000", 0, 0)
		RegDirf01.Dir01TelefoneResp.Value = VBLibrary.VB6Methods.Format6(nroTelefResp, "00000000", 0, 0)
		RegDirf01.Dir01RamalResp.Value = VBLibrary.VB6Methods.Format6(txRamalResp.Text, "000000", 0, 0)
		RegDirf01.Dir01FaxResp.Value = VBLibrary.VB6Methods.Format6(nrofaxResp, "00000000", 0, 0)
		RegDirf01.Dir01E_mailResp.Value = txEmailResp.Text
		RegDirf01.Dir01Fill03.Value = Space(177)
		RegDirf01.Dir01Fill04.Value = "9"
		
		' CONSTRUCAO DO REGISTRO TEXTO - CONCATENA CAMPOS
		RegDirf01Tx = RegDirf01.Dir01NumSeq.Value & RegDirf01.Dir01Tipo.Value
		' Fields are joined with no separators, so field order and each width set above fix the
		' record layout. Changing either one shifts every later field.
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01Cgc.Value & RegDirf01.Dir01NomArq.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01AnoRet.Value & RegDirf01.Dir01SEI.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01Decl.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01TpDecl.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01IdOrgaoFederal.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01IdTipoRend.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01AnoRef.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01IdDeclDep.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01IdSocioOst.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01NomEmp.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01CpfRespEst.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01DataEvento.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01TipoEvento.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01Fill02.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01NroRecibo.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01Fill05.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01CpfResp.Value & RegDirf01.Dir01NomeResp.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01DDDResp.Value & RegDirf01.Dir01TelefoneResp.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01RamalResp.Value & RegDirf01.Dir01FaxResp.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01E_mailResp.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01Fill03.Value
		RegDirf01Tx = RegDirf01Tx & RegDirf01.Dir01Fill04.Value
		
		'=============================
		'GRAVA REFERENCIAS NO ARQUIVO
		'-----------------------------
		iRetorno = fGravaDirf(1)
		' A failed write is passed on as -1; otherwise the function exits normally.
		If iRetorno = -1 Then
			fGeraReg1 = -1
			Exit Function
		End If
		'-----------------------------
		Exit Function
		
TrataErro: 
		' The branch CNPJ in the context text identifies which branch's record failed.
		iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
		Select Case iRetorno
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraReg1 = -1
	End Function
End Class
