' Builds pipe-delimited reimbursement records for one beneficiary and writes them out, and resets
' a shared record object to zero. fBuscaReembolsos runs one query over payroll header, beneficiary
' detail and provider tables, filtered by company, payment period, operator CNPJ and holder CPF.
' It keeps the rows that match the requested beneficiary and sums current-year and prior-year
' amounts per provider. Each provider's totals become one record in the shared RegDirf01Tx, which
' is passed to fGravaDirf. The query uses the form's shared sCodEmp, tbEmpUnif, chkProcUnif,
' dtInicio and DtFinal, so those must be set before the call. sAlimCamposSemValor5952 only writes
' zeros and an empty text into oDrf.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary

Partial Friend Class f76Dirf2018RRA
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns True when the query finds no rows or every provider record is written. Returns False
    ''' when fGravaDirf reports -1 or the error handler gives up. pTpBenef = 1 makes records start
    ''' with "RTPSE|", and any other value makes them start with "RDTPSE|". A non-blank pCPFBenef
    ''' selects rows by exact CPF. A blank one selects rows by comparing looked-up names with
    ''' pNomeBenef, and pDataNasc is not read.
    ''' </summary>
    Private Function fBuscaReembolsos(ByVal pTpBenef As Short, _
                                  ByVal pCnpjOper As String, _
                                  ByVal pCpfTitular As String, _
                                  ByVal pCPFBenef As String, _
                                  ByVal pNomeBenef As String, _
                                  ByVal pDataNasc As String) As Boolean
        Dim sSql As String = ""
        Dim nCount, iCodErr As Short
        Dim vVlrAnoAtu, vVlrAnoAnt As Double
        Dim sNomeBenef As String = ""
        Dim sCodInscr As String = ""
        Dim sCodInscrAnt As String = ""
        Dim sTipoFolhaAnt As String = ""
        Dim sNomePrest As String = ""
        Dim sCodPrest As String = ""
        Dim rsReembolso As Recordset
        Dim sVlr As String = ""
        On Error GoTo TrataErro
        sSql = "SELECT FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest, FFDBC.finNomePrest,"
        sSql = sSql & " FFDB.finCodFornecedor, FFDB.finBenefCPFTitular, FFDB.finBenefCPF,"
        sSql = sSql & " FFDB.finBenefDataNascimento, FFDB.finCodPessoa, FFDB.finNroDependente, "
        sSql = sSql & " FFDBC.finVlrReembAnoAtu, FFDBC.finVlrReembAnoAnt"
        sSql = sSql & " FROM FICHAFINANC_HEADER FFH, PRESTADOR_BENEFICIO PRS, "
        sSql = sSql & " FICHAFINANC_DETALHE_BENEF FFDB, FICHAFINANC_DETALHE_BENEF_CORE FFDBC"
        ' Unchecked filters on the single sCodEmp. Checked builds an OR list over tbEmpUnif from
        ' index 1 and wraps it in parentheses so the ANDs that follow apply to the whole list,
        ' e.g. two companies A and B give "WHERE (FFH.fihCodEmpresa = 'A' OR FFH.fihCodEmpresa =
        ' 'B')". Every literal has its apostrophes doubled so they stay inside the quotes.
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            sSql = sSql & " WHERE FFH.fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For nCount = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If nCount = 1 Then
                    sSql = sSql & " WHERE (FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(nCount), "'", "''") & "'"
                Else
                    sSql = sSql & " OR FFH.fihCodEmpresa = '" & Replace(tbEmpUnif(nCount), "'", "''") & "'"
                End If
            Next nCount
            sSql = sSql & ")"
        End If
        ' The header joins the beneficiary detail on six key columns, and the detail joins the
        ' core rows on those same six plus dependent number and rubric code.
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
        ' Both ends of the payment-date range go through CR_FormatData with the connection's
        ' database class, so the date literal matches that database's syntax.
        sSql = sSql & " AND FFDB.finDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
        sSql = sSql & " AND " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        sSql = sSql & " AND FFDB.finCodFornecedor = PRS.prsCodPrestador"
        sSql = sSql & " AND FFDBC.finTpEvento = 1"
        sSql = sSql & " AND PRS.prsCGCCompleto = '" & Replace(Trim(pCnpjOper), "'", "''") & "'"
        sSql = sSql & " AND FFDB.finBenefCPFTitular = '" & Replace(Trim(pCpfTitular), "'", "''") & "'"
        ' When P_EmpPrest is not "000", providers are filtered by the current company. Otherwise
        ' they are filtered by "000" itself.
        If CR77Lib.P_EmpPrest <> "000" Then
            sSql = sSql & " AND PRS.prsCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            sSql = sSql & " AND PRS.prsCodEmpresa = '" & Replace(CR77Lib.P_EmpPrest, "'", "''") & "'"
        End If
        ' Sorting by inscription type and then number keeps each provider's rows together. The
        ' loop depends on this, because it closes a group only when the provider key changes from
        ' one kept row to the next.
        sSql = sSql & " ORDER BY FFDBC.finTpInscrPrest, FFDBC.finNrInscrPrest asc"

        rsReembolso = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
        ' An empty result counts as success, and nothing is written.
        If rsReembolso.EOF Then
            fBuscaReembolsos = True
            GoTo Sair
        End If

        ' An empty previous key means no group is open yet, so the first kept row never triggers a
        ' write.
        sCodInscrAnt = ""
        sTipoFolhaAnt = ""
        Do While Not rsReembolso.EOF
            If Trim(pCPFBenef) <> "" Then
                If pCPFBenef <> rsReembolso.Fields("finBenefCPF").Value Then
                    GoTo FimDoLoop
                End If
            Else
                ' Dependent number 0 means the row belongs to the holder, whose name comes from
                ' the person lookup. Any other number uses the dependent lookup. A row is kept
                ' only when the name equals pNomeBenef exactly.
                If rsReembolso.Fields("finNroDependente").Value = 0 Then
                    sNomeBenef = CR77Lib.oModObj.CR_fGetNomePessoa(CLng(rsReembolso.Fields("finCodPessoa").Value))
                Else
                    sNomeBenef = CR77Lib.oModObj.CR_fGetNomeDependente( _
                                CInt(rsReembolso.Fields("finCodPessoa").Value), _
                                CShort(rsReembolso.Fields("finNroDependente").Value))
                End If
                If sNomeBenef <> pNomeBenef Then
                    GoTo FimDoLoop
                End If
            End If

            ' Builds the key that detects a change of provider, e.g. type 1 with number 123 gives
            ' "1123", and type 2 with number 123 gives "2000123". The written record carries the
            ' raw number from sCodPrest, not this key.
            If rsReembolso.Fields("finTpInscrPrest").Value = 1 Then
                sCodInscr = "1" & rsReembolso.Fields("finNrInscrPrest").Value
            Else
                sCodInscr = "2000" & rsReembolso.Fields("finNrInscrPrest").Value
            End If

            ' The provider changed while a group was open, so the previous provider's totals are
            ' written before this row is added. sCodPrest and sNomePrest still hold the previous
            ' row's values because they are reassigned only after this block.
            If sCodInscr <> sCodInscrAnt And sCodInscrAnt <> "" Then
                If pTpBenef = 1 Then
                    RegDirf01Tx = "RTPSE|"
                Else
                    RegDirf01Tx = "RDTPSE|"
                End If

                RegDirf01Tx = RegDirf01Tx & sCodPrest & "|"
                RegDirf01Tx = RegDirf01Tx & fElimEsp(sNomePrest) & "|"
                ' Format6 gives 11 integer digits, the decimal separator and 2 decimals. Left 11
                ' plus Right 2 drop the separator, e.g. 1234.5 becomes "00000001234.50" and then
                ' "0000000123450", which is handed to fFmtVlr13x2.
                sVlr = VB.Left(VB6Methods.Format6(vVlrAnoAtu, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(vVlrAnoAtu, "00000000000.00", 0, 0), 2)
                sVlr = fFmtVlr13x2(sVlr)
                RegDirf01Tx = RegDirf01Tx & sVlr & "|"
                sVlr = VB.Left(VB6Methods.Format6(vVlrAnoAnt, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(vVlrAnoAnt, "00000000000.00", 0, 0), 2)
                sVlr = fFmtVlr13x2(sVlr)

                RegDirf01Tx = RegDirf01Tx & sVlr & "|"

                ' A result of -1 from fGravaDirf stops the whole search with False, and later
                ' providers are not written.
                iCodErr = fGravaDirf(RegDirf01Tx)
                If iCodErr = -1 Then
                    fBuscaReembolsos = False
                    GoTo Sair
                End If
                ' Zeroing the sums here means the current row starts the new provider's totals
                ' from nothing.
                vVlrAnoAtu = 0 : vVlrAnoAnt = 0
            End If

            ' Captured from every kept row, so a write always uses the last kept row of the group
            ' for the provider number and name.
            sCodPrest = "" & rsReembolso.Fields("finNrInscrPrest").Value
            sNomePrest = "" & rsReembolso.Fields("finNomePrest").Value

            ' Prefixing "0" turns a Null or empty field into "0" before CR_fFormataValor converts
            ' it, and a value such as "15.2" becomes "015.2". Both the current-year and prior-year
            ' sums grow by one row each pass.
            vVlrAnoAtu = vVlrAnoAtu + CR77Lib.oLib.CR_fFormataValor(0 & rsReembolso.Fields("finVlrReembAnoAtu").Value)
            vVlrAnoAnt = vVlrAnoAnt + CR77Lib.oLib.CR_fFormataValor(0 & rsReembolso.Fields("finVlrReembAnoAnt").Value)

            ' Only kept rows reach this point. Skipped rows jump to FimDoLoop without changing the
            ' previous key, so they never split or close a group.
            sCodInscrAnt = sCodInscr
FimDoLoop:
            rsReembolso.MoveNext()
        Loop
        ' Writes the last open group. Unlike the writes inside the loop, this one happens only
        ' when at least one of the two totals is nonzero. If both are zero, the last provider
        ' produces no record.
        If vVlrAnoAtu <> 0 Or vVlrAnoAnt <> 0 Then
            If pTpBenef = 1 Then
                RegDirf01Tx = "RTPSE|"
            Else
                RegDirf01Tx = "RDTPSE|"
            End If

            RegDirf01Tx = RegDirf01Tx & sCodPrest & "|"
            RegDirf01Tx = RegDirf01Tx & fElimEsp(sNomePrest) & "|"
            sVlr = VB.Left(VB6Methods.Format6(vVlrAnoAtu, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(vVlrAnoAtu, "00000000000.00", 0, 0), 2)
            sVlr = fFmtVlr13x2(sVlr)
            RegDirf01Tx = RegDirf01Tx & sVlr & "|"
            sVlr = VB.Left(VB6Methods.Format6(vVlrAnoAnt, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(vVlrAnoAnt, "00000000000.00", 0, 0), 2)
            sVlr = fFmtVlr13x2(sVlr)

            RegDirf01Tx = RegDirf01Tx & sVlr & "|"

            iCodErr = fGravaDirf(RegDirf01Tx)
            If iCodErr = -1 Then
                fBuscaReembolsos = False
                GoTo Sair
            End If
        End If
        fBuscaReembolsos = True
' Every exit passes through here: no rows, success, a write failure, or an error that is not
' retried. State 1 is an open recordset, which is closed before the reference is released.
Sair:
        If Not rsReembolso Is Nothing Then
            If rsReembolso.State = 1 Then rsReembolso.Close()
        End If
        rsReembolso = Nothing
        Exit Function
TrataErro:
        ' vbRetry retries the failing statement. vbIgnore continues after it. Any other result
        ' returns False through the cleanup at Sair.
        iCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Reembolsos")
        Select Case iCodErr
            Case vbRetry : Resume
            Case vbIgnore : Resume Next
        End Select
        fBuscaReembolsos = False
        Resume Sair
    End Function

    ''' <summary>
    ''' Resets the shared oDrf record. Each category's numbered slots 01 to 14 are set to 0, two
    ''' single amounts are zeroed, and the other-exempt-income description is cleared. Fields not
    ''' named here keep whatever values they already had.
    ''' </summary>
    Private Sub sAlimCamposSemValor5952()

        oDrf.DedDp01 = 0
        oDrf.DedDp02 = 0
        oDrf.DedDp03 = 0
        oDrf.DedDp04 = 0
        oDrf.DedDp05 = 0
        oDrf.DedDp06 = 0
        oDrf.DedDp07 = 0
        oDrf.DedDp08 = 0
        oDrf.DedDp09 = 0
        oDrf.DedDp10 = 0
        oDrf.DedDp11 = 0
        oDrf.DedDp12 = 0
        oDrf.DedDp13 = 0
        oDrf.DedDp14 = 0

        oDrf.DedPrevOfic01 = 0
        oDrf.DedPrevOfic02 = 0
        oDrf.DedPrevOfic03 = 0
        oDrf.DedPrevOfic04 = 0
        oDrf.DedPrevOfic05 = 0
        oDrf.DedPrevOfic06 = 0
        oDrf.DedPrevOfic07 = 0
        oDrf.DedPrevOfic08 = 0
        oDrf.DedPrevOfic09 = 0
        oDrf.DedPrevOfic10 = 0
        oDrf.DedPrevOfic11 = 0
        oDrf.DedPrevOfic12 = 0
        oDrf.DedPrevOfic13 = 0
        oDrf.DedPrevOfic14 = 0

        oDrf.DedPensaoAl01 = 0
        oDrf.DedPensaoAl02 = 0
        oDrf.DedPensaoAl03 = 0
        oDrf.DedPensaoAl04 = 0
        oDrf.DedPensaoAl05 = 0
        oDrf.DedPensaoAl06 = 0
        oDrf.DedPensaoAl07 = 0
        oDrf.DedPensaoAl08 = 0
        oDrf.DedPensaoAl09 = 0
        oDrf.DedPensaoAl10 = 0
        oDrf.DedPensaoAl11 = 0
        oDrf.DedPensaoAl12 = 0
        oDrf.DedPensaoAl13 = 0
        oDrf.DedPensaoAl14 = 0

        oDrf.DedPrevPriv01 = 0
        oDrf.DedPrevPriv02 = 0
        oDrf.DedPrevPriv03 = 0
        oDrf.DedPrevPriv04 = 0
        oDrf.DedPrevPriv05 = 0
        oDrf.DedPrevPriv06 = 0
        oDrf.DedPrevPriv07 = 0
        oDrf.DedPrevPriv08 = 0
        oDrf.DedPrevPriv09 = 0
        oDrf.DedPrevPriv10 = 0
        oDrf.DedPrevPriv11 = 0
        oDrf.DedPrevPriv12 = 0
        oDrf.DedPrevPriv13 = 0
        oDrf.DedPrevPriv14 = 0

        oDrf.DiariasAjudaCusto01 = 0
        oDrf.DiariasAjudaCusto02 = 0
        oDrf.DiariasAjudaCusto03 = 0
        oDrf.DiariasAjudaCusto04 = 0
        oDrf.DiariasAjudaCusto05 = 0
        oDrf.DiariasAjudaCusto06 = 0
        oDrf.DiariasAjudaCusto07 = 0
        oDrf.DiariasAjudaCusto08 = 0
        oDrf.DiariasAjudaCusto09 = 0
        oDrf.DiariasAjudaCusto10 = 0
        oDrf.DiariasAjudaCusto11 = 0
        oDrf.DiariasAjudaCusto12 = 0
        oDrf.DiariasAjudaCusto13 = 0
        oDrf.DiariasAjudaCusto14 = 0

        oDrf.IndenRescContrTrab01 = 0
        oDrf.IndenRescContrTrab02 = 0
        oDrf.IndenRescContrTrab03 = 0
        oDrf.IndenRescContrTrab04 = 0
        oDrf.IndenRescContrTrab05 = 0
        oDrf.IndenRescContrTrab06 = 0
        oDrf.IndenRescContrTrab07 = 0
        oDrf.IndenRescContrTrab08 = 0
        oDrf.IndenRescContrTrab09 = 0
        oDrf.IndenRescContrTrab10 = 0
        oDrf.IndenRescContrTrab11 = 0
        oDrf.IndenRescContrTrab12 = 0
        oDrf.IndenRescContrTrab13 = 0
        oDrf.IndenRescContrTrab14 = 0

        oDrf.AbonoPecuniario01 = 0
        oDrf.AbonoPecuniario02 = 0
        oDrf.AbonoPecuniario03 = 0
        oDrf.AbonoPecuniario04 = 0
        oDrf.AbonoPecuniario05 = 0
        oDrf.AbonoPecuniario06 = 0
        oDrf.AbonoPecuniario07 = 0
        oDrf.AbonoPecuniario08 = 0
        oDrf.AbonoPecuniario09 = 0
        oDrf.AbonoPecuniario10 = 0
        oDrf.AbonoPecuniario11 = 0
        oDrf.AbonoPecuniario12 = 0
        oDrf.AbonoPecuniario13 = 0
        oDrf.AbonoPecuniario14 = 0

        oDrf.PensaoAposRefor01 = 0
        oDrf.PensaoAposRefor02 = 0
        oDrf.PensaoAposRefor03 = 0
        oDrf.PensaoAposRefor04 = 0
        oDrf.PensaoAposRefor05 = 0
        oDrf.PensaoAposRefor06 = 0
        oDrf.PensaoAposRefor07 = 0
        oDrf.PensaoAposRefor08 = 0
        oDrf.PensaoAposRefor09 = 0
        oDrf.PensaoAposRefor10 = 0
        oDrf.PensaoAposRefor11 = 0
        oDrf.PensaoAposRefor12 = 0
        oDrf.PensaoAposRefor13 = 0
        oDrf.PensaoAposRefor14 = 0

        oDrf.ParcIsentaAposent01 = 0
        oDrf.ParcIsentaAposent02 = 0
        oDrf.ParcIsentaAposent03 = 0
        oDrf.ParcIsentaAposent04 = 0
        oDrf.ParcIsentaAposent05 = 0
        oDrf.ParcIsentaAposent06 = 0
        oDrf.ParcIsentaAposent07 = 0
        oDrf.ParcIsentaAposent08 = 0
        oDrf.ParcIsentaAposent09 = 0
        oDrf.ParcIsentaAposent10 = 0
        oDrf.ParcIsentaAposent11 = 0
        oDrf.ParcIsentaAposent12 = 0
        oDrf.ParcIsentaAposent13 = 0
        oDrf.ParcIsentaAposent14 = 0

        ' These two amounts have a single value each, not fourteen numbered slots.
        oDrf.LucrosDividPagos1996 = 0
        oDrf.VlrPagTitualSocioEPP = 0

        ' The description is cleared along with its fourteen amounts, so no label is left attached
        ' to zero values.
        oDrf.OutrRendIsentosDenom = ""
        oDrf.OutrRendIsentos01 = 0
        oDrf.OutrRendIsentos02 = 0
        oDrf.OutrRendIsentos03 = 0
        oDrf.OutrRendIsentos04 = 0
        oDrf.OutrRendIsentos05 = 0
        oDrf.OutrRendIsentos06 = 0
        oDrf.OutrRendIsentos07 = 0
        oDrf.OutrRendIsentos08 = 0
        oDrf.OutrRendIsentos09 = 0
        oDrf.OutrRendIsentos10 = 0
        oDrf.OutrRendIsentos11 = 0
        oDrf.OutrRendIsentos12 = 0
        oDrf.OutrRendIsentos13 = 0
        oDrf.OutrRendIsentos14 = 0

        oDrf.MedicoResidente01 = 0
        oDrf.MedicoResidente02 = 0
        oDrf.MedicoResidente03 = 0
        oDrf.MedicoResidente04 = 0
        oDrf.MedicoResidente05 = 0
        oDrf.MedicoResidente06 = 0
        oDrf.MedicoResidente07 = 0
        oDrf.MedicoResidente08 = 0
        oDrf.MedicoResidente09 = 0
        oDrf.MedicoResidente10 = 0
        oDrf.MedicoResidente11 = 0
        oDrf.MedicoResidente12 = 0
        oDrf.MedicoResidente13 = 0
        oDrf.MedicoResidente14 = 0

        ' This is the last category reset. Nothing else on oDrf is touched and nothing is
        ' returned.
        oDrf.VoluntarioFifa01 = 0
        oDrf.VoluntarioFifa02 = 0
        oDrf.VoluntarioFifa03 = 0
        oDrf.VoluntarioFifa04 = 0
        oDrf.VoluntarioFifa05 = 0
        oDrf.VoluntarioFifa06 = 0
        oDrf.VoluntarioFifa07 = 0
        oDrf.VoluntarioFifa08 = 0
        oDrf.VoluntarioFifa09 = 0
        oDrf.VoluntarioFifa10 = 0
        oDrf.VoluntarioFifa11 = 0
        oDrf.VoluntarioFifa12 = 0
        oDrf.VoluntarioFifa13 = 0
        oDrf.VoluntarioFifa14 = 0

    End Sub

End Class
