' Builds the DIRF lines for health-care reimbursements and fills a slot of the DIRF work array.
' fBuscaReembolsos queries paid reimbursement rows filtered by company, operator CNPJ and holder
' CPF. It keeps only the rows that match the beneficiary by CPF or by name, sums the current-year
' and prior-year amounts per provider, and writes one pipe-delimited line through fGravaDirf at
' each provider change and once after the loop. Both methods read form-level state: chkProcUnif,
' sCodEmp, tbEmpUnif, P_EmpPrest, dtInicio, DtFinal, RegDirf01Tx, iIdSubGrupo, oDrfDet and
' vtDirfAux.
Partial Friend Class f76Dirf2016RRA
    Inherits VBLibrary.VB6Form

#Region "Função BuscaReembolsos"

    ''' <summary>
    ''' Reads the reimbursements paid in the period for one operator registration and one holder
    ''' CPF, sums them per care provider and writes one line per provider. Returns True when every
    ''' line is written or the query finds no rows, and False when a write returns -1 or an error is
    ''' not resumed.
    ''' </summary>
    Private Function fBuscaReembolsos(ByVal pTpBenef As Short, ByVal pCnpjOper As String, ByVal pCpfTitular As String, ByVal pCPFBenef As String, ByVal pNomeBenef As String, ByVal pDataNasc As String) As Boolean

		'DECLARAÇÃO DE VARIÁVEIS:
		Dim Sql As String = ""
		Dim I As Short
		Dim rTmp As ADODB.Recordset
		Dim NomeTit As String = ""
		Dim InscPrest As String = ""
		' InscPrestAux holds the provider key of the last row that was summed. While it is empty,
		' no row has been summed yet, so the first matching row never triggers a write.
		Dim InscPrestAux As String = ""
		' CodPrestDirf and nomePrestDirf keep the number and name of the last summed row. At a
		' break they still describe the previous provider, and the line written belongs to that
		' provider, not to the current row.
		Dim CodPrestDirf As String = ""
		Dim nomePrestDirf As String = ""
		' These are the running totals for the current provider. They are reset to 0 after each
		' write made at a break.
		Dim vlrReembAnoAtu As Double
		Dim vlrReembAnoAnt As Double
		Dim sTmp As String = ""
        Dim iResult As Short
        '----------------------------------------------------------------FIM das variáveis---------------------------------------------------

        On Error GoTo TrataErro

        'SQL PARA BUSCAR Reembolsos:
        Sql = "SELECT FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest, FFDBC.finNomePrest,"
		Sql = Sql & " FFDB.finCodFornecedor, FFDB.finBenefCPFTitular, FFDB.finBenefCPF,"
		Sql = Sql & " FFDB.finBenefDataNascimento, FFDB.finCodPessoa, FFDB.finNroDependente, "
		Sql = Sql & " FFDBC.finVlrReembAnoAtu, FFDBC.finVlrReembAnoAnt"
        'INFORMANDO AS TABELAS A SEREM BUSCADAS OS DADOS:
        Sql = Sql & " FROM FICHAFINANC_HEADER FFH, PRESTADOR_BENEFICIO PRS, "
		Sql = Sql & " FICHAFINANC_DETALHE_BENEF FFDB, FICHAFINANC_DETALHE_BENEF_CORE FFDBC"

        'SE GERAR DIRF POR EMPRESA:
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Single quotes are doubled so that a company code containing an apostrophe stays
            ' inside its SQL literal. The other string filters below do the same.
            Sql = Sql & " WHERE FFH.fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            'SE GERAR DIRF UNIFICADA:
            For I = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If I = 1 Then
                    Sql = Sql & " WHERE (FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(I), "'", "''") & "'"
                Else
                    Sql = Sql & " OR FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(I), "'", "''") & "'"
                End If
            Next
            Sql = Sql & ")"
        End If

		' Joins the header to the beneficiary detail on the full payroll key: person, competence
		' date, sheet type, secondary type, validity start and sheet character.
		Sql = Sql & " AND FFH.fihCodPessoa = FFDB.finCodPessoa"
		Sql = Sql & " AND FFH.fihDataCompet = FFDB.finDataCompet"
		Sql = Sql & " AND FFH.fihTipoFolha = FFDB.finTipoFolha"
		Sql = Sql & " AND FFH.fihTipoFolhaSecund = FFDB.finTipoFolhaSecund"
		Sql = Sql & " AND FFH.fihDtInicVigencia = FFDB.finDtInicVigencia"
		Sql = Sql & " AND FFH.fihCaracFolha = FFDB.finCaracFolha"
		' Joins the detail to its core row on the same key plus dependent number and rubric code.
		' This lines up each core amount with exactly one detail row.
		Sql = Sql & " AND FFDB.finCodPessoa = FFDBC.finCodPessoa"
		Sql = Sql & " AND FFDB.finNroDependente = FFDBC.finNroDependente"
		Sql = Sql & " AND FFDB.finDataCompet = FFDBC.finDataCompet"
		Sql = Sql & " AND FFDB.finTipoFolha = FFDBC.finTipoFolha"
		Sql = Sql & " AND FFDB.finTipoFolhaSecund = FFDBC.finTipoFolhaSecund"
		Sql = Sql & " AND FFDB.finDtInicVigencia = FFDBC.finDtInicVigencia"
		Sql = Sql & " AND FFDB.finCaracFolha = FFDBC.finCaracFolha"
		Sql = Sql & " AND FFDB.finCodigoRubrica = FFDBC.finCodigoRubrica"
		' dtInicio and DtFinal are formatted for the database type in HSIS.BDClasse. BETWEEN
		' includes payments on both end dates.
		Sql = Sql & " AND FFDB.finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
		Sql = Sql & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		Sql = Sql & " AND FFDB.finCodFornecedor = PRS.prsCodPrestador"

        ' Only core rows whose event type is 1 are read.
        Sql = Sql & " AND FFDBC.finTpEvento = 1"
        Sql = Sql & " AND PRS.prsCGCCompleto = '" & Replace(pCnpjOper, "'", "''") & "'"
		Sql = Sql & " AND FFDB.finBenefCPFTitular = '" & Replace(pCpfTitular, "'", "''") & "'"

        ' When P_EmpPrest is not "000", the provider must belong to the current company sCodEmp.
        ' Otherwise only provider records under company code "000" are accepted.
        If P_EmpPrest <> "000" Then
            Sql = Sql & " AND PRS.prsCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            Sql = Sql & " AND PRS.prsCodEmpresa = '" & Replace(P_EmpPrest, "'", "''") & "'"
        End If

        ' Ordering by registration type and then number keeps each provider's rows together. The
        ' break logic below depends on this; without it, one provider could produce several lines.
        Sql = Sql & " ORDER BY FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest asc"

		rTmp = HSIS.BDConexao.Execute(Sql, , 0)

		' An empty result returns True without writing anything.
		If rTmp.EOF Then
			fBuscaReembolsos = True
		Else
			InscPrestAux = ""
			InscPrest = ""

			'LOOP PARA PERCORRER REGISTROS ENCONTRADOS E GRAVAR AS PRINCIPAIS INFORMAÇÕES
			'DO PAGTO PARA GERAÇÃO DA DIRF (LIGADO ÀS TABELAS DE PAGTO)
			While Not rTmp.EOF
                'Verifica se o CPF é do beneficiário
                If pCPFBenef <> "" Then
                    ' When a CPF is given, only rows whose beneficiary CPF equals it are used. A
                    ' non-matching row jumps to EndWhile and leaves the totals and the break key
                    ' untouched.
                    If pCPFBenef = rTmp.Fields("finBenefCPF").Value Then

                    Else
                        GoTo EndWhile
                    End If
                Else
                    'Verifica se o nome é do beneficiário
                    If rTmp.Fields("finNroDependente").Value = 0 Then
                        ' When no CPF is given, dependent number 0 means the holder, whose name is
                        ' looked up by person code. Any other number looks up the dependent's
                        ' name. The name must equal pNomeBenef exactly.
                        NomeTit = oModObj.CR_fGetNomePessoa(rTmp.Fields("finCodPessoa").Value)
                    Else
                        NomeTit = oModObj.CR_fGetNomeDependente(rTmp.Fields("finCodPessoa").Value, rTmp.Fields("finNroDependente").Value)
                    End If

                    If NomeTit = pNomeBenef Then

                    Else
                        GoTo EndWhile
                    End If
                End If

                'busca valores gasto medico
                If rTmp.Fields("finTpInscrPrest").Value = 1 Then
                    ' This builds the break key only. Type 1 gets the prefix "1" and every other
                    ' type gets "2000", so the same number under two types gives two different
                    ' keys. For example, number 123 becomes "1123" for type 1 and "2000123" for
                    ' type 2. The line itself writes the unprefixed number.
                    InscPrest = "1" & rTmp.Fields("finNrInscrPrest").Value
                Else
                    InscPrest = "2000" & rTmp.Fields("finNrInscrPrest").Value
                End If
                'quebrou
                If InscPrest <> InscPrestAux And InscPrestAux <> "" Then

                    'verificando o código de rund Beneficiário Titular pessoa física ou Benefici.dependente conforme o tipo param vindo do rel
                    If pTpBenef = 1 Then
                        ' The key differs from the one last summed, so the previous provider's
                        ' totals are written before this row is added. pTpBenef 1 selects the tag
                        ' "RTPSE" and any other value selects "RDTPSE".
                        RegDirf01Tx = "RTPSE|"
                    Else
                        RegDirf01Tx = "RDTPSE|"
                    End If

                    ' The line layout is tag|provider number|provider name with fElimEsp
                    ' applied|current-year value|prior-year value|.
                    RegDirf01Tx = RegDirf01Tx & CodPrestDirf & "|"
                    RegDirf01Tx = RegDirf01Tx & fElimEsp(nomePrestDirf) & "|"

                    'valor reembolso ano atual
                    sTmp = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(vlrReembAnoAtu, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(vlrReembAnoAtu, "00000000000.00", 0, 0), 2)
                    ' The picture "00000000000.00" gives 11 integer digits, a separator and 2
                    ' decimals. Taking the left 11 and right 2 characters drops the separator, so
                    ' 1234.5 becomes "0000000123450" before fFmtVlr13x2 formats it.
                    sTmp = fFmtVlr13x2(sTmp)
                    RegDirf01Tx = RegDirf01Tx & sTmp & "|"

                    'valor reembolso ano anterior
                    sTmp = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(vlrReembAnoAnt, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(vlrReembAnoAnt, "00000000000.00", 0, 0), 2)
                    ' The prior-year total is turned into the same 13-digit string in the same
                    ' way.
                    sTmp = fFmtVlr13x2(sTmp)
                    RegDirf01Tx = RegDirf01Tx & sTmp & "|"

                    'Grava registro
                    iResult = fGravaDirf(RegDirf01Tx)
                    ' A return of -1 from fGravaDirf ends the function with False. EndFunction
                    ' still closes the recordset, and no further lines are written.
                    If iResult = -1 Then fBuscaReembolsos = False : GoTo EndFunction
                    'voltando contadores para zero
                    vlrReembAnoAtu = 0
                    vlrReembAnoAnt = 0
                End If

                'salvando o código presta que dará quebra no relatório dirf
                CodPrestDirf = "" & rTmp.Fields("finNrInscrPrest").Value
                'salvando o nome do prestador
                nomePrestDirf = "" & rTmp.Fields("finNomePrest").Value

                'valor reembolso ano atual
                vlrReembAnoAtu = vlrReembAnoAtu + oLib.CR_fFormataValor(0 & rTmp.Fields("finVlrReembAnoAtu").Value)

                'valor reembolso ano anterior
                'pode conter os centavos, por isso fazemos assim
                vlrReembAnoAnt = vlrReembAnoAnt + oLib.CR_fFormataValor(0 & rTmp.Fields("finVlrReembAnoAnt").Value)

                'linha abaixo serve para controlar quebra
                InscPrestAux = InscPrest
' Rows that fail the beneficiary check land here, so for them only MoveNext runs.
EndWhile:
                rTmp.MoveNext()
			End While

			'ENTROU NO LOOP, E EXECUTOU PELO MENOS UMA VEZ, APÓS FECHAMENTO DO LOOP, DEVE-SE GRAVAR O ÚLTIMO REGISTRO ENCONTRADO
			'COM A INFORMAÇÃO DO SEGURADO CONTIDA EM InscPrestAux, SEGUINDO A MESMA IDÉIA DA QUEBRA.
            If vlrReembAnoAtu <> 0 Or vlrReembAnoAnt <> 0 Then

                'verificando o código de rund Beneficiário Titular pessoa física ou Benefici.dependente conforme o tipo param vindo do rel
                If pTpBenef = 1 Then
                    ' After the loop, the last provider's totals are still unwritten. They are
                    ' written only if either total is non-zero, so nothing is written when no row
                    ' matched or every amount was zero.
                    RegDirf01Tx = "RTPSE|"
                Else
                    RegDirf01Tx = "RDTPSE|"
                End If

                ' The last line is built exactly like the line written at a break, using the last
                ' row's provider number and name.
                RegDirf01Tx = RegDirf01Tx & CodPrestDirf & "|"
                RegDirf01Tx = RegDirf01Tx & fElimEsp(nomePrestDirf) & "|"

                'valor reembolso ano atual
                sTmp = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(vlrReembAnoAtu, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(vlrReembAnoAtu, "00000000000.00", 0, 0), 2)
                ' The current-year total is formatted the same way as inside the loop.
                sTmp = fFmtVlr13x2(sTmp)
                RegDirf01Tx = RegDirf01Tx & sTmp & "|"

                'valor reembolso ano anterior
                sTmp = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(vlrReembAnoAnt, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(vlrReembAnoAnt, "00000000000.00", 0, 0), 2)
                ' The prior-year total is formatted the same way as inside the loop.
                sTmp = fFmtVlr13x2(sTmp)
                RegDirf01Tx = RegDirf01Tx & sTmp & "|"

                'Grava registro
                iResult = fGravaDirf(RegDirf01Tx)
                ' A write failure on the last line also returns False, through the cleanup at
                ' EndFunction.
                If iResult = -1 Then fBuscaReembolsos = False : GoTo EndFunction
            End If

            ' True is returned even when no row matched the beneficiary and no line was written.
            fBuscaReembolsos = True
        End If
EndFunction:
		' EndFunction is reached on success, on a write failure and from the error handler. The
		' recordset is closed only if Execute produced one.
		If Not rTmp Is Nothing Then rTmp.Close()
		rTmp = Nothing
		Exit Function

		'	    FLUXO DE ERRO
TrataErro:
		'Obtendo erro específico.
		Select Case oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Reembolsos")
			' CR_TrataErros chooses the recovery. A result of 4 retries the failing statement, and
			' 5 continues with the statement after it.
			Case 4
				Resume
			Case 5
				Resume Next
		End Select

		' Any other result from the error handler returns False and resumes at EndFunction so that
		' the recordset is still released.
		fBuscaReembolsos = False
		Resume EndFunction

    End Function
#End Region

    ''' <summary>
    ''' Copies RTPA01 to RTPA14 of oDrfDet into rows 1 to 14 of one column of vtDirfAux. iIdSubGrupo
    ''' 1 to 10 selects column 133 + 3 × (iIdSubGrupo − 1), for example 1 → 133, 5 → 145 and 10 →
    ''' 160, so two columns stay between consecutive targets.
    ''' </summary>
    Private Sub sMoveDepPaPLRAux()
        Select Case iIdSubGrupo
            Case 1
                ' Subgroup 1 fills column 133, and the existing item comments label each target
                ' column.
                vtDirfAux(1, 133) = oDrfDet.RTPA01 : vtDirfAux(2, 133) = oDrfDet.RTPA02 : vtDirfAux(3, 133) = oDrfDet.RTPA03 : vtDirfAux(4, 133) = oDrfDet.RTPA04 : vtDirfAux(5, 133) = oDrfDet.RTPA05 : vtDirfAux(6, 133) = oDrfDet.RTPA06 : vtDirfAux(7, 133) = oDrfDet.RTPA07 : vtDirfAux(8, 133) = oDrfDet.RTPA08 : vtDirfAux(9, 133) = oDrfDet.RTPA09 : vtDirfAux(10, 133) = oDrfDet.RTPA10 : vtDirfAux(11, 133) = oDrfDet.RTPA11 : vtDirfAux(12, 133) = oDrfDet.RTPA12 : vtDirfAux(13, 133) = oDrfDet.RTPA13 : vtDirfAux(14, 133) = oDrfDet.RTPA14 ' PA Pensão Ali.Judicial
            Case 2
                vtDirfAux(1, 136) = oDrfDet.RTPA01 : vtDirfAux(2, 136) = oDrfDet.RTPA02 : vtDirfAux(3, 136) = oDrfDet.RTPA03 : vtDirfAux(4, 136) = oDrfDet.RTPA04 : vtDirfAux(5, 136) = oDrfDet.RTPA05 : vtDirfAux(6, 136) = oDrfDet.RTPA06 : vtDirfAux(7, 136) = oDrfDet.RTPA07 : vtDirfAux(8, 136) = oDrfDet.RTPA08 : vtDirfAux(9, 136) = oDrfDet.RTPA09 : vtDirfAux(10, 136) = oDrfDet.RTPA10 : vtDirfAux(11, 136) = oDrfDet.RTPA11 : vtDirfAux(12, 136) = oDrfDet.RTPA12 : vtDirfAux(13, 136) = oDrfDet.RTPA13 : vtDirfAux(14, 136) = oDrfDet.RTPA14 ' PA Assist.Médica/Odont
            Case 3
                vtDirfAux(1, 139) = oDrfDet.RTPA01 : vtDirfAux(2, 139) = oDrfDet.RTPA02 : vtDirfAux(3, 139) = oDrfDet.RTPA03 : vtDirfAux(4, 139) = oDrfDet.RTPA04 : vtDirfAux(5, 139) = oDrfDet.RTPA05 : vtDirfAux(6, 139) = oDrfDet.RTPA06 : vtDirfAux(7, 139) = oDrfDet.RTPA07 : vtDirfAux(8, 139) = oDrfDet.RTPA08 : vtDirfAux(9, 139) = oDrfDet.RTPA09 : vtDirfAux(10, 139) = oDrfDet.RTPA10 : vtDirfAux(11, 139) = oDrfDet.RTPA11 : vtDirfAux(12, 139) = oDrfDet.RTPA12 : vtDirfAux(13, 139) = oDrfDet.RTPA13 : vtDirfAux(14, 139) = oDrfDet.RTPA14 ' PA Sal.Família
            Case 4
                vtDirfAux(1, 142) = oDrfDet.RTPA01 : vtDirfAux(2, 142) = oDrfDet.RTPA02 : vtDirfAux(3, 142) = oDrfDet.RTPA03 : vtDirfAux(4, 142) = oDrfDet.RTPA04 : vtDirfAux(5, 142) = oDrfDet.RTPA05 : vtDirfAux(6, 142) = oDrfDet.RTPA06 : vtDirfAux(7, 142) = oDrfDet.RTPA07 : vtDirfAux(8, 142) = oDrfDet.RTPA08 : vtDirfAux(9, 142) = oDrfDet.RTPA09 : vtDirfAux(10, 142) = oDrfDet.RTPA10 : vtDirfAux(11, 142) = oDrfDet.RTPA11 : vtDirfAux(12, 142) = oDrfDet.RTPA12 : vtDirfAux(13, 142) = oDrfDet.RTPA13 : vtDirfAux(14, 142) = oDrfDet.RTPA14 ' PA 13Sal.Ant.Refer
            Case 5
                ' Subgroup 5 fills column 145, which is 133 + 3 × 4.
                vtDirfAux(1, 145) = oDrfDet.RTPA01 : vtDirfAux(2, 145) = oDrfDet.RTPA02 : vtDirfAux(3, 145) = oDrfDet.RTPA03 : vtDirfAux(4, 145) = oDrfDet.RTPA04 : vtDirfAux(5, 145) = oDrfDet.RTPA05 : vtDirfAux(6, 145) = oDrfDet.RTPA06 : vtDirfAux(7, 145) = oDrfDet.RTPA07 : vtDirfAux(8, 145) = oDrfDet.RTPA08 : vtDirfAux(9, 145) = oDrfDet.RTPA09 : vtDirfAux(10, 145) = oDrfDet.RTPA10 : vtDirfAux(11, 145) = oDrfDet.RTPA11 : vtDirfAux(12, 145) = oDrfDet.RTPA12 : vtDirfAux(13, 145) = oDrfDet.RTPA13 : vtDirfAux(14, 145) = oDrfDet.RTPA14 ' PA Anuido Reembolso
            Case 6
                vtDirfAux(1, 148) = oDrfDet.RTPA01 : vtDirfAux(2, 148) = oDrfDet.RTPA02 : vtDirfAux(3, 148) = oDrfDet.RTPA03 : vtDirfAux(4, 148) = oDrfDet.RTPA04 : vtDirfAux(5, 148) = oDrfDet.RTPA05 : vtDirfAux(6, 148) = oDrfDet.RTPA06 : vtDirfAux(7, 148) = oDrfDet.RTPA07 : vtDirfAux(8, 148) = oDrfDet.RTPA08 : vtDirfAux(9, 148) = oDrfDet.RTPA09 : vtDirfAux(10, 148) = oDrfDet.RTPA10 : vtDirfAux(11, 148) = oDrfDet.RTPA11 : vtDirfAux(12, 148) = oDrfDet.RTPA12 : vtDirfAux(13, 148) = oDrfDet.RTPA13 : vtDirfAux(14, 148) = oDrfDet.RTPA14 ' PA Previd.Prof.Privada
            Case 7
                vtDirfAux(1, 151) = oDrfDet.RTPA01 : vtDirfAux(2, 151) = oDrfDet.RTPA02 : vtDirfAux(3, 151) = oDrfDet.RTPA03 : vtDirfAux(4, 151) = oDrfDet.RTPA04 : vtDirfAux(5, 151) = oDrfDet.RTPA05 : vtDirfAux(6, 151) = oDrfDet.RTPA06 : vtDirfAux(7, 151) = oDrfDet.RTPA07 : vtDirfAux(8, 151) = oDrfDet.RTPA08 : vtDirfAux(9, 151) = oDrfDet.RTPA09 : vtDirfAux(10, 151) = oDrfDet.RTPA10 : vtDirfAux(11, 151) = oDrfDet.RTPA11 : vtDirfAux(12, 151) = oDrfDet.RTPA12 : vtDirfAux(13, 151) = oDrfDet.RTPA13 : vtDirfAux(14, 151) = oDrfDet.RTPA14 ' PA Fundo Aposent.Ent.Fech.
            Case 8
                vtDirfAux(1, 154) = oDrfDet.RTPA01 : vtDirfAux(2, 154) = oDrfDet.RTPA02 : vtDirfAux(3, 154) = oDrfDet.RTPA03 : vtDirfAux(4, 154) = oDrfDet.RTPA04 : vtDirfAux(5, 154) = oDrfDet.RTPA05 : vtDirfAux(6, 154) = oDrfDet.RTPA06 : vtDirfAux(7, 154) = oDrfDet.RTPA07 : vtDirfAux(8, 154) = oDrfDet.RTPA08 : vtDirfAux(9, 154) = oDrfDet.RTPA09 : vtDirfAux(10, 154) = oDrfDet.RTPA10 : vtDirfAux(11, 154) = oDrfDet.RTPA11 : vtDirfAux(12, 154) = oDrfDet.RTPA12 : vtDirfAux(13, 154) = oDrfDet.RTPA13 : vtDirfAux(14, 154) = oDrfDet.RTPA14 ' PA SEST/SENAT Capital Coletivo
            Case 9
                vtDirfAux(1, 157) = oDrfDet.RTPA01 : vtDirfAux(2, 157) = oDrfDet.RTPA02 : vtDirfAux(3, 157) = oDrfDet.RTPA03 : vtDirfAux(4, 157) = oDrfDet.RTPA04 : vtDirfAux(5, 157) = oDrfDet.RTPA05 : vtDirfAux(6, 157) = oDrfDet.RTPA06 : vtDirfAux(7, 157) = oDrfDet.RTPA07 : vtDirfAux(8, 157) = oDrfDet.RTPA08 : vtDirfAux(9, 157) = oDrfDet.RTPA09 : vtDirfAux(10, 157) = oDrfDet.RTPA10 : vtDirfAux(11, 157) = oDrfDet.RTPA11 : vtDirfAux(12, 157) = oDrfDet.RTPA12 : vtDirfAux(13, 157) = oDrfDet.RTPA13 : vtDirfAux(14, 157) = oDrfDet.RTPA14 ' PA SEST/SENAT Capital Segurador
            Case 10
                ' Subgroup 10 fills column 160, the last target column.
                vtDirfAux(1, 160) = oDrfDet.RTPA01 : vtDirfAux(2, 160) = oDrfDet.RTPA02 : vtDirfAux(3, 160) = oDrfDet.RTPA03 : vtDirfAux(4, 160) = oDrfDet.RTPA04 : vtDirfAux(5, 160) = oDrfDet.RTPA05 : vtDirfAux(6, 160) = oDrfDet.RTPA06 : vtDirfAux(7, 160) = oDrfDet.RTPA07 : vtDirfAux(8, 160) = oDrfDet.RTPA08 : vtDirfAux(9, 160) = oDrfDet.RTPA09 : vtDirfAux(10, 160) = oDrfDet.RTPA10 : vtDirfAux(11, 160) = oDrfDet.RTPA11 : vtDirfAux(12, 160) = oDrfDet.RTPA12 : vtDirfAux(13, 160) = oDrfDet.RTPA13 : vtDirfAux(14, 160) = oDrfDet.RTPA14 ' PA SEST/SENAT Cesta Básica
            ' Any iIdSubGrupo outside 1 to 10 leaves vtDirfAux unchanged.
            Case Else
        End Select
    End Sub
End Class
