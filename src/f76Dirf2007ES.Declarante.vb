' Opens a group pick list, opens a separate report form, loads the monthly dependant deduction
' table and builds the type-1 header line of the DIRF file. fCargaDedDep fills the shared array
' vtDedDep for months 1 to 12 from rubric 051 and returns -1 if any month is left empty. fGeraReg1
' reads the form's options and text boxes, fills the fields of RegDirf01, joins them into
' RegDirf01Tx and passes it to fGravaDirf(1). It also advances the shared counters vrRegDisq and
' vrNrSeq, so each call uses one sequence number. Both functions return 0 on success and -1 on
' failure, and errors go through oErr.CR_TrataErros.
Option Explicit On
Partial Friend Class f76Dirf2007ES
	Inherits VBLibrary.VB6Form
	
	
	' ---- Strings
	
	
	' ---- mudados on running
	
	
	' ---- tabelas
	
	
	Private Sub cmdPLst_Click(ByRef Index As Short)
		
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		
		' Connection, type and index are set for every button index, but only index 4 is given a
		' title, columns and query here.
		With PL1
			.DBClasse = CR77LibLogin.HSIS.BDClasse
			.DBConexao = CR77LibLogin.HSIS.BDConexao
			.Tipo = CRPLst80.crEnumTipoPickList.crpl_Tradicional
			.Indice = Index
			Select Case Index
				Case 4 ' ---- Grupo de Rubrica
					
					.Tipo = CRPLst80.crEnumTipoPickList.crpl_Tradicional
					.Titulo = "Grupos de Rubricas"
					.Campo1 = "grpCodGrupo"
					.Campo2 = "grpDenominacao"
					' Single quotes in the company code are doubled so it can sit inside the
					' quoted SQL literal. The list shows only that company's groups, sorted by
					' code.
					.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
					.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
					
			End Select
			.Ativa()
			
		End With
		
	End Sub
	
	
	Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
		
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		
		
		' Shown with style 0, so the report form opens modeless and this handler goes straight on
		' to refresh and restore the pointer.
		f76DirfEspImp.Show(0, Nothing)
		
		Refresh()
		
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
		
	End Sub
	
	Private Function fCargaDedDep() As Object
		
		' ---  Em 2002, o valor da Dedução por Dedep. no final de Ano alterou-se
		Dim sSql As String
		Dim MRdoDedDep As ADODB.Recordset
		Dim lMes As Short
		Dim i As Short
		
		On Error GoTo Trata_Erro
		
		
		' vtDedDep is rebuilt with bounds 0 to 12. Only indexes 1 to 12 (months) are used, and 0
		' marks a month that is not yet filled.
		ReDim vtDedDep(12)
		
		For i = 1 To 12
			vtDedDep(i) = 0
		Next 
		
		' Selects enabled rows for rubric 051 of the company that are already in force by DtFinal,
		' newest first. The order matters because in the loop below the first row to reach a month
		' keeps it.
		sSql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
		sSql = sSql & " AND rfxCodigoRubrica=051"
		sSql = sSql & " AND rfxDtInicioVigencia<=" & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		sSql = sSql & " AND rfxHabilitado='1'"
		sSql = sSql & " ORDER BY rfxDtInicioVigencia DESC"
		
		MRdoDedDep = HSIS.BDConexao.Execute(sSql)
		
		If Not MRdoDedDep.EOF Then
			Do While MRdoDedDep.EOF = False
				' Dates are compared as yyyy/mm/dd strings so text order matches calendar order. A
				' value that took effect before dtInicio covers the year from January; otherwise
				' it starts at its own month.
				If VBLibrary.VB6Methods.Format6(MRdoDedDep("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
					lMes = 1
				Else
					lMes = Month(CDate(MRdoDedDep("rfxDtInicioVigencia").Value))
				End If
				' Walking from December down and filling only empty slots lets a newer value keep
				' its months while older rows fill the earlier ones. Example: an April row fills 4
				' to 12, then an older row dated before dtInicio fills 1 to 3. A fetched value of
				' 0 leaves the slot open for older rows.
				For i = 12 To lMes Step -1
					If vtDedDep(i) = 0 Then
						vtDedDep(i) = oLib.CR_fFormataValor(MRdoDedDep("rfxValor").Value)
					End If
				Next 
				MRdoDedDep.MoveNext()
				VBLibrary.VB6Methods.DoEvents6()
			Loop 
		End If
		
		' Success requires every month to hold a non-zero value; at the first gap, message 294 is
		' shown and the result is -1.
		fCargaDedDep = 0
		For i = 1 To 12
			If vtDedDep(i) = 0 Then
				Call oErr.CR_Msg(294, 64, "Crítica")
				fCargaDedDep = -1
				Exit For
			End If
		Next 
		
		
		'FECHA O RECORDSET
Fecha_Rst: 
		' Reached both after the normal path and from the error handler, so the recordset is
		' closed on either exit.
		If Not MRdoDedDep Is Nothing Then
			MRdoDedDep.Close()
		End If
		MRdoDedDep = Nothing
		
		Exit Function
		
Trata_Erro: 
		
		Dim lMsg As Short
		' The handler's answer picks the recovery: 4 retries the failing statement, 5 skips it,
		' and anything else returns -1 after closing the recordset.
		lMsg = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Dedução por Dependente")
		Select Case lMsg
			Case 4
				Resume 
			Case 5
				Resume Next
				
		End Select
		fCargaDedDep = -1
		Resume Fecha_Rst
		
	End Function
	
	
	Private Function fGeraReg1() As Short
		
		Dim lRtn As Short
		
		On Error GoTo Trata_Erro
		
		' Both counters are shared across the generation run. This header takes the next sequence
		' number, written as 8 digits, e.g. 1 becomes 00000001.
		vrRegDisq = vrRegDisq + 1
		vrNrSeq = vrNrSeq + 1
		
		RegDirf01.Dir01NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
		RegDirf01.Dir01Tipo.Value = "1"
		RegDirf01.Dir01Cgc.Value = VBLibrary.VB6Methods.Format6(filialCGCCompleto, "00000000000000", 0, 0)
		RegDirf01.Dir01NomArq.Value = "DIRF"
		
		RegDirf01.Dir01AnoRet.Value = CRLib80.CRBiblioteca.GetTextBoxValue((txeAnoRef))
		
		' Options 1 and 2 both give R. With none of 0 to 2 chosen, the value comes from vtSitEst
		' for the current branch oDrf.NroFilial.
		If opSitEst(0).Value = True Then
			RegDirf01.Dir01SEI.Value = "O"
		ElseIf opSitEst(1).Value = True Then
			RegDirf01.Dir01SEI.Value = "R"
		ElseIf opSitEst(2).Value = True Then
			RegDirf01.Dir01SEI.Value = "R"
		Else
			RegDirf01.Dir01SEI.Value = vtSitEst(oDrf.NroFilial)
		End If
		
		If opSitDecl(0).Value = True Then
			RegDirf01.Dir01Decl.Value = "1"
		Else
			RegDirf01.Dir01Decl.Value = "2"
		End If
		
		' In a company run the flag comes from sTpEmpresa, otherwise from the branch's tipoFilial.
		' In both cases a value of 1 maps to 2 and anything else maps to 1.
		If opTpProc(0).Value = True Then ' Empresa
			If Trim(sTpEmpresa) = "1" Then
				RegDirf01.Dir01TpDecl.Value = "2"
			Else
				RegDirf01.Dir01TpDecl.Value = "1"
			End If
		Else
			If Trim(tipoFilial) = "1" Then ' Interno
				RegDirf01.Dir01TpDecl.Value = "2"
			Else
				RegDirf01.Dir01TpDecl.Value = "1"
			End If
		End If
		
		' The field holds the index of the selected nature option, 0 to 9; if none is selected, it
		' is not assigned here.
		If opNatDecl(0).Value = True Then
			RegDirf01.Dir01IdOrgaoFederal.Value = "0"
		ElseIf opNatDecl(1).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "1"
		ElseIf opNatDecl(2).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "2"
		ElseIf opNatDecl(3).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "3"
		ElseIf opNatDecl(4).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "4"
		ElseIf opNatDecl(5).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "5"
		ElseIf opNatDecl(6).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "6"
		ElseIf opNatDecl(7).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "7"
		ElseIf opNatDecl(8).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "8"
		ElseIf opNatDecl(9).Value = True Then 
			RegDirf01.Dir01IdOrgaoFederal.Value = "9"
		End If
		
		' rendimentos com exigibilidade suspensa
		If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			RegDirf01.Dir01IdTipoRend.Value = "0"
		Else
			RegDirf01.Dir01IdTipoRend.Value = "1"
		End If
		
		' The second year field is the typed year plus one, padded to four digits, e.g. 2007 gives
		' 2008.
		RegDirf01.Dir01AnoRef.Value = VBLibrary.VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue((txeAnoRef))) + 1), "0000", 0, 0)
		
		'Exceção para declaração de Dependente
		RegDirf01.Dir01IdDeclDep.Value = "0"
		
		' Identificação de Sócio Ostensivo
		If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			RegDirf01.Dir01IdSocioOst.Value = "0"
		Else
			RegDirf01.Dir01IdSocioOst.Value = "1"
		End If
		
		If opTpProc(0).Value = True Then ' Empresa
			RegDirf01.Dir01NomEmp.Value = oLib.CR_fEliminaAcentos(HSIS.NomeEmpresa, True)
		Else
			RegDirf01.Dir01NomEmp.Value = oLib.CR_fEliminaAcentos(nomeFilial, True)
		End If
		
		' CPF do responsável pelo preenchimento das informações na declaração (DIRF)
		If opTpProc(0).Value = True Then
			RegDirf01.Dir01CpfRespEst.Value = CRLib80.CRBiblioteca.GetTextBoxValue((txeCpfRespEst))
		ElseIf tipoFilial = "1" Then ' Interno
			RegDirf01.Dir01CpfRespEst.Value = VBLibrary.VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0)
		Else
			RegDirf01.Dir01CpfRespEst.Value = Space(11)
		End If
		
		' Option 0 leaves date and event type blank. Options 1 to 3 take the typed date, with
		' event type blank, 1 or 2 respectively.
		If opSitDecl(0).Value = True Then
			RegDirf01.Dir01DataEvento.Value = Space(8)
			RegDirf01.Dir01TipoEvento.Value = Space(1)
		ElseIf opSitDecl(1).Value = True Then 
			RegDirf01.Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue((txeDataEvento))
			RegDirf01.Dir01TipoEvento.Value = Space(1)
		ElseIf opSitDecl(2).Value = True Then 
			RegDirf01.Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue((txeDataEvento))
			RegDirf01.Dir01TipoEvento.Value = "1"
		ElseIf opSitDecl(3).Value = True Then 
			RegDirf01.Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue((txeDataEvento))
			RegDirf01.Dir01TipoEvento.Value = "2"
		End If
		' Fixed blank fillers keep later fields at their positions in the line.
		RegDirf01.Dir01Fill02.Value = Space(42)
		
		RegDirf01.Dir01NroRecibo.Value = txNroRecibo.Text

		RegDirf01.Dir01Fill05.Value = Space(229)
		
		RegDirf01.Dir01CpfResp.Value = CRLib80.CRBiblioteca.GetTextBoxValue((txeCPF))
		
		RegDirf01.Dir01NomeResp.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
		
		' Contact numbers are zero-padded to fixed widths: area code 4, phone 8, extension 6, fax
		' 8.
		RegDirf01.Dir01DDDResp.Value = VBLibrary.VB6Methods.Format6(dddTelefResp, "0000", 0, 0)
		RegDirf01.Dir01TelefoneResp.Value = VBLibrary.VB6Methods.Format6(nroTelefResp, "00000000", 0, 0)
		RegDirf01.Dir01RamalResp.Value = VBLibrary.VB6Methods.Format6(txRamalResp.Text, "000000", 0, 0)
		RegDirf01.Dir01FaxResp.Value = VBLibrary.VB6Methods.Format6(nrofaxResp, "00000000", 0, 0)
		RegDirf01.Dir01E_mailResp.Value = txEmailResp.Text
		
		RegDirf01.Dir01Fill03.Value = Space(177)
		RegDirf01.Dir01Fill04.Value = "9"
		
		' Monta Reg Linha como String
		RegDirf01Tx = RegDirf01.Dir01NumSeq.Value & RegDirf01.Dir01Tipo.Value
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
		
		' Escreve a linha
		lRtn = fGravaDirf(1)
		If lRtn = -1 Then
			fGeraReg1 = -1
			Exit Function
		End If
		
		Return 0
Trata_Erro:

		' Uses the same recovery scheme as fCargaDedDep: 4 retries, 5 continues with the next
		' statement, and any other answer returns -1.
		Dim lMsg As Short = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
		Select Case lMsg
			Case 4
				Resume
			Case 5
				Resume Next

		End Select
		Return -1
	End Function
End Class
