' Writes pipe-delimited lines of current-year and previous-year amounts, one per provider, for a
' single beneficiary, and copies one subgroup's fourteen values into a fixed column of the
' auxiliary array. fBuscaReembolsos builds one SQL query over the header, detail, core and
' provider tables, filtered by company, payment date range, operator CNPJ and holder CPF. It keeps
' only the rows for the requested beneficiary and sums them per provider registration, sending
' each finished line through fGravaDirf. Both methods depend on form-level state: sCodEmp,
' tbEmpUnif, chkProcUnif, dtInicio, DtFinal, P_EmpPrest and RegDirf01Tx for the query and output,
' and iIdSubGrupo and oDrfDet for the array copy.
Partial Friend Class f76Dirf2017RRA
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns True when the query finds no rows or every line is written, and False when
    ''' fGravaDirf returns -1 or an error is not resumed. pTpBenef = 1 selects the "RTPSE|" prefix
    ''' and any other value selects "RDTPSE|". A non-empty pCPFBenef picks the beneficiary by CPF,
    ''' otherwise pNomeBenef is matched against the looked-up name.
    ''' </summary>
    Private Function fBuscaReembolsos(ByVal pTpBenef As Short, ByVal pCnpjOper As String, ByVal pCpfTitular As String, ByVal pCPFBenef As String, ByVal pNomeBenef As String, ByVal pDataNasc As String) As Boolean
        Dim sSql As String
        Dim iCont As Short
        Dim iRetorno As Short
        Dim sNomeFam As String
        Dim sCPFAnt As String
        Dim sInscPrestAnt As String
        Dim sInscPrest As String
        Dim sNomePrest As String
        Dim sCompl As String
        Dim dVlrReembAnoAtu As Double
        Dim dVlrReembAnoAnt As Double
        Dim rRegs As ADODB.Recordset

        On Error GoTo Trata_Erro

        ' The four tables are joined on the payroll keys (person, competence date, payroll type,
        ' secondary type, validity start, payroll character), and the core table is also joined on
        ' dependent number and rubric code.
        sSql = "SELECT FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest, FFDBC.finNomePrest,"
        sSql = sSql & " FFDB.finCodFornecedor, FFDB.finBenefCPFTitular, FFDB.finBenefCPF,"
        sSql = sSql & " FFDB.finBenefDataNascimento, FFDB.finCodPessoa, FFDB.finNroDependente, "
        sSql = sSql & " FFDBC.finVlrReembAnoAtu, FFDBC.finVlrReembAnoAnt"
        sSql = sSql & " FROM FICHAFINANC_HEADER FFH, PRESTADOR_BENEFICIO PRS, "
        sSql = sSql & " FICHAFINANC_DETALHE_BENEF FFDB, FICHAFINANC_DETALHE_BENEF_CORE FFDBC"

        ' With the box unchecked only sCodEmp is used. Otherwise every entry of tbEmpUnif from
        ' index 1 to UBound is ORed inside parentheses, so element 0 is never used. For example,
        ' entries A and B give " WHERE (FFH.fihCodEmpresa = 'A' OR FFH.fihCodEmpresa = 'B')". Each
        ' value has its single quotes doubled before it goes into the literal.
        If chkProcUnif.Value = 0 Then
            sSql = sSql & " WHERE FFH.fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For iCont = 1 To UBound(tbEmpUnif)
                If iCont = 1 Then
                    sSql = sSql & " WHERE (FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
                Else
                    sSql = sSql & " OR FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
                End If
            Next
            sSql = sSql & ")"
        End If
        ' Every later condition starts with AND, so it relies on the WHERE clause opened in the
        ' branch above.
        sSql = sSql & " AND FFH.fihCodPessoa = FFDB.finCodPessoa"
        sSql = sSql & " AND FFH.fihDataCompet = FFDB.finDataCompet"
        sSql = sSql & " AND FFH.fihTipoFolha = FFDB.finTipoFolha"
        sSql = sSql & " AND FFH.fihTipoFolhaSecund = FFDB.finTipoFolhaSecund"
        sSql = sSql & " AND FFH.fihDtInicVigencia = FFDB.finDtInicVigencia"
        sSql = sSql & " AND FFH.fihCaracFolha = FFDB.finCaracFolha"
        sSql = sSql & " AND FFDB.finCodPessoa = FFDBC.finCodPessoa"
        sSql = sSql & " AND FFDB.finNroDependente = FFDBC.finNroDependente"
        sSql = sSql & " AND FFDB.finDataCompet = FFDBC.finDataCompet"
        sSql = sSql & " AND FFDB.finTipoFolha = FFDBC.finTipoFolha"
        sSql = sSql & " AND FFDB.finTipoFolhaSecund = FFDBC.finTipoFolhaSecund"
        sSql = sSql & " AND FFDB.finDtInicVigencia = FFDBC.finDtInicVigencia"
        sSql = sSql & " AND FFDB.finCaracFolha = FFDBC.finCaracFolha"
        sSql = sSql & " AND FFDB.finCodigoRubrica = FFDBC.finCodigoRubrica"
        ' BETWEEN includes both ends of the range, and CR_FormatData renders both dates for the
        ' connection's database class.
        sSql = sSql & " AND FFDB.finDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
        sSql = sSql & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        sSql = sSql & " AND FFDB.finCodFornecedor = PRS.prsCodPrestador"
        sSql = sSql & " AND FFDBC.finTpEvento = 1"
        sSql = sSql & " AND PRS.prsCGCCompleto = '" & Replace(pCnpjOper, "'", "''") & "'"
        sSql = sSql & " AND FFDB.finBenefCPFTitular = '" & Replace(pCpfTitular, "'", "''") & "'"
        ' Provider rows are limited to company sCodEmp unless P_EmpPrest is "000", in which case
        ' only providers registered under "000" match.
        If CR77Lib.P_EmpPrest <> "000" Then
            sSql = sSql & " AND PRS.prsCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            sSql = sSql & " AND PRS.prsCodEmpresa = '" & Replace(CR77Lib.P_EmpPrest, "'", "''") & "'"
        End If

        ' Rows from the same provider come out next to each other in this order, and the control
        ' break at the key comparison below depends on that, because it only compares each row
        ' with the previous kept row.
        sSql = sSql & " ORDER BY FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest asc"

        rRegs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        ' An empty result is not an error: nothing is written and the function reports success.
        If rRegs.EOF Then
            fBuscaReembolsos = True
            GoTo Sai_Funcao
        Else
            sInscPrestAnt = ""
            sInscPrest = ""
            Do While Not rRegs.EOF
                ' When a CPF is given, rows for any other beneficiary CPF are skipped. When it is
                ' empty, the name comes from the person record for dependent number 0 and from the
                ' dependent record otherwise, and it must equal pNomeBenef exactly for the row to
                ' be kept.
                If pCPFBenef <> "" Then
                    If pCPFBenef = rRegs.Fields("finBenefCPF").Value Then
                    Else
                        GoTo Proximo
                    End If
                Else
                    If rRegs.Fields("finNroDependente").Value = 0 Then
                        sNomeFam = CR77Lib.oModObj.CR_fGetNomePessoa(rRegs.Fields("finCodPessoa").Value)
                    Else
                        sNomeFam = CR77Lib.oModObj.CR_fGetNomeDependente(rRegs.Fields("finCodPessoa").Value, rRegs.Fields("finNroDependente").Value)
                    End If

                    If sNomeFam <> pNomeBenef Then
                        GoTo Proximo
                    End If
                End If

                ' The grouping key prefixes the registration number with "1" for type 1 and with
                ' "2000" for any other type. For example, number 123 gives "1123" or "2000123", so
                ' equal numbers of different types stay in separate groups. The key is only used
                ' to detect a change; the written line carries the bare number.
                If rRegs.Fields("finTpInscrPrest").Value = 1 Then
                    sInscPrest = "1" & rRegs.Fields("finNrInscrPrest").Value
                Else
                    sInscPrest = "2000" & rRegs.Fields("finNrInscrPrest").Value
                End If

                ' When the key changes and an earlier group exists, that group's totals are
                ' written before the current row is added. The first kept row finds sInscPrestAnt
                ' empty, so nothing is written for it.
                If sInscPrest <> sInscPrestAnt And sInscPrestAnt <> "" Then

                    If pTpBenef = 1 Then
                        RegDirf01Tx = "RTPSE|"
                    Else
                        RegDirf01Tx = "RDTPSE|"
                    End If

                    RegDirf01Tx = RegDirf01Tx & sCPFAnt & "|"
                    RegDirf01Tx = RegDirf01Tx & fElimEsp(sNomePrest) & "|"
                    ' The 14-character mask is split into its first 11 and last 2 characters,
                    ' which drops the single separator character whatever the culture prints. For
                    ' example, 1234.5 gives "00000001234.50", and the result is "0000000123450".
                    sCompl = Strings.Left(Format(dVlrReembAnoAtu, "00000000000.00"), 11) & Strings.Right(Format(dVlrReembAnoAtu, "00000000000.00"), 2)
                    RegDirf01Tx = RegDirf01Tx & fFmtVlr13x2(sCompl) & "|"
                    sCompl = Strings.Left(Format(dVlrReembAnoAnt, "00000000000.00"), 11) & Strings.Right(Format(dVlrReembAnoAnt, "00000000000.00"), 2)
                    RegDirf01Tx = RegDirf01Tx & fFmtVlr13x2(sCompl) & "|"

                    ' A return of -1 from fGravaDirf stops the whole search at once, leaving the
                    ' remaining groups unwritten.
                    iRetorno = fGravaDirf(RegDirf01Tx)

                    If iRetorno = -1 Then
                        fBuscaReembolsos = False
                        GoTo Sai_Funcao
                    End If
                    ' The totals are cleared after the flush so the current row starts the new
                    ' group from zero in the lines that follow.
                    dVlrReembAnoAtu = 0
                    dVlrReembAnoAnt = 0
                End If

                ' These hold the last kept row's provider number and name, and they are what the
                ' next flush writes. Prefixing "" turns a DBNull field into an empty string.
                sCPFAnt = "" & rRegs.Fields("finNrInscrPrest").Value
                sNomePrest = "" & rRegs.Fields("finNomePrest").Value
                ' Concatenating 0 in front makes the argument a string that starts with a digit,
                ' so a DBNull amount becomes "0" instead of failing the conversion.
                dVlrReembAnoAtu = dVlrReembAnoAtu + CR77Lib.oLib.CR_fFormataValor(0 & rRegs.Fields("finVlrReembAnoAtu").Value)
                dVlrReembAnoAnt = dVlrReembAnoAnt + CR77Lib.oLib.CR_fFormataValor(0 & rRegs.Fields("finVlrReembAnoAnt").Value)
                sInscPrestAnt = sInscPrest
' Skipped rows jump here, so they change neither the totals nor the previous-key tracking.
Proximo:
                rRegs.MoveNext()
            Loop

            ' The last group is flushed after the loop, but only when one of its totals is
            ' non-zero. Groups flushed inside the loop are written even when both sums are zero.
            ' If no row matched the beneficiary, both totals stay 0 and nothing is written.
            If dVlrReembAnoAtu <> 0 Or dVlrReembAnoAnt <> 0 Then
                If pTpBenef = 1 Then
                    RegDirf01Tx = "RTPSE|"
                Else
                    RegDirf01Tx = "RDTPSE|"
                End If
                RegDirf01Tx = RegDirf01Tx & sCPFAnt & "|"
                RegDirf01Tx = RegDirf01Tx & fElimEsp(sNomePrest) & "|"
                sCompl = Strings.Left(Format(dVlrReembAnoAtu, "00000000000.00"), 11) & Strings.Right(Format(dVlrReembAnoAtu, "00000000000.00"), 2)
                RegDirf01Tx = RegDirf01Tx & fFmtVlr13x2(sCompl) & "|"
                sCompl = Strings.Left(Format(dVlrReembAnoAnt, "00000000000.00"), 11) & Strings.Right(Format(dVlrReembAnoAnt, "00000000000.00"), 2)
                RegDirf01Tx = RegDirf01Tx & fFmtVlr13x2(sCompl) & "|"
                iRetorno = fGravaDirf(RegDirf01Tx)
                If iRetorno = -1 Then
                    fBuscaReembolsos = False
                    GoTo Sai_Funcao
                End If
            End If
            fBuscaReembolsos = True

        End If

' Every exit, including the error path, passes through here, so the recordset is closed once
' whenever it was opened.
Sai_Funcao:
        If rRegs Is Nothing Then
        Else
            rRegs.Close()
        End If
        rRegs = Nothing
        Exit Function

Trata_Erro:
        ' CR_TrataErros decides the retry. A return of 4 re-executes the failing statement, 5
        ' continues with the statement after it, and any other value ends the function with False
        ' through the cleanup block.
        iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Reembolsos")
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fBuscaReembolsos = False
        Resume Sai_Funcao

    End Function

    ''' <summary>
    ''' Copies RTPA01 through RTPA14 of oDrfDet into rows 1 to 14 of one column of vtDirfAux. The
    ''' column is 133 + 3 × (iIdSubGrupo − 1), so subgroup 4 writes column 142 and subgroup 10
    ''' writes column 160. Any iIdSubGrupo outside 1 to 10 leaves the array unchanged. The two
    ''' columns between each pair of targets are not touched here.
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
