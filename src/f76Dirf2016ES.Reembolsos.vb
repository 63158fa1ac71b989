' Reads reimbursement amounts (event type 1) from the payroll tables, groups them by provider and
' writes one pipe-delimited record per provider through fGravaDirf. It also loads twelve monthly
' values for the dependent deduction into vtDedDep, configures the picklist for rubric groups,
' opens f76DirfEspImp, and copies the fourteen RTPA values of oDrfDet into a column of vtDirfAux
' chosen by iIdSubGrupo. These routines share form-level state (sCodEmp, tbEmpUnif, dtInicio,
' DtFinal, P_EmpRubrica, RegDirf01Tx, vtDedDep, vtDirfAux), which has to be filled before they
' run. The database routines report failure as False or -1 and close their recordset at the Saida
' label.
Partial Friend Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form
	
    '##ModelId=3A8597BF0184
	
    '##ModelId=3A8597BF0186
    '##ModelId=3A8597BF0187
	
    '##ModelId=3A8597BF018B
    '##ModelId=3A8597C000D6
	
	Private Function fBuscaReembolsos(ByVal pTpBenef As Short, ByVal pCnpjOper As String, ByVal pCpfTitular As String, ByVal pCPFBenef As String, ByVal pNomeBenef As String, ByVal pDataNasc As String) As Boolean

        ' Returns True when no row matches or every provider record was written, and False when
        ' fGravaDirf returns -1 or an error is not retried or ignored. A beneficiary is matched by
        ' pCPFBenef when it is given, otherwise by comparing the looked-up person or dependent
        ' name with pNomeBenef.
        On Error GoTo TrataErros

        Dim SqlReal As String
		Dim VlrRealizadoAnoAtual As Double, VlrRealizadoAnoAnterior As Double
		Dim nResReal, nResErro As Short
		
		Dim rsReembolsos As ADODB.Recordset
		
		Dim NomeDep As String
		Dim finNrInscrPrest As String, finNomePrest As String
		' finNrInscrPrestAnt holds the grouping key of the current row, and finNrInscrPrest holds
		' the key of the group being summed; finTpInscrPrestAnt is the first field written to the
		' record.
		Dim finNrInscrPrestAnt As String, finTpInscrPrestAnt As String
		Dim RegReemb As String
		Dim ii As Short
		
		NomeDep = ""
		finNrInscrPrest = ""
		finTpInscrPrestAnt = ""
		finNrInscrPrestAnt = ""
		finNomePrest = ""
		RegReemb = ""
		
		SqlReal = "SELECT FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest, FFDBC.finNomePrest,"
		SqlReal = SqlReal & " FFDB.finCodFornecedor, FFDB.finBenefCPFTitular, FFDB.finBenefCPF,"
		SqlReal = SqlReal & " FFDB.finBenefDataNascimento, FFDB.finCodPessoa, FFDB.finNroDependente, "
		SqlReal = SqlReal & " FFDBC.finVlrReembAnoAtu, FFDBC.finVlrReembAnoAnt"
		SqlReal = SqlReal & " FROM FICHAFINANC_HEADER FFH, PRESTADOR_BENEFICIO PRS, "
		SqlReal = SqlReal & " FICHAFINANC_DETALHE_BENEF FFDB, FICHAFINANC_DETALHE_BENEF_CORE FFDBC"
		
		' Every company literal has its single quotes doubled so that the value cannot end the SQL
		' string early.
		If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			SqlReal = SqlReal & " WHERE FFH.fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			' The OR list is wrapped in parentheses so that the AND conditions added later apply
			' to the whole set of unified companies and not only to the last one.
			For ii = 1 To UBound(tbEmpUnif)
				If ii = 1 Then
					SqlReal = SqlReal & " WHERE (FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(ii), "'", "''") & "'"
				Else
					SqlReal = SqlReal & " OR FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(ii), "'", "''") & "'"
				End If
			Next ii
			SqlReal = SqlReal & ")"
		End If
		
		SqlReal = SqlReal & " AND FFH.fihCodPessoa = FFDB.finCodPessoa"
		SqlReal = SqlReal & " AND FFH.fihDataCompet = FFDB.finDataCompet"
		SqlReal = SqlReal & " AND FFH.fihTipoFolha = FFDB.finTipoFolha"
		SqlReal = SqlReal & " AND FFH.fihTipoFolhaSecund = FFDB.finTipoFolhaSecund"
		SqlReal = SqlReal & " AND FFH.fihDtInicVigencia = FFDB.finDtInicVigencia"
		SqlReal = SqlReal & " AND FFH.fihCaracFolha = FFDB.finCaracFolha"
		
		SqlReal = SqlReal & " AND FFDB.finCodPessoa = FFDBC.finCodPessoa"
		SqlReal = SqlReal & " AND FFDB.finNroDependente = FFDBC.finNroDependente"
		SqlReal = SqlReal & " AND FFDB.finDataCompet = FFDBC.finDataCompet"
		SqlReal = SqlReal & " AND FFDB.finTipoFolha = FFDBC.finTipoFolha"
		SqlReal = SqlReal & " AND FFDB.finTipoFolhaSecund = FFDBC.finTipoFolhaSecund"
		SqlReal = SqlReal & " AND FFDB.finDtInicVigencia = FFDBC.finDtInicVigencia"
		SqlReal = SqlReal & " AND FFDB.finCaracFolha = FFDBC.finCaracFolha"
		SqlReal = SqlReal & " AND FFDB.finCodigoRubrica = FFDBC.finCodigoRubrica"
		
		' Only payments whose payment date falls inside the dtInicio–DtFinal period are read.
		SqlReal = SqlReal & " AND FFDB.finDataPagto BETWEEN " & oLib.CR_FormatData(CStr(dtInicio), HSIS.BDClasse)
		SqlReal = SqlReal & " AND " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
		
		SqlReal = SqlReal & " AND FFDB.finCodFornecedor = PRS.prsCodPrestador"
		
		SqlReal = SqlReal & " AND FFDBC.finTpEvento = 1" ' Reembolso
		
		SqlReal = SqlReal & " AND PRS.prsCGCCompleto = '" & Replace(pCnpjOper, "'", "''") & "'"
		SqlReal = SqlReal & " AND FFDB.finBenefCPFTitular = '" & Replace(pCpfTitular, "'", "''") & "'"
		If P_EmpPrest <> "000" Then
			SqlReal = SqlReal & " AND PRS.prsCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			SqlReal = SqlReal & " AND PRS.prsCodEmpresa = '" & Replace(P_EmpPrest, "'", "''") & "'"
		End If
		
		' Sorting by inscription type and number puts each provider's rows next to each other, and
		' the control break below depends on that order.
		SqlReal = SqlReal & " ORDER BY FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest asc"
		rsReembolsos = HSIS.BDConexao.Execute(SqlReal)
		' An empty result is not an error: nothing is written and the function reports success.
		If rsReembolsos.EOF Then
			fBuscaReembolsos = True
			GoTo Saida
		End If
		
		VlrRealizadoAnoAtual = 0
		VlrRealizadoAnoAnterior = 0
		finNrInscrPrestAnt = ""
		finNrInscrPrest = ""
		Do While Not rsReembolsos.EOF
			'verifica benef
			If pCPFBenef <> "" Then
				' When a CPF is given, rows for other beneficiaries of the same holder are
				' skipped.
				If pCPFBenef = rsReembolsos.Fields("finBenefCPF").Value Then
				Else
					GoTo NaoFazNada
				End If
			Else
				' Dependent number 0 is the holder, so the name comes from the person lookup; any
				' other number is resolved as a dependent of that person.
				If rsReembolsos.Fields("finNroDependente").Value = 0 Then
					NomeDep = oModObj.CR_fGetNomePessoa(rsReembolsos.Fields("finCodPessoa").Value)
				Else
					NomeDep = oModObj.CR_fGetNomeDependente(rsReembolsos.Fields("finCodPessoa").Value, rsReembolsos.Fields("finNroDependente").Value)
				End If
				
				If NomeDep = pNomeBenef Then
				Else
					' Skipped rows jump straight to MoveNext, so they neither add to the totals
					' nor trigger a group break.
					GoTo NaoFazNada
				End If
			End If
			
			' Builds the grouping key from type and number, e.g. type 1 with number "123" gives
			' "1123", and any other type gives "2000123", so the same number under different types
			' forms separate groups.
			If rsReembolsos.Fields("finTpInscrPrest").Value = 1 Then
				finNrInscrPrestAnt = "1" & rsReembolsos.Fields("finNrInscrPrest").Value
			Else
				finNrInscrPrestAnt = "2000" & rsReembolsos.Fields("finNrInscrPrest").Value
			End If
			' Control break: the key changed and a previous group exists, so that group's totals
			' are written before the current row starts a new group. The first kept row only sets
			' the key.
			If (finNrInscrPrestAnt <> finNrInscrPrest) And (finNrInscrPrest <> "") Then
				If pTpBenef = 1 Then
					RegDirf01Tx = "RTPSE|"
				Else
					RegDirf01Tx = "RDTPSE|"
				End If
				RegDirf01Tx = RegDirf01Tx & finTpInscrPrestAnt & "|"
				RegDirf01Tx = RegDirf01Tx & fElimEsp(finNomePrest) & "|"
				
				' Turns the total into 13 digits with no separator: 1234.5 formats as
				' "00000001234.50", Left 11 gives "00000001234" and Right 2 gives "50", so the
				' result is "0000000123450", whatever decimal character the locale uses.
				RegReemb = Strings.Left(Format(VlrRealizadoAnoAtual, "00000000000.00"), 11) & Strings.Right(Format(VlrRealizadoAnoAtual, "00000000000.00"), 2)
				RegReemb = fFmtVlr13x2(RegReemb)
				RegDirf01Tx = RegDirf01Tx & RegReemb & "|"
				
				RegReemb = Strings.Left(Format(VlrRealizadoAnoAnterior, "00000000000.00"), 11) & Strings.Right(Format(VlrRealizadoAnoAnterior, "00000000000.00"), 2)
				RegReemb = fFmtVlr13x2(RegReemb)
				RegDirf01Tx = RegDirf01Tx & RegReemb & "|"
				
				'Gravando registro
				nResReal = fGravaDirf(RegDirf01Tx)
				If nResReal = - 1 Then
					fBuscaReembolsos = False
					GoTo Saida
				End If
				
				' Resetting here lets the current row start the new group's totals.
				VlrRealizadoAnoAtual = 0
				VlrRealizadoAnoAnterior = 0
			End If
			
			' "" & converts a Null field into an empty string; 0 & turns a Null amount into "0"
			' before conversion.
			finTpInscrPrestAnt = "" & rsReembolsos.Fields("finNrInscrPrest").Value
			finNomePrest = "" & rsReembolsos.Fields("finNomePrest").Value
			VlrRealizadoAnoAtual = VlrRealizadoAnoAtual + oLib.CR_fFormataValor(0 & rsReembolsos.Fields("finVlrReembAnoAtu").Value)
			VlrRealizadoAnoAnterior = VlrRealizadoAnoAnterior + oLib.CR_fFormataValor(0 & rsReembolsos.Fields("finVlrReembAnoAnt").Value)
			' The current row's key becomes the group key only after the row has been added to the
			' totals.
			finNrInscrPrest = finNrInscrPrestAnt
NaoFazNada: 
			rsReembolsos.MoveNext()
		Loop 
		'Transferindo resumo dos pagamentos para o REC
		If (VlrRealizadoAnoAtual <> 0) Or (VlrRealizadoAnoAnterior <> 0) Then
			If pTpBenef = 1 Then
				RegDirf01Tx = "RTPSE|"
			Else
				RegDirf01Tx = "RDTPSE|"
			End If
			
			RegDirf01Tx = RegDirf01Tx & finTpInscrPrestAnt & "|"
			RegDirf01Tx = RegDirf01Tx & fElimEsp(finNomePrest) & "|"
			
			RegReemb = Strings.Left(Format(VlrRealizadoAnoAtual, "00000000000.00"), 11) & Strings.Right(Format(VlrRealizadoAnoAtual, "00000000000.00"), 2)
			RegReemb = fFmtVlr13x2(RegReemb)
			RegDirf01Tx = RegDirf01Tx & RegReemb & "|"
			
			RegReemb = Strings.Left(Format(VlrRealizadoAnoAnterior, "00000000000.00"), 11) & Strings.Right(Format(VlrRealizadoAnoAnterior, "00000000000.00"), 2)
			RegReemb = fFmtVlr13x2(RegReemb)
			RegDirf01Tx = RegDirf01Tx & RegReemb & "|"
			
			'Gravando registro
			nResReal = fGravaDirf(RegDirf01Tx)
			If nResReal = - 1 Then
				fBuscaReembolsos = False
				GoTo Saida
			End If
		End If
		fBuscaReembolsos = True
		
Saida: 
		' Reached on success, on failure and through Resume Saida, so the recordset is closed on
		' every exit path.
		If Not (rsReembolsos Is Nothing) Then
			rsReembolsos.Close()
		End If
		rsReembolsos = Nothing
		Exit Function
TrataErros: 
		
		nResErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Reembolsos")
		Select Case nResErro
			' Retry re-runs the statement that failed, Ignore continues after it, and any other
			' answer returns False through the cleanup.
			Case vbRetry
				Resume
			Case vbIgnore
				Resume Next
		End Select
		fBuscaReembolsos = False
		Resume Saida
	End Function
	
	''' <summary>
	''' Sets the connection and simple type for every index, but only index 4 gets a title, fields
	''' and a query (groups of P_EmpRubrica); PL1.Ativa() is called for any index.
	''' </summary>
	Private Sub cmdPLst_Click(ByRef Index As Short)
		
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		
		'Setando Parâmetros INICIAIS para o Picklist
		PL1.DBClasse = HSIS.BDClasse
		PL1.DBConexao = HSIS.BDConexao
		PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLSimples
		PL1.Indice = (Index)
		
		Select Case Index
			Case 4
				PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLSimples
				PL1.Titulo = "Grupos de Rubricas"
				PL1.Campo1 = "grpCodGrupo"
				PL1.Campo2 = "grpDenominacao"
				PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
				PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
				
		End Select
		PL1.Ativa()
	End Sub
	
	Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		' FormChamador is set before Show so the opened form already has it; Show(0) opens it
		' without blocking this form.
		f76DirfEspImp.FormChamador = 1
		f76DirfEspImp.Show(0)
		Me.Refresh()
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	''' <summary>
	''' Returns 0 when all twelve months of vtDedDep have a nonzero value, and -1 when a month is
	''' still zero (after showing message 294) or after an error.
	''' </summary>
	Private Function fCargaDedDep() As Object
		
		Dim SqlN As String
		Dim tbRubFixAux As ADODB.Recordset
		Dim nRes As Short
		Dim iIniMes, iMes, i As Short
		
		On Error GoTo TrataErros
		
		'Inicialização
		SqlN = ""
		' ReDim gives indexes 0 to 12; only 1 to 12 are used, one per month.
		ReDim vtDedDep(12)
		
		
		For i = 1 To 12
			vtDedDep(i) = 0
		Next 
		
		'==>> Buscando valores da rubrica Deducao por Dependente nas RUBRICA_FIXA
		SqlN = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
		SqlN = SqlN & " AND rfxCodigoRubrica=051"
		SqlN = SqlN & " AND rfxDtInicioVigencia<=" & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
		SqlN = SqlN & " AND rfxHabilitado='1'"
		' Newest validity first, so the first row that reaches a month fixes its value and older
		' rows can only fill months still left at zero.
		SqlN = SqlN & " ORDER BY rfxDtInicioVigencia DESC"
		tbRubFixAux = HSIS.BDConexao.Execute(SqlN)
		
		If Not tbRubFixAux.EOF Then
			While Not tbRubFixAux.EOF
				'Criterio para saber qual o mes inicial para os valores
				If VBLibrary.VB6Methods.Format6(tbRubFixAux.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
					iIniMes = 1
				Else
					iIniMes = Month(tbRubFixAux.Fields("rfxDtInicioVigencia").Value)
				End If
				' Example: the newest row starts in June with 200 and fills months 6–12; an older
				' row starting before dtInicio with 150 then fills only months 1–5. A zero
				' rfxValor leaves a month open for an older row.
				For iMes = 12 To iIniMes Step - 1
					'Pegando apenas o valor mais recente para esse mes
					If vtDedDep(iMes) = 0 Then
						vtDedDep(iMes) = oLib.CR_fFormataValor(tbRubFixAux.Fields("rfxValor").Value)
					End If
				Next iMes
				tbRubFixAux.MoveNext()
				' Yields to the UI between rows.
				VBLibrary.VB6Methods.DoEvents6()
			End While
		End If
		
		'Verificando se as variaveis dos valores estão preenchidas
		fCargaDedDep = 0
		' Any month still at zero means no valid row covered it, so the load is rejected at the
		' first gap.
		For i = 1 To 12
			If vtDedDep(i) = 0 Then
				nRes = oErr.CR_Msg(294, 64, "Crítica")
				fCargaDedDep = - 1
				Exit For
			End If
		Next 
		
		
Saida: 
		If Not (tbRubFixAux Is Nothing) Then
			tbRubFixAux.Close()
		End If
		tbRubFixAux = Nothing
		Exit Function
TrataErros: 
		
		nRes = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Dedução por Dependente")
		Select Case nRes
			Case vbRetry
				Resume
			Case vbIgnore
				Resume Next
		End Select
		fCargaDedDep = - 1
		Resume Saida
	End Function
	
	''' <summary>
	''' Copies RTPA01–RTPA14 into rows 1–14 of vtDirfAux. The column is 130 + 3 × iIdSubGrupo, e.g.
	''' 1 gives 133 and 10 gives 160; any value outside 1 to 10 changes nothing.
	''' </summary>
	Private Sub sMoveDepPaPLRAux()
		
		Select Case iIdSubGrupo
			Case 1
				vtDirfAux(1, 133) = oDrfDet.RTPA01
				vtDirfAux(2, 133) = oDrfDet.RTPA02
				vtDirfAux(3, 133) = oDrfDet.RTPA03
				vtDirfAux(4, 133) = oDrfDet.RTPA04
				vtDirfAux(5, 133) = oDrfDet.RTPA05
				vtDirfAux(6, 133) = oDrfDet.RTPA06
				vtDirfAux(7, 133) = oDrfDet.RTPA07
				vtDirfAux(8, 133) = oDrfDet.RTPA08
				vtDirfAux(9, 133) = oDrfDet.RTPA09
				vtDirfAux(10, 133) = oDrfDet.RTPA10
				vtDirfAux(11, 133) = oDrfDet.RTPA11
				vtDirfAux(12, 133) = oDrfDet.RTPA12
				vtDirfAux(13, 133) = oDrfDet.RTPA13
				vtDirfAux(14, 133) = oDrfDet.RTPA14
			Case 2
				vtDirfAux(1, 136) = oDrfDet.RTPA01
				vtDirfAux(2, 136) = oDrfDet.RTPA02
				vtDirfAux(3, 136) = oDrfDet.RTPA03
				vtDirfAux(4, 136) = oDrfDet.RTPA04
				vtDirfAux(5, 136) = oDrfDet.RTPA05
				vtDirfAux(6, 136) = oDrfDet.RTPA06
				vtDirfAux(7, 136) = oDrfDet.RTPA07
				vtDirfAux(8, 136) = oDrfDet.RTPA08
				vtDirfAux(9, 136) = oDrfDet.RTPA09
				vtDirfAux(10, 136) = oDrfDet.RTPA10
				vtDirfAux(11, 136) = oDrfDet.RTPA11
				vtDirfAux(12, 136) = oDrfDet.RTPA12
				vtDirfAux(13, 136) = oDrfDet.RTPA13
				vtDirfAux(14, 136) = oDrfDet.RTPA14
			Case 3
				vtDirfAux(1, 139) = oDrfDet.RTPA01
				vtDirfAux(2, 139) = oDrfDet.RTPA02
				vtDirfAux(3, 139) = oDrfDet.RTPA03
				vtDirfAux(4, 139) = oDrfDet.RTPA04
				vtDirfAux(5, 139) = oDrfDet.RTPA05
				vtDirfAux(6, 139) = oDrfDet.RTPA06
				vtDirfAux(7, 139) = oDrfDet.RTPA07
				vtDirfAux(8, 139) = oDrfDet.RTPA08
				vtDirfAux(9, 139) = oDrfDet.RTPA09
				vtDirfAux(10, 139) = oDrfDet.RTPA10
				vtDirfAux(11, 139) = oDrfDet.RTPA11
				vtDirfAux(12, 139) = oDrfDet.RTPA12
				vtDirfAux(13, 139) = oDrfDet.RTPA13
				vtDirfAux(14, 139) = oDrfDet.RTPA14
			Case 4
				vtDirfAux(1, 142) = oDrfDet.RTPA01
				vtDirfAux(2, 142) = oDrfDet.RTPA02
				vtDirfAux(3, 142) = oDrfDet.RTPA03
				vtDirfAux(4, 142) = oDrfDet.RTPA04
				vtDirfAux(5, 142) = oDrfDet.RTPA05
				vtDirfAux(6, 142) = oDrfDet.RTPA06
				vtDirfAux(7, 142) = oDrfDet.RTPA07
				vtDirfAux(8, 142) = oDrfDet.RTPA08
				vtDirfAux(9, 142) = oDrfDet.RTPA09
				vtDirfAux(10, 142) = oDrfDet.RTPA10
				vtDirfAux(11, 142) = oDrfDet.RTPA11
				vtDirfAux(12, 142) = oDrfDet.RTPA12
				vtDirfAux(13, 142) = oDrfDet.RTPA13
				vtDirfAux(14, 142) = oDrfDet.RTPA14
			Case 5
				vtDirfAux(1, 145) = oDrfDet.RTPA01
				vtDirfAux(2, 145) = oDrfDet.RTPA02
				vtDirfAux(3, 145) = oDrfDet.RTPA03
				vtDirfAux(4, 145) = oDrfDet.RTPA04
				vtDirfAux(5, 145) = oDrfDet.RTPA05
				vtDirfAux(6, 145) = oDrfDet.RTPA06
				vtDirfAux(7, 145) = oDrfDet.RTPA07
				vtDirfAux(8, 145) = oDrfDet.RTPA08
				vtDirfAux(9, 145) = oDrfDet.RTPA09
				vtDirfAux(10, 145) = oDrfDet.RTPA10
				vtDirfAux(11, 145) = oDrfDet.RTPA11
				vtDirfAux(12, 145) = oDrfDet.RTPA12
				vtDirfAux(13, 145) = oDrfDet.RTPA13
				vtDirfAux(14, 145) = oDrfDet.RTPA14
			Case 6
				vtDirfAux(1, 148) = oDrfDet.RTPA01
				vtDirfAux(2, 148) = oDrfDet.RTPA02
				vtDirfAux(3, 148) = oDrfDet.RTPA03
				vtDirfAux(4, 148) = oDrfDet.RTPA04
				vtDirfAux(5, 148) = oDrfDet.RTPA05
				vtDirfAux(6, 148) = oDrfDet.RTPA06
				vtDirfAux(7, 148) = oDrfDet.RTPA07
				vtDirfAux(8, 148) = oDrfDet.RTPA08
				vtDirfAux(9, 148) = oDrfDet.RTPA09
				vtDirfAux(10, 148) = oDrfDet.RTPA10
				vtDirfAux(11, 148) = oDrfDet.RTPA11
				vtDirfAux(12, 148) = oDrfDet.RTPA12
				vtDirfAux(13, 148) = oDrfDet.RTPA13
				vtDirfAux(14, 148) = oDrfDet.RTPA14
			Case 7
				vtDirfAux(1, 151) = oDrfDet.RTPA01
				vtDirfAux(2, 151) = oDrfDet.RTPA02
				vtDirfAux(3, 151) = oDrfDet.RTPA03
				vtDirfAux(4, 151) = oDrfDet.RTPA04
				vtDirfAux(5, 151) = oDrfDet.RTPA05
				vtDirfAux(6, 151) = oDrfDet.RTPA06
				vtDirfAux(7, 151) = oDrfDet.RTPA07
				vtDirfAux(8, 151) = oDrfDet.RTPA08
				vtDirfAux(9, 151) = oDrfDet.RTPA09
				vtDirfAux(10, 151) = oDrfDet.RTPA10
				vtDirfAux(11, 151) = oDrfDet.RTPA11
				vtDirfAux(12, 151) = oDrfDet.RTPA12
				vtDirfAux(13, 151) = oDrfDet.RTPA13
				vtDirfAux(14, 151) = oDrfDet.RTPA14
			Case 8
				vtDirfAux(1, 154) = oDrfDet.RTPA01
				vtDirfAux(2, 154) = oDrfDet.RTPA02
				vtDirfAux(3, 154) = oDrfDet.RTPA03
				vtDirfAux(4, 154) = oDrfDet.RTPA04
				vtDirfAux(5, 154) = oDrfDet.RTPA05
				vtDirfAux(6, 154) = oDrfDet.RTPA06
				vtDirfAux(7, 154) = oDrfDet.RTPA07
				vtDirfAux(8, 154) = oDrfDet.RTPA08
				vtDirfAux(9, 154) = oDrfDet.RTPA09
				vtDirfAux(10, 154) = oDrfDet.RTPA10
				vtDirfAux(11, 154) = oDrfDet.RTPA11
				vtDirfAux(12, 154) = oDrfDet.RTPA12
				vtDirfAux(13, 154) = oDrfDet.RTPA13
				vtDirfAux(14, 154) = oDrfDet.RTPA14
			Case 9
				vtDirfAux(1, 157) = oDrfDet.RTPA01
				vtDirfAux(2, 157) = oDrfDet.RTPA02
				vtDirfAux(3, 157) = oDrfDet.RTPA03
				vtDirfAux(4, 157) = oDrfDet.RTPA04
				vtDirfAux(5, 157) = oDrfDet.RTPA05
				vtDirfAux(6, 157) = oDrfDet.RTPA06
				vtDirfAux(7, 157) = oDrfDet.RTPA07
				vtDirfAux(8, 157) = oDrfDet.RTPA08
				vtDirfAux(9, 157) = oDrfDet.RTPA09
				vtDirfAux(10, 157) = oDrfDet.RTPA10
				vtDirfAux(11, 157) = oDrfDet.RTPA11
				vtDirfAux(12, 157) = oDrfDet.RTPA12
				vtDirfAux(13, 157) = oDrfDet.RTPA13
				vtDirfAux(14, 157) = oDrfDet.RTPA14
			Case 10
				vtDirfAux(1, 160) = oDrfDet.RTPA01
				vtDirfAux(2, 160) = oDrfDet.RTPA02
				vtDirfAux(3, 160) = oDrfDet.RTPA03
				vtDirfAux(4, 160) = oDrfDet.RTPA04
				vtDirfAux(5, 160) = oDrfDet.RTPA05
				vtDirfAux(6, 160) = oDrfDet.RTPA06
				vtDirfAux(7, 160) = oDrfDet.RTPA07
				vtDirfAux(8, 160) = oDrfDet.RTPA08
				vtDirfAux(9, 160) = oDrfDet.RTPA09
				vtDirfAux(10, 160) = oDrfDet.RTPA10
				vtDirfAux(11, 160) = oDrfDet.RTPA11
				vtDirfAux(12, 160) = oDrfDet.RTPA12
				vtDirfAux(13, 160) = oDrfDet.RTPA13
				vtDirfAux(14, 160) = oDrfDet.RTPA14
		End Select
	End Sub
End Class
