' Builds part of a tax-return output file from payroll data and keeps some supporting form state.
' TrocaDisq closes the current output file and opens the next numbered one. fBuscaReembolsos reads
' reimbursement amounts for one beneficiary, totals them per provider and writes one
' pipe-delimited record per provider through fGravaDirf. fCargaDedDep fills vtDedDep with one
' dependent-deduction value per month. sMoveDepPaPLRAux copies fourteen monthly values from
' oDrfDet into one column of vtDirfAux. The handlers open a rubric-group pick list or the mirror
' report. dtInicio and DtFinal bound every date filter here, so they must hold the period before
' the query methods run.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class f76Dirf2018ES
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Period start and end, typed Object. They are passed to CR_FormatData for the SQL date
	''' filters and compared with rubric start dates in fCargaDedDep.
	''' </summary>
	Dim dtInicio As Object
	Dim DtFinal As Object
	
	''' <summary>
	''' Every parameter is ByRef, so the caller sees the new file flag, the cancel answer, the disk
	''' counter and the new file name. On cancel the old file is already closed, no new file is open
	''' and nrDisq is not incremented.
	''' </summary>
	Private Sub TrocaDisq(ByRef ArqRmgOp As Short, ByRef X As Short, ByRef prCancel As Short, ByRef nrDisq As Short, ByRef ArqSaida As String) ' Troca o Disquete
		'*-*-*-*-*-**--*-*-*-*-*-*-*-*-*-*/
		'*    ROTINA DE TROCA DE DISQUETE *
		'*-*-*-*-*-**--*-*-*-*-*-*-*-*-*-*/
		'* Nome    :TrocaDisq
		'* Objetivo: Trocar o disquete de gravação
		'* Param    :prCancel; X; nrDisq; ArqRmgOp como integer; ArqSaida como string
		'* Criação  : em 07/10/1999
		' prCancel -> Cancelar função
		' X -> Comando MsgBox
		' opMgDest(2) -> Unidade tipo A:
		' nrDisq -> Sequencial para utilizar o número do disquete

		If ArqRmgOp = -1 Then
			' Fecha o arquivo rmgdirf.ddo
			VBLibrary.VB6FileMethods.FileClose6(ArqMagto)
		End If

		' The flag is cleared before the prompt, so a cancelled call still reports to the caller
		' that no file is open.
		ArqRmgOp = 0

		' Se a dirf está sendo gravada em A: não poderá gravar
		' mais de um arquivo por disco.
		If opMgDest(2).Value = True Then
			' The MsgBox answer is returned through X as well as tested here.
			X = VBLibrary.VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
			If X = MsgBoxResult.Cancel Then
				' Returns before incrementing nrDisq or opening a file, so the caller must test
				' prCancel before writing anything.
				prCancel = -1
				Exit Sub
			Else
				prCancel = 0
			End If
		Else
			prCancel = 0
		End If

		' Incrementa a variável que controla o número do disquete
		nrDisq = nrDisq + 1

		' Somente se for RW no drive informado, joga o número
		' do disquete no nome do arquivo
		If opMgDest(1).Value = True Or opTpProc(1).Value = True Then
			' Replaces the last three characters of the name with the zero-padded disk number. For
			' example, "RMG.001" with nrDisq now 2 becomes "RMG.002". The name is expected to end
			' in such a three-character counter.
			ArqSaida = Mid(ArqSaida, 1, VBLibrary.VB6Methods.Len6(ArqSaida) - 3)
			ArqSaida = ArqSaida & VBLibrary.VB6Methods.Format6(nrDisq, "000", 0, 0)
		End If

		' FreeFile6 supplies an unused file number, kept in the shared ArqMagto so later writes go
		' to the new file.
		ArqMagto = VBLibrary.VB6FileMethods.FreeFile6(0)
		' Assumindo que é possível gravar arquivos acima de 32.766 bytes
		VBLibrary.VB6FileMethods.FileOpen6(ArqMagto, ArqSaida, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)

		' -1 marks the file as open, so the next call closes it before opening another.
		ArqRmgOp = -1

		' Zera controle de registros por disquete
		vrRegDisq = 0

	End Sub
	
	''' <summary>
	''' Returns True when the records were written or no rows matched. Returns False when fGravaDirf
	''' reports -1 or an error is not resumed. pTpBenef 1 writes RTPSE records; any other value
	''' writes RDTPSE. Rows are grouped by provider with a control break on the inscription key.
	''' </summary>
	Private Function fBuscaReembolsos(ByVal pTpBenef As Short, ByVal pCnpjOper As String, ByVal pCpfTitular As String, ByVal pCPFBenef As String, ByVal pNomeBenef As String, ByVal pDataNasc As String) As Boolean
		
		' ------------------------------------------------------------------------
		' Procura valor de reembolso de acerto de contas e devolução de despesas.
		' ------------------------------------------------------------------------
		
		Dim iRetorno As Short
        Dim rs As Recordset
		Dim Sql As String
		Dim Ind As Short
		Dim vrValorAC As Double
		Dim vrValorDD As Double
		
		Dim tpIns As String
		Dim numIns As String
		Dim numInsAnt As String
		Dim nomeInst As String
		Dim nomeBenef As String
		Dim RegCTxRT As String
		
		On Error GoTo TrataErro
		
		Sql = ""
		tpIns = ""
		numIns = ""
		numInsAnt = ""
		nomeInst = ""
		nomeBenef = ""
		
		' Procura valores de reembolso (devolução de despesas e acerto de contas)
		Sql = "SELECT FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest, FFDBC.finNomePrest,"
        Sql = Sql & " FFDB.finCodFornecedor, FFDB.finBenefCPFTitular, FFDB.finBenefCPF,"
		Sql = Sql & " FFDB.finBenefDataNascimento, FFDB.finCodPessoa, FFDB.finNroDependente, "
		Sql = Sql & " FFDBC.finVlrReembAnoAtu, FFDBC.finVlrReembAnoAnt"
		Sql = Sql & " FROM FICHAFINANC_HEADER FFH, PRESTADOR_BENEFICIO PRS, "
		Sql = Sql & " FICHAFINANC_DETALHE_BENEF FFDB, FICHAFINANC_DETALHE_BENEF_CORE FFDBC"
		' A value of 0 filters one company. Otherwise every code in tbEmpUnif from index 1 is ORed
		' inside parentheses.
		If chkProcUnif.Value = 0 Then
            Sql = Sql & " WHERE FFH.fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			' For tbEmpUnif(1)="001" and tbEmpUnif(2)="002" this yields WHERE (FFH.fihCodEmpresa =
			' '001' OR FFH.fihCodEmpresa = '002').
			For Ind = 1 To UBound(tbEmpUnif)
				If Ind = 1 Then
					Sql = Sql & " WHERE (FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(Ind), "'", "''") & "'"
				Else
					Sql = Sql & " OR FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(Ind), "'", "''") & "'"
				End If
			Next 
            Sql = Sql & ")"
		End If
		
		Sql = Sql & " AND FFH.fihCodPessoa = FFDB.finCodPessoa"
		Sql = Sql & " AND FFH.fihDataCompet = FFDB.finDataCompet"
		Sql = Sql & " AND FFH.fihTipoFolha = FFDB.finTipoFolha"
		Sql = Sql & " AND FFH.fihTipoFolhaSecund = FFDB.finTipoFolhaSecund"
		Sql = Sql & " AND FFH.fihDtInicVigencia = FFDB.finDtInicVigencia"
		Sql = Sql & " AND FFH.fihCaracFolha = FFDB.finCaracFolha"

		Sql = Sql & " AND FFDB.finCodPessoa = FFDBC.finCodPessoa"
		Sql = Sql & " AND FFDB.finNroDependente = FFDBC.finNroDependente"
		Sql = Sql & " AND FFDB.finDataCompet = FFDBC.finDataCompet"
		Sql = Sql & " AND FFDB.finTipoFolha = FFDBC.finTipoFolha"
		Sql = Sql & " AND FFDB.finTipoFolhaSecund = FFDBC.finTipoFolhaSecund"
		Sql = Sql & " AND FFDB.finDtInicVigencia = FFDBC.finDtInicVigencia"
		Sql = Sql & " AND FFDB.finCaracFolha = FFDBC.finCaracFolha"
		Sql = Sql & " AND FFDB.finCodigoRubrica = FFDBC.finCodigoRubrica"

        ' CR_FormatData renders each bound as a date literal for the database class in use, and
        ' BETWEEN includes both ends.
        Sql = Sql & " AND FFDB.finDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql = Sql & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		
        Sql = Sql & " AND FFDB.finCodFornecedor = PRS.prsCodPrestador"
		
		Sql = Sql & " AND FFDBC.finTpEvento = 1"
        Sql = Sql & " AND PRS.prsCGCCompleto = '" & Replace(pCnpjOper, "'", "''") & "'"
        Sql = Sql & " AND FFDB.finBenefCPFTitular = '" & Replace(pCpfTitular, "'", "''") & "'"
        '09/2020 - #2742
        If CR77Lib.P_EmpPrest = "000" Then
            Sql = Sql & " AND PRS.prsCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            Sql = Sql & " AND PRS.prsCodEmpresa = '" & Replace(CR77Lib.P_EmpPrest, "'", "''") & "'"
        End If

		' Sorting by inscription type and number keeps each provider's rows adjacent, which the
		' control break below depends on.
		Sql = Sql & " ORDER BY FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest asc"
        rs = HSIS.BDConexao.Execute(Sql)
		' No rows means nothing to declare: the function returns True and writes nothing.
		If rs.EOF Then
			fBuscaReembolsos = True
			GoTo FimBuscaReembolso
		End If

		numInsAnt = ""
		numIns = ""

		' Implemento para atender ao ITSMS 1816891
		Do While Not rs.EOF
			' Implemento para atender ao ITSMS 1937829
			If pCPFBenef <> "" Then
                If pCPFBenef = rs.Fields("finBenefCPF").Value Then
                Else
                    GoTo proxEvento
                End If
			Else
                ' Without a CPF, dependent number 0 means the holder. The name read for the person
                ' or dependent must equal pNomeBenef exactly.
                If rs.Fields("finNroDependente").Value = 0 Then
                    nomeBenef = CR77Lib.oModObj.CR_fGetNomePessoa(rs.Fields("finCodPessoa").Value)
                Else
                    nomeBenef = CR77Lib.oModObj.CR_fGetNomeDependente(rs.Fields("finCodPessoa").Value, rs.Fields("finNroDependente").Value)
                End If
				If nomeBenef = pNomeBenef Then
				Else
					GoTo proxEvento
				End If
			End If
			
            ' Builds the break key. Type 1 gets prefix "1" and other types get "2000", so the same
            ' number under two types gives two keys. For example, type 1 with number 123 gives
            ' "1123".
            If rs.Fields("finTpInscrPrest").Value = 1 Then
                numIns = "1" & rs.Fields("finNrInscrPrest").Value
			Else
                numIns = "2000" & rs.Fields("finNrInscrPrest").Value
			End If
			
			' The key changed after at least one row, so the previous provider's totals are
			' written. tpIns, nomeInst and the sums still hold that provider's values, because
			' they are updated only after this block.
			If numIns <> numInsAnt And numInsAnt <> "" Then
				If pTpBenef = 1 Then
					RegDirf01Tx = "RTPSE|"
				Else
					RegDirf01Tx = "RDTPSE|"
				End If
				RegDirf01Tx = RegDirf01Tx & tpIns & "|"
                RegDirf01Tx = RegDirf01Tx & fElimEsp(nomeInst) & "|"

                ' Format6 gives 14 characters, for example 1234.5 as "00000001234.50". Taking the
                ' left 11 and right 2 drops the separator, giving "0000000123450", which
                ' fFmtVlr13x2 then formats.
                RegCTxRT = Strings.Left(VBLibrary.VB6Methods.Format6(vrValorAC, "00000000000.00", 0, 0), 11) & Strings.Right(VBLibrary.VB6Methods.Format6(vrValorAC, "00000000000.00", 0, 0), 2)
                RegCTxRT = fFmtVlr13x2(RegCTxRT)
                RegDirf01Tx = RegDirf01Tx & RegCTxRT & "|"

                RegCTxRT = Strings.Left(VBLibrary.VB6Methods.Format6(vrValorDD, "00000000000.00", 0, 0), 11) & Strings.Right(VBLibrary.VB6Methods.Format6(vrValorDD, "00000000000.00", 0, 0), 2)
                RegCTxRT = fFmtVlr13x2(RegCTxRT)
                RegDirf01Tx = RegDirf01Tx & RegCTxRT & "|"

				' A write failure stops processing and returns False. Records already written stay
				' in the file.
				iRetorno = fGravaDirf(RegDirf01Tx)
                If iRetorno = -1 Then
                    fBuscaReembolsos = False
					GoTo FimBuscaReembolso
				End If

				' Restarts the sums for the provider whose row is being read.
				vrValorAC = 0
				vrValorDD = 0
			End If
			
			' tpIns takes the inscription number, not the type, and is written as the record's
			' second field.
			numInsAnt = numIns
            tpIns = "" & rs.Fields("finNrInscrPrest").Value
            nomeInst = "" & rs.Fields("finNomePrest").Value
            ' Prefixing "0" turns a Null field into "0" before conversion. A non-null value only
            ' gains a leading zero.
            vrValorAC = vrValorAC + CR77Lib.oLib.CR_fFormataValor(0 & rs.Fields("finVlrReembAnoAtu").Value)
            vrValorDD = vrValorDD + CR77Lib.oLib.CR_fFormataValor(0 & rs.Fields("finVlrReembAnoAnt").Value)
			
proxEvento: 
			rs.MoveNext()
		Loop 
		
		' Flushes the last provider after the loop. Unlike the mid-loop break, this record is
		' skipped when both sums are zero.
		If vrValorAC <> 0 Or vrValorDD <> 0 Then
			If pTpBenef = 1 Then
				RegDirf01Tx = "RTPSE|"
			Else
				RegDirf01Tx = "RDTPSE|"
			End If
			RegDirf01Tx = RegDirf01Tx & tpIns & "|"
            RegDirf01Tx = RegDirf01Tx & fElimEsp(nomeInst) & "|"

            RegCTxRT = Strings.Left(VBLibrary.VB6Methods.Format6(vrValorAC, "00000000000.00", 0, 0), 11) & Strings.Right(VBLibrary.VB6Methods.Format6(vrValorAC, "00000000000.00", 0, 0), 2)
            RegCTxRT = fFmtVlr13x2(RegCTxRT)
            RegDirf01Tx = RegDirf01Tx & RegCTxRT & "|"

            RegCTxRT = Strings.Left(VBLibrary.VB6Methods.Format6(vrValorDD, "00000000000.00", 0, 0), 11) & Strings.Right(VBLibrary.VB6Methods.Format6(vrValorDD, "00000000000.00", 0, 0), 2)
            RegCTxRT = fFmtVlr13x2(RegCTxRT)
            RegDirf01Tx = RegDirf01Tx & RegCTxRT & "|"
			
			iRetorno = fGravaDirf(RegDirf01Tx)
            If iRetorno = -1 Then
                fBuscaReembolsos = False
				GoTo FimBuscaReembolso
			End If
		End If
		fBuscaReembolsos = True

FimBuscaReembolso: 
		' rs is still Nothing if the error came before Execute returned, so the test prevents a
		' second error during cleanup.
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
		
TrataErro: 
        ' CR_TrataErros chooses the outcome: 4 retries the failing line, 5 skips it, and any other
        ' value returns False through the cleanup label.
        iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, -2, "Busca Reembolsos")
		Select Case iRetorno
			Case 4 ' Resume
				Resume 
			Case 5 ' Resume Next
				Resume Next 
		End Select
		fBuscaReembolsos = False
		Resume FimBuscaReembolso
		
	End Function
	
	''' <summary>
	''' Configures the shared pick list PL1 with the login connection and the clicked Index. Only
	''' Index 4 gets a title, fields and a filter, here the rubric groups of company P_EmpRubrica,
	''' before Ativa shows it.
	''' </summary>
	Private Sub cmdPLst_Click(ByRef Index As Short)
		
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		
		PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
		PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
		PL1.Tipo = CRPLst80.crEnumTipoPickList.crCodigo
		PL1.Indice = Index
		
		Select Case Index
			
			Case 4
				PL1.Tipo = CRPLst80.crEnumTipoPickList.crCodigo
				PL1.Titulo = "Grupos de Rubricas"
				PL1.Campo1 = "grpCodGrupo"
				PL1.Campo2 = "grpDenominacao"
                ' PL1.Sql takes the table name plus its WHERE clause. The ORDER BY goes separately
                ' in SqlOrdCod.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
				PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
				
		End Select
		
		PL1.Ativa()
		
	End Sub
	
	Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
		
		'****************************************************************************
		'OBJETIVO : Executar o Relatório Especializado Espelho da declaração
		'CRIAÇÃO  : Fevereiro/2008
		'           76440
		'****************************************************************************
		
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' FormChamador tells the report form which form opened it, and Show with 0 opens it
        ' modeless.
        f76DirfEspImp.FormChamador = 1
        f76DirfEspImp.Show(0, Nothing)
		Refresh()
		
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
		
	End Sub
	
	''' <summary>
	''' Returns 0 when all twelve months of vtDedDep end up non-zero. Otherwise it shows message 294
	''' and returns -1, and it also returns -1 on an unresumed error.
	''' </summary>
	Private Function fCargaDedDep() As Object
		
		'********************************************************************************
		'OBJETIVO : Carregar o array vtDedDep que contem os valores de dedução
		'           por dependente apos as alterações da Rubrica. O array deve ser
		'           carregado mês a mês, mesmo quando a Dirf for de um único mês.
		'CRIAÇÃO  : 01/06/2006
		'********************************************************************************
		
		Dim SQL As String
		Dim tbDedDep As Recordset
		Dim iCont As Short
		Dim iMes As Short
		Dim iMesIni As Short
		Dim iRetorno As Short
		
		On Error GoTo TrataErro
		SQL = ""
		
		' Index 0 is unused; months are 1 to 12.
		ReDim vtDedDep(12)
		For iCont = 1 To 12
			vtDedDep(iCont) = 0
		Next 
		
        ' Rubric 051 records starting on or before DtFinal, newest first. That order lets each
        ' newer value claim its months before older ones.
        SQL = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
		SQL = SQL & " AND rfxCodigoRubrica=051"
        SQL = SQL & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		SQL = SQL & " AND rfxHabilitado='1'"
		SQL = SQL & " ORDER BY rfxDtInicioVigencia DESC"
		
        tbDedDep = HSIS.BDConexao.Execute(SQL)
		If Not tbDedDep.EOF Then
			Do While Not tbDedDep.EOF
				' Dates are compared as yyyy/mm/dd strings, whose text order matches date order. A
				' record starting before dtInicio covers the year from January.
				If VBLibrary.VB6Methods.Format6(tbDedDep.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
					iMesIni = 1
				Else
					iMesIni = Month(tbDedDep.Fields("rfxDtInicioVigencia").Value)
				End If
				' Each record fills from December back to its start month, writing only months
				' still zero. For example, with dtInicio in January, a record starting 2018-03-01
				' with value A fills months 3 to 12. An older record with value B then fills only
				' months 1 and 2.
				For iMes = 12 To iMesIni Step -1
					If vtDedDep(iMes) = 0 Then
                        vtDedDep(iMes) = CR77Lib.oLib.CR_fFormataValor(tbDedDep.Fields("rfxValor").Value)
					End If
				Next 
				tbDedDep.MoveNext()
				' Yields to the message loop between records so the form stays responsive.
				VBLibrary.VB6Methods.DoEvents6()
			Loop 
		End If
		
		fCargaDedDep = 0
		' A month still zero means no deduction value was found for it. The first such month stops
		' the check.
		For iCont = 1 To 12
			If vtDedDep(iCont) = 0 Then
                ' (26/11/2012) - Muda código de Mensagem para nao usar o 009 (que foi usado na Personalidade).
                iRetorno = CR77Lib.oErr.CR_Msg(294, vbOKOnly, "Crítica")
				fCargaDedDep = -1
				Exit For
			End If
		Next 
		
TrataFim: 
		' Runs on both the normal and the error path. The recordset may be Nothing if the query
		' itself failed.
		If Not tbDedDep Is Nothing Then
			tbDedDep.Close()
		End If
		tbDedDep = Nothing
		Exit Function
		
TrataErro: 
        iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, -2, "Carga Dedução por Dependente")
		Select Case iRetorno
			Case 4 ' Resume
				Resume 
			Case 5 ' Resume Next
				Resume Next 
		End Select
		fCargaDedDep = -1
		Resume TrataFim
		
	End Function
	
	''' <summary>
	''' Copies oDrfDet.RTPA01 to RTPA14 into rows 1 to 14 of one vtDirfAux column chosen by
	''' iIdSubGrupo. The column is 133 + 3 × (iIdSubGrupo − 1), so 1 maps to 133 and 4 maps to 142.
	''' Any value outside 1 to 10 leaves vtDirfAux unchanged.
	''' </summary>
	Private Sub sMoveDepPaPLRAux()
		
		'********************************************************************************
		'OBJETIVO : Mover os dados de dedução de cada dependente, coletados na Folha
		'           PLR, para o Array Auxiliar - para posterior gravação no arquivo
		'CRIAÇÃO  : 02/02/2009
		'********************************************************************************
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
            ' Subgroup 8 maps to column 154, keeping the step of three between subgroups.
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
            ' Subgroup 10, column 160, is the last mapped case.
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
