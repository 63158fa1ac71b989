' Builds pipe-delimited reimbursement records for a declaration file, and provides helpers for
' picklists, a monthly deduction table and a per-subgroup copy of detail values. fBuscaReembolsos
' reads payroll reimbursement rows, groups them by provider and passes each finished line in
' RegDirf01Tx to fGravaDirf. fCargaDedDep fills vtDedDep for months 1 to 12 from fixed rubric
' data, and sMoveDepPaPLRAux copies the oDrfDet values into a vtDirfAux column chosen by
' iIdSubGrupo. These routines share form-level state (sCodEmp, tbEmpUnif, dtInicio, DtFinal,
' P_EmpRubrica, RegDirf01Tx), which must be set before they are called.
Imports VBLibrary
Imports CR77Lib
Imports CR77LibLogin

Partial Friend Class f76Dirf2017ES : Inherits VBLibrary.VB6Form

#Region "Declarações"
#End Region

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Returns True when no reimbursement rows match or every record is written. Records are written
    ''' per provider for one beneficiary of one plan operator and holder.
    ''' </summary>
    Private Function fBuscaReembolsos(ByVal pTpBenef As Int16, ByVal pCnpjOper As String, ByVal pCpfTitular As String, ByVal pCPFBenef As String, ByVal pNomeBenef As String, ByVal pDataNasc As String) As Boolean

        Dim sSqlR As String = ""

        ' Running totals for the current provider group, kept for the current and previous year.
        ' They are reset after each group is written.
        Dim lVlrReembAnoAtuTmp As Double
        Dim lVlrReembAnoAntTmp As Double

        Dim lCont As Int16
        Dim lRet As Int16

        ' Grouping key of the last counted row. An empty value means no group has started yet, so
        ' the first row never triggers a write.
        Dim sInscrPrestAnt As String = ""
        Dim sInscrPrestAtu As String = ""
        Dim sNomeBenef As String = ""
        Dim sInscrPrest As String = ""
        Dim sNomePrest As String = ""
        Dim sVlrTotal As String = ""

        ' Runtime errors jump to TrataErro, where the error dialog's answer decides whether to
        ' retry, skip the statement or return False.
        On Error GoTo TrataErro

        ' Joins header, provider, detail and core detail rows. Every text literal below has its
        ' single quotes doubled so it stays one SQL string.
        sSqlR = "SELECT FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest, FFDBC.finNomePrest,"
        sSqlR = sSqlR & " FFDB.finCodFornecedor, FFDB.finBenefCPFTitular, FFDB.finBenefCPF,"
        sSqlR = sSqlR & " FFDB.finBenefDataNascimento, FFDB.finCodPessoa, FFDB.finNroDependente, "
        sSqlR = sSqlR & " FFDBC.finVlrReembAnoAtu, FFDBC.finVlrReembAnoAnt"
        sSqlR = sSqlR & " FROM FICHAFINANC_HEADER FFH, PRESTADOR_BENEFICIO PRS, "
        sSqlR = sSqlR & " FICHAFINANC_DETALHE_BENEF FFDB, FICHAFINANC_DETALHE_BENEF_CORE FFDBC"

        ' Without unified processing, only the current company's headers match; otherwise any
        ' company listed in tbEmpUnif from index 1 up matches.
        If chkProcUnif.Value = 0 Then
            sSqlR = sSqlR & " WHERE FFH.fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            ' The OR chain is wrapped in parentheses so the AND conditions that follow apply to
            ' every listed company, not just the last one.
            For lCont = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If lCont = 1 Then
                    sSqlR = sSqlR & " WHERE (FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(lCont), "'", "''") & "'"
                Else
                    sSqlR = sSqlR & " OR FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(lCont), "'", "''") & "'"
                End If
            Next
            sSqlR = sSqlR & ")"
        End If

        ' Header and detail must agree on person and on every payroll key (competence, sheet type,
        ' secondary type, validity start, character).
        sSqlR = sSqlR & " AND FFH.fihCodPessoa = FFDB.finCodPessoa"

        sSqlR = sSqlR & " AND FFH.fihDataCompet = FFDB.finDataCompet"
        sSqlR = sSqlR & " AND FFH.fihTipoFolha = FFDB.finTipoFolha"
        sSqlR = sSqlR & " AND FFH.fihTipoFolhaSecund = FFDB.finTipoFolhaSecund"
        sSqlR = sSqlR & " AND FFH.fihDtInicVigencia = FFDB.finDtInicVigencia"
        sSqlR = sSqlR & " AND FFH.fihCaracFolha = FFDB.finCaracFolha"

        ' Core rows join on the same payroll keys plus dependent number and rubric code, so each
        ' core value belongs to exactly one detail row.
        sSqlR = sSqlR & " AND FFDB.finCodPessoa = FFDBC.finCodPessoa"
        sSqlR = sSqlR & " AND FFDB.finNroDependente = FFDBC.finNroDependente"

        sSqlR = sSqlR & " AND FFDB.finDataCompet = FFDBC.finDataCompet"
        sSqlR = sSqlR & " AND FFDB.finTipoFolha = FFDBC.finTipoFolha"
        sSqlR = sSqlR & " AND FFDB.finTipoFolhaSecund = FFDBC.finTipoFolhaSecund"
        sSqlR = sSqlR & " AND FFDB.finDtInicVigencia = FFDBC.finDtInicVigencia"
        sSqlR = sSqlR & " AND FFDB.finCaracFolha = FFDBC.finCaracFolha"
        sSqlR = sSqlR & " AND FFDB.finCodigoRubrica = FFDBC.finCodigoRubrica"

        ' BETWEEN includes both ends, so payments dated on dtInicio or DtFinal are counted.
        sSqlR = sSqlR & " AND FFDB.finDataPagto BETWEEN " & oLib.CR_FormatData((dtInicio), HSIS.BDClasse)
        sSqlR = sSqlR & " AND " & oLib.CR_FormatData((DtFinal), HSIS.BDClasse)

        sSqlR = sSqlR & " AND FFDB.finCodFornecedor = PRS.prsCodPrestador"
        sSqlR = sSqlR & " AND FFDBC.finTpEvento = 1"
        sSqlR = sSqlR & " AND PRS.prsCGCCompleto = '" & Replace(pCnpjOper, "'", "''") & "'"
        sSqlR = sSqlR & " AND FFDB.finBenefCPFTitular = '" & Replace(pCpfTitular, "'", "''") & "'"

        ' The provider's company is sCodEmp unless P_EmpPrest is "000", in which case providers
        ' registered under "000" are used.
        If P_EmpPrest <> "000" Then
            sSqlR = sSqlR & " AND PRS.prsCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            sSqlR = sSqlR & " AND PRS.prsCodEmpresa = '" & Replace(P_EmpPrest, "'", "''") & "'"
        End If

        ' Sorting by inscription type and number keeps each provider's rows adjacent, which the
        ' control break in the loop depends on.
        sSqlR = sSqlR & " ORDER BY FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest asc"
        Dim rs As ADODB.Recordset = HSIS.BDConexao.Execute(sSqlR)

        ' An empty result is not an error: the function reports success and writes nothing.
        If rs.EOF Then
            fBuscaReembolsos = True
            GoTo TrataFim
        Else
            sInscrPrestAnt = ""
            sInscrPrestAtu = ""

            Do While Not rs.EOF

                ' With a CPF given, rows are matched on the beneficiary CPF; otherwise the
                ' beneficiary's name is looked up and compared with pNomeBenef. Rows that do not
                ' match go straight to TrataPx without touching totals or the key.
                If pCPFBenef <> "" Then
                    If pCPFBenef <> rs.Fields("finBenefCPF").Value Then
                        GoTo TrataPx
                    End If
                Else
                    ' Dependent number 0 is looked up as the person; any other number is looked up
                    ' as that person's dependent.
                    If rs.Fields("finNroDependente").Value = 0 Then
                        sNomeBenef = oModObj.CR_fGetNomePessoa(rs.Fields("finCodPessoa").Value)
                    Else
                        sNomeBenef = oModObj.CR_fGetNomeDependente(rs.Fields("finCodPessoa").Value, rs.Fields("finNroDependente").Value)
                    End If
                    If sNomeBenef <> pNomeBenef Then
                        GoTo TrataPx
                    End If
                End If

                ' The key combines inscription type and number, so a change in either one starts a
                ' new group.
                If rs.Fields("finTpInscrPrest").Value = 1 Then
                    sInscrPrestAtu = "1" & rs.Fields("finNrInscrPrest").Value
                Else
                    sInscrPrestAtu = "2000" & rs.Fields("finNrInscrPrest").Value
                End If

                ' A key change with an earlier group pending writes that earlier group first.
                ' sInscrPrest and sNomePrest still hold the previous row's values here because
                ' they are only updated after this block.
                If sInscrPrestAtu <> sInscrPrestAnt And sInscrPrestAnt <> "" Then

                    ' pTpBenef 1 selects the RTPSE tag; any other value selects RDTPSE.
                    If pTpBenef = 1 Then
                        RegDirf01Tx = "RTPSE|"
                    Else
                        RegDirf01Tx = "RDTPSE|"
                    End If

                    RegDirf01Tx = RegDirf01Tx & sInscrPrest & "|"
                    RegDirf01Tx = RegDirf01Tx & fElimEsp(sNomePrest) & "|"

                    ' The pattern gives 11 integer digits, a separator and 2 decimals; joining the
                    ' left 11 and right 2 characters drops the separator. For example, 1234.5
                    ' becomes 00000001234.50 and then 0000000123450 before fFmtVlr13x2 is applied.
                    sVlrTotal = Strings.Left(VB6Methods.Format6(lVlrReembAnoAtuTmp, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(lVlrReembAnoAtuTmp, "00000000000.00", 0, 0), 2)
                    sVlrTotal = fFmtVlr13x2(sVlrTotal)

                    RegDirf01Tx = RegDirf01Tx & sVlrTotal & "|"

                    sVlrTotal = Strings.Left(VB6Methods.Format6(lVlrReembAnoAntTmp, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(lVlrReembAnoAntTmp, "00000000000.00", 0, 0), 2)
                    sVlrTotal = fFmtVlr13x2(sVlrTotal)

                    RegDirf01Tx = RegDirf01Tx & sVlrTotal & "|"

                    ' fGravaDirf returning -1 stops the whole search with False. The recordset is
                    ' still closed at TrataFim.
                    lRet = fGravaDirf(RegDirf01Tx)
                    If lRet = -1 Then
                        fBuscaReembolsos = False
                        GoTo TrataFim
                    End If

                    ' Totals restart at zero so the current row is the first amount of the new
                    ' group.
                    lVlrReembAnoAtuTmp = 0
                    lVlrReembAnoAntTmp = 0

                End If

                ' Concatenating with an empty string makes these values text for the record. They
                ' become the name and number written when this group closes.
                sInscrPrest = "" & rs.Fields("finNrInscrPrest").Value
                sNomePrest = "" & rs.Fields("finNomePrest").Value

                ' The leading 0 turns an empty field into "0" before conversion, so missing
                ' amounts add nothing.
                lVlrReembAnoAtuTmp = lVlrReembAnoAtuTmp + oLib.CR_fFormataValor(0 & rs.Fields("finVlrReembAnoAtu").Value)
                lVlrReembAnoAntTmp = lVlrReembAnoAntTmp + oLib.CR_fFormataValor(0 & rs.Fields("finVlrReembAnoAnt").Value)

                sInscrPrestAnt = sInscrPrestAtu

' Both matched and skipped rows reach this point, so the recordset always advances and the loop
' ends at EOF.
TrataPx:

                rs.MoveNext()

            Loop

            ' The last group is written only if one of its totals is nonzero. If the filter
            ' skipped every row, both totals stay zero, nothing is written, and the function still
            ' returns True.
            If lVlrReembAnoAtuTmp <> 0 Or lVlrReembAnoAntTmp <> 0 Then
                If pTpBenef = 1 Then
                    RegDirf01Tx = "RTPSE|"
                Else
                    RegDirf01Tx = "RDTPSE|"
                End If

                RegDirf01Tx = RegDirf01Tx & sInscrPrest & "|"
                RegDirf01Tx = RegDirf01Tx & fElimEsp(sNomePrest) & "|"

                sVlrTotal = Strings.Left(VB6Methods.Format6(lVlrReembAnoAtuTmp, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(lVlrReembAnoAtuTmp, "00000000000.00", 0, 0), 2)
                sVlrTotal = fFmtVlr13x2(sVlrTotal)

                RegDirf01Tx = RegDirf01Tx & sVlrTotal & "|"

                sVlrTotal = Strings.Left(VB6Methods.Format6(lVlrReembAnoAntTmp, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(lVlrReembAnoAntTmp, "00000000000.00", 0, 0), 2)
                sVlrTotal = fFmtVlr13x2(sVlrTotal)

                RegDirf01Tx = RegDirf01Tx & sVlrTotal & "|"

                lRet = fGravaDirf(RegDirf01Tx)
                If lRet = -1 Then
                    fBuscaReembolsos = False
                    GoTo TrataFim
                End If

            End If

            fBuscaReembolsos = True
        End If

' Shared exit for success, write failure and handled errors; it closes the recordset if one was
' opened.
TrataFim:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

TrataErro:

        ' Retry re-runs the failing statement and Ignore continues after it; any other answer
        ' makes the function return False and clean up.
        lRet = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Busca Reembolsos")
        Select Case lRet
            Case MsgBoxResult.Retry
                Resume

            Case MsgBoxResult.Ignore
                Resume Next

        End Select
        fBuscaReembolsos = False
        Resume TrataFim

    End Function

#Region "PickLists"
    ''' <summary>
    ''' Points the picklist at the current connection and defaults it to a table list tagged with
    ''' the button index before index-specific settings are applied.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)

        Me.MousePointer = 11

        Me.PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        Me.PL1.DBConexao = CR77LibLogin.HSIS.BDConexao

        Me.PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLTabela
        Me.PL1.Indice = Index

        ' Only index 4 sets a title, fields and source; any other index opens the picklist with
        ' just the defaults above.
        Select Case Index

            Case 4

                Me.PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLTabela
                Me.PL1.Titulo = "Grupos de Rubricas"
                Me.PL1.Campo1 = "grpCodGrupo"
                Me.PL1.Campo2 = "grpDenominacao"
                ' Rubric groups are limited to the rubric company P_EmpRubrica.
                Me.PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
                Me.PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"

        End Select

        Me.PL1.Ativa()

    End Sub
#End Region

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click

        Me.MousePointer = 11

        ' FormChamador is set before Show so the value is already in place when the form opens.
        f76DirfEspImp.FormChamador = 1
        f76DirfEspImp.Show(0, Nothing)
        Me.Refresh()
        Me.MousePointer = 0

    End Sub

    ''' <summary>
    ''' Fills vtDedDep(1 to 12) with the monthly value of fixed rubric 051. Returns 0 when every
    ''' month has a nonzero value and -1 (after message 294) when any month is still zero or an
    ''' unretried error occurs.
    ''' </summary>
    Private Function fCargaDedDep()
        Dim sSql As String = ""
        Dim lCont As Int16
        Dim lRet As Int16

        On Error GoTo TrataErro

        ' Slot 0 is unused; months are indexed 1 to 12.
        ReDim vtDedDep(12)
        For lCont = 1 To 12
            vtDedDep(lCont) = 0
        Next

        ' Only enabled entries of the rubric company whose validity starts on or before DtFinal
        ' are candidates.
        sSql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
        sSql = sSql & " AND rfxCodigoRubrica=051"
        sSql = sSql & " AND rfxDtInicioVigencia<=" & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        sSql = sSql & " AND rfxHabilitado='1'"
        ' Newest validity first, so later entries claim their months before older ones can.
        sSql = sSql & " ORDER BY rfxDtInicioVigencia DESC"
        Dim rsRF As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)

        Dim lMesDtFinal As Int16
        If Not rsRF.EOF Then
            Do While Not rsRF.EOF
                ' Both dates are formatted as yyyy/mm/dd so that comparing the text gives the same
                ' order as comparing the dates. An entry that started before dtInicio covers the
                ' year from month 1.
                If VB6Methods.Format6(rsRF.Fields!rfxDtInicioVigencia.Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    lMesDtFinal = 1
                Else
                    lMesDtFinal = DateAndTime.Month(rsRF.Fields!rfxDtInicioVigencia.Value)
                End If
                ' Months are filled from December back to the start month, and only where still
                ' zero. For example, an entry starting in month 7 fills 7 to 12; an older entry
                ' starting before dtInicio then fills only 1 to 6. An entry whose value is 0
                ' leaves its months open for older entries.
                For lCont = 12 To lMesDtFinal Step -1
                    If vtDedDep(lCont) = 0 Then
                        vtDedDep(lCont) = oLib.CR_fFormataValor(rsRF.Fields!rfxValor.Value)
                    End If
                Next

                rsRF.MoveNext()
                ' Yields to the message loop between records so the form stays responsive.
                VB6Methods.DoEvents6()
            Loop
        End If

        ' Any month left at zero fails the whole load, not just that month.
        fCargaDedDep = 0
        For lCont = 1 To 12
            If vtDedDep(lCont) = 0 Then
                lRet = oErr.CR_Msg(294, 64, "Crítica")
                fCargaDedDep = -1
                Exit For
            End If
        Next

TrataFim:
        If Not (rsRF Is Nothing) Then
            rsRF.Close()
        End If
        rsRF = Nothing

        Exit Function

TrataErro:
        ' Same dialog-driven recovery as in fBuscaReembolsos; abandoning the load returns -1.
        lRet = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Dedução por Dependente")
        Select Case lRet
            Case MsgBoxResult.Retry
                Resume

            Case MsgBoxResult.Ignore
                Resume Next

        End Select
        fCargaDedDep = -1
        Resume TrataFim

    End Function

    ''' <summary>
    ''' Copies the fourteen oDrfDet RTPA values into rows 1 to 14 of one vtDirfAux column. Subgroup
    ''' n maps to column 133 + 3 × (n − 1), for example subgroup 4 to column 142 and subgroup 10 to
    ''' column 160.
    ''' </summary>
    Private Sub sMoveDepPaPLRAux()
        ' Only subgroups 1 to 10 are mapped; any other iIdSubGrupo leaves vtDirfAux unchanged.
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
                'Início VTNKTQ-12349 02/2023
                vtDirfAux(14, 157) = oDrfDet.RTPA14
                'Fim VTNKTQ-12349 02/2023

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
                'Início VTNKTQ-12349 02/2023
                vtDirfAux(14, 160) = oDrfDet.RTPA14
                'Fim VTNKTQ-12349 02/2023


        End Select

    End Sub

End Class
