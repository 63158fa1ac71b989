' Builds pipe-delimited records for Block 0 (0100, 0990) and Block K (K001, K150, K200, K990) and
' saves each one through the shared oMan object, keyed by company, record type and the running
' sequence number vrNrSeq. Every generator increments vrNrSeq before saving and, after a
' successful save, adds to its own record counter and to a block counter (TtRegBl0 or TtRegBlK).
' The closing records 0990 and K990 write those block counters, so they must be called after every
' other record of their block. Each function returns 0 on success and -1 when Salva reports a
' nonzero Retorno or the error handler does not resume.
Imports VBLibrary
Imports CR77Bin.CR77Lib
Imports CR77Bin.CR77LibLogin

Partial Friend Class fManadArqMg1002
	Inherits VBLibrary.VB6Form
	'=========================================================================
	' Módulo.....: frmManadArq.frm
	' Descrição..: Rotinas de geração de dados para o MANAD - Arquivo Digital
	'=========================================================================

	'------------------------------------------------------------
	' Variáveis utilizadas em todo o módulo
	'------------------------------------------------------------

	'Variáveis do cadastro de Layouts

	'Variáveis especificas desta rotina

	Private Function fGeraRegK150() As Short
		'------
		' Registro K150

		On Error GoTo Trata_erro

		Dim vrRet As Short
		Dim i, vrNroEmp As Short
		Dim dset As ADODB.Recordset

		' Reads every rubric of company P_EmpRubrica, with single quotes doubled so the value
		' cannot end the SQL literal early; ordering by rubric code fixes the order in which lines
		' and sequence numbers are produced.
		Sql = "SELECT * FROM RUBRICA" & " WHERE rubCodEmpresa = '" & Replace(P_EmpRubrica, "'", "''") & "'"
		Sql = Sql & " ORDER BY rubCodigoRubrica"

		dset = HSIS.BDConexao.Execute(Sql)

		' Picks how COD_RUBRICA is suffixed: the checkboxes are tested in the order MDO, CodReceb,
		' TpPessoa, and only the first checked one applies; with none checked, the bare rubric
		' code is written.
		If chkRubricaMDO.Value = VBRUN.CheckBoxConstants.vbChecked Then

			Do While Not dset.EOF
				' vtRubGer is indexed by the numeric rubric code, and only rubrics flagged 1 are
				' written; a code that is not numeric or falls outside the array raises an error
				' that goes to Trata_erro.
				If vtRubGer(CInt(dset.Fields("rubCodigoRubrica").Value)) = 1 Then
					' Both loops start at index 1, so element 0 of vtCNPJ and vtTpMDO is never
					' written; with 2 CNPJs and 3 MDO types, each selected rubric yields 6 K150
					' lines and raises vrNrSeq by 6.
					For vrNroEmp = 1 To VB6ArrayMethods.UBound6(vtCNPJ, 1)
						For i = 1 To VB6ArrayMethods.UBound6(vtTpMDO, 1)
							vrNrSeq = vrNrSeq + 1
							RegK150.REG.Value = "K150"
							RegK150.CNPJCEI = vtCNPJ(vrNroEmp)
							' Date becomes DDMMYYYY from the start-date field, e.g. day 5 and
							' month 3 give "0503" followed by the four-digit year; a text CDate
							' cannot parse raises an error handled by Trata_erro.
							RegK150.DT_ATUALIZ.Value = VB6Methods.Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
							' The suffix is appended straight after the rubric code with no
							' separator, so rubric 12 with suffix "X" gives "12X".
							RegK150.COD_RUBRICA = dset.Fields("rubCodigoRubrica").Value & vtTpMDO(i)
							RegK150.DESC_RUBRICA = Trim(dset.Fields("rubDenominacao").Value)


							' Fields in order REG, CNPJCEI, DT_ATUALIZ, COD_RUBRICA, DESC_RUBRICA,
							' joined by "|" with no leading or trailing pipe.
							RegK150x = RegK150.REG.Value & "|" & RegK150.CNPJCEI & "|" & RegK150.DT_ATUALIZ.Value & "|" & RegK150.COD_RUBRICA & "|" & RegK150.DESC_RUBRICA

							'            Registra o Regstro no Arquivo Texto
							With oMan
								' Every Block K save in this class uses ChaveAux4 "3", while Block
								' 0 saves use "0"; the sequence number keeps each line of the same
								' main key distinct.
								.CodEmpresa = HSIS.CodEmpresa
								.ChavePrincipal = "K150"
								.NroSequencia = vrNrSeq
								.ChaveAux1 = "1"
								.ChaveAux2 = "1"
								.ChaveAux3 = "1"
								.ChaveAux4 = "3"
								.RegParte1 = RegK150x
								.Salva(1)
								If .Retorno <> 0 Then
									' Closed here because the early exit skips the normal cleanup
									' at the end of the function.
									If Not dset Is Nothing Then dset.Close()
									fGeraRegK150 = -1
									Exit Function
								End If
							End With


							' These counters are only raised after a successful save, so K990
							' later reports only lines actually stored.
							TtRegK150 = TtRegK150 + 1
							TtRegBlK = TtRegBlK + 1
						Next
					Next
				End If

				' MoveNext sits outside the flag test so unselected rubrics still advance the
				' cursor; without it the loop would never end.
				dset.MoveNext()
			Loop

		Else
			' Same loop as the MDO branch, but suffixes come from vtTpCodReceb.
			If chkRubricaCodReceb.Value = VBRUN.CheckBoxConstants.vbChecked Then

				Do While Not dset.EOF
					If vtRubGer(CInt(dset.Fields("rubCodigoRubrica").Value)) = 1 Then
						For vrNroEmp = 1 To VB6ArrayMethods.UBound6(vtCNPJ, 1)
							For i = 1 To VB6ArrayMethods.UBound6(vtTpCodReceb, 1)
								vrNrSeq = vrNrSeq + 1
								RegK150.REG.Value = "K150"
								RegK150.CNPJCEI = vtCNPJ(vrNroEmp)
								RegK150.DT_ATUALIZ.Value = VB6Methods.Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
								RegK150.COD_RUBRICA = dset.Fields("rubCodigoRubrica").Value & vtTpCodReceb(i)
								RegK150.DESC_RUBRICA = Trim(dset.Fields("rubDenominacao").Value)


								RegK150x = RegK150.REG.Value & "|" & RegK150.CNPJCEI & "|" & RegK150.DT_ATUALIZ.Value & "|" & RegK150.COD_RUBRICA & "|" & RegK150.DESC_RUBRICA

								'            Registra o Regstro no Arquivo Texto
								With oMan
									.CodEmpresa = HSIS.CodEmpresa
									.ChavePrincipal = "K150"
									.NroSequencia = vrNrSeq
									.ChaveAux1 = "1"
									.ChaveAux2 = "1"
									.ChaveAux3 = "1"
									.ChaveAux4 = "3"
									.RegParte1 = RegK150x
									.Salva(1)
									If .Retorno <> 0 Then
										If Not dset Is Nothing Then dset.Close()
										fGeraRegK150 = -1
										Exit Function
									End If
								End With

								TtRegK150 = TtRegK150 + 1
								TtRegBlK = TtRegBlK + 1
							Next
						Next
					End If
					dset.MoveNext()
				Loop


			Else
				' Same loop again, with suffixes from vtTpPessoa.
				If chkRubricaTpPessoa.Value = VBRUN.CheckBoxConstants.vbChecked Then

					Do While Not dset.EOF
						If vtRubGer(CInt(dset.Fields("rubCodigoRubrica").Value)) = 1 Then
							For vrNroEmp = 1 To VB6ArrayMethods.UBound6(vtCNPJ, 1)
								For i = 1 To VB6ArrayMethods.UBound6(vtTpPessoa, 1)
									vrNrSeq = vrNrSeq + 1
									RegK150.REG.Value = "K150"
									RegK150.CNPJCEI = vtCNPJ(vrNroEmp)
									RegK150.DT_ATUALIZ.Value = VB6Methods.Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
									RegK150.COD_RUBRICA = dset.Fields("rubCodigoRubrica").Value & vtTpPessoa(i)
									RegK150.DESC_RUBRICA = Trim(dset.Fields("rubDenominacao").Value)


									RegK150x = RegK150.REG.Value & "|" & RegK150.CNPJCEI & "|" & RegK150.DT_ATUALIZ.Value & "|" & RegK150.COD_RUBRICA & "|" & RegK150.DESC_RUBRICA

									'            Registra o Regstro no Arquivo Texto
									With oMan
										.CodEmpresa = HSIS.CodEmpresa
										.ChavePrincipal = "K150"
										.NroSequencia = vrNrSeq
										.ChaveAux1 = "1"
										.ChaveAux2 = "1"
										.ChaveAux3 = "1"
										.ChaveAux4 = "3"
										.RegParte1 = RegK150x
										.Salva(1)
										If .Retorno <> 0 Then
											If Not dset Is Nothing Then dset.Close()
											fGeraRegK150 = -1
											Exit Function
										End If
									End With

									TtRegK150 = TtRegK150 + 1
									TtRegBlK = TtRegBlK + 1
								Next
							Next
						End If
						dset.MoveNext()
					Loop
				Else
					' No suffix scheme selected: one line per CNPJ per selected rubric, e.g. 2
					' CNPJs give 2 lines per rubric.
					Do While Not dset.EOF
						If vtRubGer(CInt(dset.Fields("rubCodigoRubrica").Value)) = 1 Then
							For vrNroEmp = 1 To VB6ArrayMethods.UBound6(vtCNPJ, 1)

								vrNrSeq = vrNrSeq + 1
								RegK150.REG.Value = "K150"
								RegK150.CNPJCEI = vtCNPJ(vrNroEmp)
								RegK150.DT_ATUALIZ.Value = VB6Methods.Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
								RegK150.COD_RUBRICA = dset.Fields("rubCodigoRubrica").Value
								RegK150.DESC_RUBRICA = Trim(dset.Fields("rubDenominacao").Value)


								RegK150x = RegK150.REG.Value & "|" & RegK150.CNPJCEI & "|" & RegK150.DT_ATUALIZ.Value & "|" & RegK150.COD_RUBRICA & "|" & RegK150.DESC_RUBRICA

								'          Registra o Regstro no Arquivo Texto
								With oMan
									.CodEmpresa = HSIS.CodEmpresa
									.ChavePrincipal = "K150"
									.NroSequencia = vrNrSeq
									.ChaveAux1 = "1"
									.ChaveAux2 = "1"
									.ChaveAux3 = "1"
									.ChaveAux4 = "3"
									.RegParte1 = RegK150x
									.Salva(1)
									If .Retorno <> 0 Then
										If Not dset Is Nothing Then dset.Close()
										fGeraRegK150 = -1
										Exit Function
									End If
								End With


								TtRegK150 = TtRegK150 + 1
								TtRegBlK = TtRegBlK + 1

							Next
						End If
						dset.MoveNext()
					Loop
				End If
			End If
		End If


		fGeraRegK150 = 0
		If Not dset Is Nothing Then dset.Close()
		dset = Nothing

		Exit Function

Trata_erro: 
		' CR_TrataErros decides the outcome: 4 retries the failing statement, 5 continues with the
		' next one, any other value falls through to close the recordset and return -1.
		vrRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K150")
		Select Case vrRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select

		' State is checked because the error may occur before Execute has returned an open
		' recordset or after it was already closed.
		If Not dset Is Nothing AndAlso dset.State <> ADODB.ObjectStateEnum.adStateClosed Then dset.Close()
		fGeraRegK150 = -1
	End Function

	Private Function fGeraRegK200_Obsoleta() As Short
		'------------------------------------------------------------------------
		' Registro K200
		'------------------------------------------------------------------------

		On Error GoTo Trata_erro

		Dim vrRet As Short
		' Joins rubrics with the accounting grouping tables to find, per rubric, the account of
		' group vrCodGrupoCtb in plan vrTpPlano; vrCodGrupoCtb is concatenated without quotes, so
		' it must be numeric.
		Sql = "SELECT * FROM RUBRICA, GRUPAMENTO_CONTABILIZACAO, GRUPAMENTO_RUBRICA"
		Sql = Sql & " WHERE rubCodEmpresa = '" & Replace(P_EmpRubrica, "'", "''") & "'"
		Sql = Sql & " AND gcoCodEmpresa = grrCodEmpresa"
		Sql = Sql & " AND grrCodEmpresa = rubCodEmpresa"
		Sql = Sql & " AND gcoCodGrupo = grrCodGrupo"
		Sql = Sql & " AND gcoCodSubGrupo = grrCodSubGrupo"
		Sql = Sql & " AND grrCodigoRubrica  = rubCodigoRubrica"
		Sql = Sql & " AND gcoCodGrupo = " & vrCodGrupoCtb
		Sql = Sql & " AND gcoCodPlanoContas = '" & Replace(vrTpPlano, "'", "''") & "'"
		Sql = Sql & " ORDER BY rubCodigoRubrica"
		' dset is not declared in this function, so this assigns the dset defined outside it, and
		' the recordset is left open on return.
		dset = HSIS.BDConexao.Execute(Sql)

		Do While Not dset.EOF
			' Same vtRubGer filter as K150, so only rubrics flagged 1 produce a K200 line, one per
			' matching joined row.
			If vtRubGer(CInt(dset.Fields("rubCodigoRubrica").Value)) = 1 Then
				vrNrSeq = vrNrSeq + 1
				'-----------------------------------------------------------------------------------------------------------------------------------------
				' Grava Registro K200:  PLANO DE CONTAS REFERENCIAIS
				'-----------------------------------------------------------------------------------------------------------------------------------------

				RegK200.REG.Value = "K200"
				RegK200.DT_ATUALIZ.Value = VB6Methods.Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
				RegK200.COD_RUBRICA = dset.Fields("rubCodigoRubrica").Value
				' Left empty, so the line carries two adjacent pipes there, e.g.
				' "K200|date|12||account".
				RegK200.COD_CCUS = ""
				' The account comes from gcoCodContaEstrutMestra of the joined grouping row; a
				' Null value makes CStr raise an error handled by Trata_erro.
				RegK200.COD_CTA = CStr(dset.Fields("gcoCodContaEstrutMestra").Value)

				RegK200x = RegK200.REG.Value & "|" & RegK200.DT_ATUALIZ.Value & "|" & RegK200.COD_RUBRICA & "|" & RegK200.COD_CCUS & "|" & RegK200.COD_CTA

				'            Registra o Regstro no Arquivo Texto
				With oMan
					.CodEmpresa = HSIS.CodEmpresa
					.ChavePrincipal = "K200"
					.NroSequencia = vrNrSeq
					.ChaveAux1 = "1"
					.ChaveAux2 = "1"
					.ChaveAux3 = "1"
					.ChaveAux4 = "3"
					.RegParte1 = RegK200x
					.Salva(1)
					If .Retorno <> 0 Then
						fGeraRegK200_Obsoleta = -1
						Exit Function
					End If
				End With

				TtRegK200 = TtRegK200 + 1
				TtRegBlK = TtRegBlK + 1
			End If
			dset.MoveNext()
		Loop
		fGeraRegK200_Obsoleta = 0
		Exit Function

Trata_erro: 
		vrRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K200")
		Select Case vrRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGeraRegK200_Obsoleta = -1
	End Function


	''' <summary>
	''' Closes Block K and counts itself before writing the total, so QTD_LIN_K includes this line:
	''' K001 plus 4 K150 lines plus K990 gives 6.
	''' </summary>
	Private Function fGeraRegK990() As Short
		'----------------------------------------------------------------
		' Registro K990: Encerramento Bloco K
		'----------------------------------------------------------------

		On Error GoTo Trata_erro

		Dim vrRet As Short

		' Takes the next sequence number so the closing line is stored after every Block K line
		' already saved.
		vrNrSeq = vrNrSeq + 1
		'   Monta total do Bloco K
		TtRegK990 = TtRegK990 + 1
		TtRegBlK = TtRegBlK + 1
		' Grava Registro K990
		RegK990.REG.Value = "K990"
		' The total is read from TtRegBlK, which K001, K150 and K200 raise, so those generators
		' must run first for their lines to be counted.
		RegK990.QTD_LIN_K = CStr(TtRegBlK)

		RegK990x = RegK990.REG.Value & "|" & RegK990.QTD_LIN_K

		'  Registra o Regstro no Arquivo Texto
		With oMan
			.CodEmpresa = HSIS.CodEmpresa
			.ChavePrincipal = "K990"
			.NroSequencia = vrNrSeq
			.ChaveAux1 = "1"
			.ChaveAux2 = "1"
			.ChaveAux3 = "1"
			.ChaveAux4 = "3"
			.RegParte1 = RegK990x
			.Salva(1)
			If .Retorno <> 0 Then
				fGeraRegK990 = -1
				Exit Function
			End If
		End With

		fGeraRegK990 = 0
		Exit Function

Trata_erro: 
		vrRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K990")
		Select Case vrRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGeraRegK990 = -1
	End Function

	''' <summary>
	''' Sets every field of RegK250 to an empty string so a record built next starts from blanks
	''' rather than values left by the previous one.
	''' </summary>
	Private Sub sInicializaK250()
		RegK250.REG.Value = ""
		RegK250.CNPJCEI = ""
		RegK250.IND_FL.Value = ""
		RegK250.COD_LTC = ""
		RegK250.COD_REG_TRAB = ""
		RegK250.DT_COMP.Value = ""
		RegK250.DT_PGTO.Value = ""
		RegK250.COD_CBO.Value = ""
		RegK250.COD_OCORR.Value = ""
		RegK250.DESC_CARGO = ""
		RegK250.QTD_DEP_IR = ""
		RegK250.QTD_DEP_SF = ""
		RegK250.VL_BASE_IRRF = ""
		RegK250.VL_BASE_PS = ""
	End Sub

	''' <summary>
	''' Same clearing for RegK300, covering each of its fields.
	''' </summary>
	Private Sub sInicializaK300()
		RegK300.REG.Value = ""
		RegK300.CNPJCEI = ""
		RegK300.IND_FL.Value = ""
		RegK300.COD_LTC = ""
		RegK300.COD_REG_TRAB = ""
		RegK300.DT_COMP.Value = ""
		RegK300.COD_RUBRICA = ""
		RegK300.VL_PROV_DESC = ""
		RegK300.IND_PROV_DESC.Value = ""
		RegK300.IND_BASE_IRRF.Value = ""
		RegK300.IND_BASE_PS.Value = ""
	End Sub

	''' <summary>
	''' One 0100 line per responsible person taken from vtResp.
	''' </summary>
	Private Function fGeraReg0100() As Short
		'----------------------------------------------------------------
		' Registro 0100 - Dados do Responsavel (uma linha para cada Resp.)    (ZT)
		'----------------------------------------------------------------

		On Error GoTo Trata_erro

		Dim vrRet As Short

		Dim i As Short

		' Loop runs from 0 to NroResp inclusive, so NroResp is the last index: NroResp = 1 writes
		' two lines, and NroResp = 0 still writes one line from vtResp(0).
		For i = 0 To NroResp
			vrNrSeq = vrNrSeq + 1
			Reg0100.REG.Value = "0100"
			Reg0100.EMP_TEC = vtResp(i).NomeResp
			Reg0100.Cargo = vtResp(i).Cargo
			' Start and end service dates become DDMMYYYY; an empty or unparsable date makes CDate
			' raise an error handled by Trata_erro.
			Reg0100.DT_INI_SERV_INF.Value = VB6Methods.Format6(Day(CDate(vtResp(i).DtIniServ)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vtResp(i).DtIniServ)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(vtResp(i).DtIniServ)), "0000", 0, 0)
			Reg0100.DT_FIM_SERV_INF.Value = VB6Methods.Format6(Day(CDate(vtResp(i).DtFimServ)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vtResp(i).DtFimServ)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(vtResp(i).DtFimServ)), "0000", 0, 0)
			' Left-pads to fixed width: CNPJ to 14 digits and CPF to 11, so a CPF of 123 is
			' written as "00000000123".
			Reg0100.CNPJ.Value = VB6Methods.Format6(vtResp(i).CGC, "00000000000000", 0, 0)
			Reg0100.CPF.Value = VB6Methods.Format6(vtResp(i).CPF, "00000000000", 0, 0)
			Reg0100.FONE = vtResp(i).Telefone
			Reg0100.Fax = vtResp(i).Fax
			Reg0100.Email = vtResp(i).EmailResp


			' Ten fields joined by "|" over two statements, in the order REG, EMP_TEC, Cargo,
			' start date, end date, CNPJ, CPF, FONE, Fax, Email.
			Reg0100x = Reg0100.REG.Value & "|" & Reg0100.EMP_TEC & "|" & Reg0100.Cargo & "|" & Reg0100.DT_INI_SERV_INF.Value & "|" & Reg0100.DT_FIM_SERV_INF.Value
			Reg0100x = Reg0100x & "|" & Reg0100.CNPJ.Value & "|" & Reg0100.CPF.Value & "|" & Reg0100.FONE & "|" & Reg0100.Fax & "|" & Reg0100.Email

			'         Registra o Regstro no Arquivo Texto
			With oMan
				.CodEmpresa = HSIS.CodEmpresa
				.ChavePrincipal = "0100"
				.NroSequencia = vrNrSeq
				.ChaveAux1 = "1"
				.ChaveAux2 = "1"
				.ChaveAux3 = "1"
				.ChaveAux4 = "0"
				.RegParte1 = Reg0100x
				.Salva(1)
				If .Retorno <> 0 Then
					fGeraReg0100 = -1
					Exit Function
				End If
			End With

			TtReg0100 = TtReg0100 + 1

			' Raises the Block 0 count that 0990 writes as QTD_LIN_0.
			TtRegBl0 = TtRegBl0 + 1
		Next

		fGeraReg0100 = 0
		Exit Function

Trata_erro: 
		vrRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 0100")
		Select Case vrRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select

		fGeraReg0100 = -1
	End Function


	''' <summary>
	''' Closes Block 0; like K990, it counts itself before writing the total, so one 0100 line plus
	''' this line gives QTD_LIN_0 = 2 when no other Block 0 line has been counted.
	''' </summary>
	Private Function fGeraReg0990() As Short
		'----------------------------------------------------------------
		' Registro 0990: Encerramento Bloco 0
		'----------------------------------------------------------------

		On Error GoTo Trata_erro

		Dim vrRet As Short

		vrNrSeq = vrNrSeq + 1
		'   Monta total do Bloco 0
		TtReg0990 = TtReg0990 + 1
		TtRegBl0 = TtRegBl0 + 1
		' Grava Registro 0990
		Reg0990.REG.Value = "0990"
		' Reads TtRegBl0, so every other Block 0 generator must have run before this call.
		Reg0990.QTD_LIN_0 = CStr(TtRegBl0)

		Reg0990x = Reg0990.REG.Value & "|" & Reg0990.QTD_LIN_0

		'  Registra o Regstro no Arquivo Texto
		With oMan
			.CodEmpresa = HSIS.CodEmpresa
			.ChavePrincipal = "0990"
			.NroSequencia = vrNrSeq
			.ChaveAux1 = "1"
			.ChaveAux2 = "1"
			.ChaveAux3 = "1"
			.ChaveAux4 = "0"
			.RegParte1 = Reg0990x
			.Salva(1)
			If .Retorno <> 0 Then
				fGeraReg0990 = -1
				Exit Function
			End If
		End With

		fGeraReg0990 = 0
		Exit Function

Trata_erro: 
		vrRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 0990")
		Select Case vrRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select

		fGeraReg0990 = -1
	End Function

	''' <summary>
	''' Opens Block K with IND_MOV fixed to "0", and its line is added to TtRegBlK so that K990
	''' includes it.
	''' </summary>
	Private Function fGeraRegK001() As Short
		'-----------------------------------------------------------------------------------------------------------------------------------------
		' Registro K001:
		'-----------------------------------------------------------------------------------------------------------------------------------------
		On Error GoTo Trata_erro

		Dim vrRet As Short

		vrNrSeq = vrNrSeq + 1

		RegK001.REG.Value = "K001"
		RegK001.IND_MOV.Value = "0"

		RegK001x = RegK001.REG.Value & "|" & RegK001.IND_MOV.Value

		With oMan
			.CodEmpresa = HSIS.CodEmpresa
			.ChavePrincipal = "K001"
			.NroSequencia = vrNrSeq
			.ChaveAux1 = "1"
			.ChaveAux2 = "1"
			.ChaveAux3 = "1"
			.ChaveAux4 = "3"
			.RegParte1 = RegK001x
			.Salva(1)
			If .Retorno <> 0 Then
				fGeraRegK001 = -1
				Exit Function
			End If
		End With

		' Total de Registros
		TtRegK001 = TtRegK001 + 1
		TtRegBlK = TtRegBlK + 1
		fGeraRegK001 = 0
		Exit Function

Trata_erro: 
		vrRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K001")
		Select Case vrRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGeraRegK001 = -1
	End Function
End Class
