' Builds and prints the yearly income statement for one retention code. It validates the form,
' clears earlier results, and then works on the current company or on each company in the user's
' restriction list. For that company it reads internal payroll headers or external-beneficiary
' headers. Each header with a CPF has its detail values summed by rubric subgroup into shared
' fields such as vlTotDed, RendSal and vtCprRd, which fGravaCprCol or fGravaCprExt then consume;
' after a company's rows, each writer is called once more with argument 1. Rows without a CPF go
' to fGravaOccor instead. Labels drive the flow: BuscaEmp starts a company, ProximaEmp loops back
' in all-companies mode, FimEmp prints the occurrence report (when lgOcorr is 1) and the main
' report, and FimRotina restores the cursor.
Imports VBLibrary

Partial Class f77ComprovRendimentosRRA2013
    Inherits VBLibrary.VB6Form

#Region "Gera"
    ''' <summary>
    ''' Every validation failure shows a message and exits before the cursor changes or any data is
    ''' cleared, so a rejected run leaves earlier results untouched.
    ''' </summary>
    Private Sub sGera()
        Dim iRet As Short
        Dim i As Short
        Dim iRegTot As Integer
        Dim fProporc As Single
        Dim iMesAtu As Short
        Dim sSelect As String = ""
        Dim sMACGC As String = ""
        Dim sMACPF As String = ""
        Dim iPos As Short
        Dim iTam As Short
        Dim iChar As Short
        Dim icount As Integer

        Dim CGCMask As String = ""
        Dim CPFMask As String = ""
        Dim CPFFormat As String = ""
        Dim CGCFormat As String = ""
        Dim dRetRd As Double
        Dim sCPF As String = ""
        Dim sFormulaRep As String = ""
        Dim sExpr As String = ""
        Dim iRetIR As Short

        On Error GoTo TrataErro

        sCPF = ""

        ' The preview is set up here and again at FimEmp and after the occurrence report, so each
        ' Report1.Action call starts from the same preview settings.
        Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Comprovante de Rendimentos")

        ''data inicio
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            ' The year range runs from 01/01 to 31/12 of the typed year, for example 01/01/2013 to
            ' 31/12/2013; DtFinal also bounds the contract start date in the internal query.
            dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If

        ' The range check comes after dtInicio and DtFinal are built, so an invalid year still
        ' assigns them, but the routine exits here before they are used.
        If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' The two checkboxes may only be ticked when the reference year is 2004; any other year
        ' with either box ticked is rejected.
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> 2004 Then
            If chkSubDD.Value = 1 Or chkLimDed.Value = 1 Then
                VB6Methods.MsgBox6("Assinalamento indevido para ano base (calendário) diferente de 2004!", MsgBoxStyle.Information, "Crítica")
                Exit Sub
            End If
        End If

        ' The single-person scope needs both a typed registration and a resolved vrCodPessoa; a
        ' typed registration that resolved to 0 is rejected the same way as a blank one.
        If opAbrang(2).Value = True Then
            If Trim(txNroMatric.Text) = "" Or vrCodPessoa = 0 Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                txNroMatric.SetFocus()
                Exit Sub
            End If
        End If

        ' The all-companies scope cannot be combined with the second filial-identification option.
        If opAbrang(3).Value = True And opIdFilial(1).Value = True Then
            iRet = oErr.CR_Msg(562, 64, "Crítica")
            Exit Sub
        End If

        If Trim(txCdRetIR.Text) = "" Then
            iRet = oErr.CR_Msg(293, 64, "Crítica")
            cmdPLst(1).SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsDate6(txeDtEmissao.Text) Then
            iRet = oErr.CR_Msg(22, 64, "Crítica")
            txeDtEmissao.SetFocus()
            Exit Sub
        End If

        If Trim(txNomFuncResp.Text) = "" Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            txNomFuncResp.SetFocus()
            Exit Sub
        End If

        ' The CGC and CPF edit masks are fetched now so that a missing mask stops the run before
        ' any data is deleted; their format strings are turned into report masks after generation.
        If oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            iRet = oErr.CR_Msg(30, 64, "Crítica")
            Exit Sub
        End If

        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            iRet = oErr.CR_Msg(30, 64, "Crítica")
            Exit Sub
        End If

        If opGrupo(1).Value = True Then
            If Trim(txDenomGrupo.Text) = "" Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        ' Choosing all groups forces group 6; every later subgroup query and subgroup-name lookup
        ' uses vrCodGrupo.
        If opGrupo(0).Value = True Then     ''Todos os Grupos
            vrCodGrupo = 6
        End If

        If opAbrang(3).Value = True Then
            ' A trailing comma is added so that the last code in the list is also followed by a
            ' separator, which the BuscaEmp parser needs to find it.
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crSegRestrEmpresa)
            sListaEmp &= ","
        End If

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' A -1 result aborts to FimRotina, which only restores the cursor.
        iRetIR = fCargaDedDep()           ''carrega deduções de dependentes
        If iRetIR = -1 Then GoTo FimRotina

        ' The subgroup 108 name is read once; a blank name later blocks the dependent-count
        ' fallback for vlTotDedPL.
        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)

        oCRndPago.CodRetencao = txCdRetIR.Text
        oCRndPagoRRA.CodRetencao = txCdRetIR.Text

        ' In all-companies mode the stored results are cleared once, up front, with argument 1;
        ' the other scopes clear per company, inside the BuscaEmp pass, with arguments 0 or 2.
        If opAbrang(3).Value = True Then
            oCRndOcor.Exclui(1)
            oCRndPago.Limpa(1)
            oCRndPagoRRA.ExcluiGeral()
        End If

        ' iIndEmp is the parse position in sListaEmp, iNrEmpProc counts the companies handled, and
        ' lgOcorr is reset here but, in all-companies mode, not per company.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0

BuscaEmp:

        ''ABRANGENCIA
        ''todas as empresas
        If opAbrang(3).Value = True Then
            iIndEmp += 1

            ' The next code is read from just past the previous comma. For "01,02,": iIndEmp 1
            ' finds the comma at 3 and yields "01"; iIndEmp 4 finds the comma at 6 and yields
            ' "02"; iIndEmp 7 finds none, so control goes to FimEmp.
            i = InStr(iIndEmp, sListaEmp, ",")
            If i = 0 Then
                GoTo FimEmp
            End If

            sCodEmp = Mid(sListaEmp, iIndEmp, i - iIndEmp)
            iNrEmpProc += 1

            iIndEmp = i
        Else
            iNrEmpProc += 1
            ' Outside all-companies mode only the session's current company is processed, and
            ' BuscaEmp runs once.
            sCodEmp = HSIS.CodEmpresa
        End If

        iRet = CR_fSetProgresso("Geração Comprovante de Rendimentos...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If Not opAbrang(3).Value Then                    ''outras abrangências 
            ' Deletes the stored occurrences for the current company; Exclui(1) has already
            ' covered the all-companies case.
            With oCRndOcor
                .CodEmpresa = sCodEmp
                .Exclui(0)                          ''Exclui as ocorrencias para estes benef.e para este ano ref.
            End With
        End If

        If Not opAbrang(3).Value Then
            With oCRndPago
                .CodEmpresa = sCodEmp
                .CodRetencao = txCdRetIR.Text
                If opAbrang(2).Value = True Then
                    .CodPessoa = vrCodPessoa
                    ' sCPF is filled only in single-person mode and is reused in the final
                    ' selection formula, which also matches rows stored under that CPF.
                    sCPF = oModObj.CR_fBuscaCPF(vrCodPessoa)
                    .CPF = sCPF
                    .Limpa(2)                       ''exclui pesoas deste codigo
                Else
                    .Limpa(0)       ''Limpa todos os beneficiarios para esta empresa,filial e ano
                    ''que possuem a rubrica de imposto de renda informada pelo usuario
                End If
            End With

            With oCRndPagoRRA
                .CodEmpresa = sCodEmp
                .CodRetencao = txCdRetIR.Text
                If opAbrang(2).Value = True Then
                    .CodPessoa = vrCodPessoa
                    sCPF = oModObj.CR_fBuscaCPF(vrCodPessoa)
                    .CPF = sCPF
                    .Limpa(2)                       ''exclui pesoas deste codigo
                Else
                    .Limpa(0)       ''Limpa todos os beneficiarios para esta empresa,filial e ano
                    ''que possuem a rubrica de imposto de renda informada pelo usuario
                End If
            End With
        End If

        ' Outside all-companies mode the occurrence flag is cleared here, after the earlier
        ' clearing calls.
        If Not opAbrang(3).Value Then
            lgOcorr = 0
        End If

        ' The internal branch counts the matching headers first and then reopens the same FROM and
        ' WHERE clauses with columns and ordering.
        If opBenImp(0).Value = True Then        ''Benef Interno
            Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
            Sql &= " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS,"
            Sql &= " PESSOA_FUNC"
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"       ''todas as rubricas
            Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
            Sql &= " AND fihTipoFolhaSecund = tflCodFolha"
            Sql &= " AND tflCodEmpresa = '" & P_EmpTpFolha & "'"
            Sql &= " AND fihCodPessoa = mteCodPessoa"
            Sql &= " AND fihCodPessoa = pfiCodPessoa"
            Sql &= " AND fihCodPessoa = pesCodPessoa"
            Sql &= " AND fihCodPessoa = pfuCodPessoa"

            ' The discharged-only option keeps employees whose last situation is '3'.
            If chkSoDesligados.Value = 1 Then       '' Somente
                Sql &= " AND mteUltSituacao='3'"     ''desligados 
            End If
            ' Only contracts that started on or before 31/12 of the reference year qualify.
            Sql &= " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)

            Sql &= " AND tppTipoFisJur = 1"

            ' Filial and single-person scopes narrow the headers; the all-companies and
            ' current-company scopes filter only by company.
            If opAbrang(1).Value Then
                Sql &= " AND fihNroFilial = " & Val(cbFilial.Text)
            ElseIf opAbrang(2).Value Then
                Sql &= " AND fihCodPessoa = " & vrCodPessoa
            End If

            ' Apostrophes in the retention code are doubled before it is placed in the SQL
            ' literal.
            Sql &= " AND tppCodRetencao = '" & Replace(txCdRetIR.Text, "'", "''") & "'"

            Sql &= " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(CStr(dtInicio), HSIS.BDClasse) _
            & " AND " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
            ' For this one customer ID a fixed set of secondary payroll types is left out of the
            ' statement.
            If HSIS.CustomID = "CST0071" Then
                Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
            End If

            iRegTot = 0
            sSelect = "SELECT Count(*) AS C" & Sql
            dsethea = HSIS.BDConexao.Execute(sSelect)
            ' Concatenating "0" before the count and converting back gives a number even when the
            ' field is empty; for example, 57 becomes "057" and then 57.
            iRegTot = 0 & dsethea.Fields("c").Value ' Get total # of records.

            ' With no records, all-companies mode moves to the next company. For the other scopes
            ' the routine stops without printing.
            If iRegTot = 0 Then
                iRet = oErr.CR_Msg(289, 16, "Crítica (Empresa " & sCodEmp & ")")
                If opAbrang(3).Value Then
                    GoTo ProximaEmp
                Else
                    Call CR_sResetProgresso()
                    GoTo FimRotina
                End If
            End If

            ' Progress is expressed per record; with 400 headers each one adds 0.25, so record 200
            ' reports 50.
            fProporc = 100 / iRegTot
            icount = 0

            sSelect = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
            sSelect &= " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
            sSelect &= " PESSOA_FISICA.pfiCPFNumeroDigito"
            sSelect &= Sql
            ' The ORDER BY keeps rows with the same company, retention code and CPF together. The
            ' non-unified option also orders by filial before person, while the unified option
            ' orders by person and date only.
            If chkUnifCompr.Value = 0 Then
                sSelect &= " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
                sSelect &= " fihNroFilial, fihCodPessoa, fihDataPagto ASC"
            Else
                sSelect &= " ORDER BY fihCodEmpresa,  tppCodRetencao, pfiCPFNumeroDigito,"
                sSelect &= " fihCodPessoa, fihDataPagto ASC"
            End If
            dsethea = HSIS.BDConexao.Execute(sSelect)

            iRet = CR_fSetProgresso("Geração Comprovante de Rendimentos...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            ' The previous-key fields are seeded from the first header, which exists because the
            ' count check above returned at least one row.
            filialAnt = dsethea.Fields("fihNroFilial").Value
            codRetAnt = dsethea.Fields("tppCodRetencao").Value
            codPesAnt = dsethea.Fields("fihCodPessoa").Value
            nomeAnt = dsethea.Fields("mteNomeExtenso").Value
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                cpfAnt = ""
            Else
                cpfAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If
            cpfAtu = cpfAnt

            ' The company accumulators are cleared once per company, not per header, so vtCprGlo
            ' spans every header of this company.
            For i = 4 To 8
                For iMesAtu = 1 To 120
                    vtCprGlo(i, iMesAtu) = 0
                Next
            Next

            ' There is one RRA slot for each subgroup 800 to 809, filled from the subgroup's
            ' expression further on. Their observation text is cleared only here, so it keeps
            ' growing across all of the company's headers.
            For iMesAtu = 0 To 9
                vtCprRRA(iMesAtu).CodRetencao = ""
                vtCprRRA(iMesAtu).DeclPagador = ""
                vtCprRRA(iMesAtu).IdTpAdv = ""
                vtCprRRA(iMesAtu).InscrAdv = ""
                vtCprRRA(iMesAtu).NomeAdv = ""
                vtCprRRA(iMesAtu).NroProcesso = ""
                vtCprRRA(iMesAtu).Natureza = ""
                vtCprRRA(iMesAtu).Observacao = ""
            Next

            vlDepend = 0
            vlDependPL = 0
            ' The monthly INSS table holds two rows for months 1 to 12 and is also cleared only
            ' per company.
            For i = 1 To 12
                vtDedINSS(1, i) = 0
                vtDedINSS(2, i) = 0
            Next

            DedTotINSS = 0
            DedParcINSS = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0

            mesAnt = 0
            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0

            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0
            Ded13S = 0
            ''07-08-2018
            while not dsethea.eof
                ''verifica se CPF é nulo
                if IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) _
                OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    ' A header without a CPF is logged through fGravaOccor(1) and skipped. It
                    ' still counts toward progress and advances the cursor through
                    ' proximoBenefInt.
                    iRetIR = fGravaOccor(1)
                    If iRetIR = -1 Then
                        Call CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    GoTo proximoBenefInt
                End If

                ''Detalhe
                Sql = "SELECT grrCodSubGrupo,"
                ' Database class 4 needs the monetary value cast to double before the multiplier
                ' and divisor are applied; other classes multiply the column directly.
                If HSIS.BDClasse = 4 Then
                    Sql &= " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
                Else
                    Sql &= " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
                End If
                Sql &= " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
                Sql &= " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo

                ''04-07-2012
                Sql &= " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
                Sql &= " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
                Sql &= " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
                Sql &= " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
                Sql &= " AND finDtInicVigencia = " & oLib.CR_FormatData(CStr(dsethea.Fields("fihDtInicVigencia").Value), HSIS.BDClasse)
                Sql &= " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
                Sql &= " AND finCodigoRubrica = grrCodigoRubrica"
                Sql &= " GROUP BY grrCodSubGrupo"
                Sql &= " ORDER BY grrCodSubGrupo ASC"
                dsetdet = HSIS.BDConexao.Execute(Sql)

                ' The per-header matrix covers rows 4 to 8 and columns 1 to 120 and is cleared for
                ' each header, so each fGravaCprCol(0) call sees only this header's values.
                For i = 4 To 8
                    For iMesAtu = 1 To 120
                        vtCprRd(i, iMesAtu) = 0
                    Next
                Next

                vlTotDed = 0
                vlTotDedPL = 0
                DedTotINSS = 0
                DedParcINSS = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
                Ded13S = 0
                ''07-08-2018

                Do While Not dsetdet.EOF() = True
                    dRetRd = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                    ' Subgroups 101 to 108 go to named totals. The income sums for 104 to 107 are
                    ' clamped at zero, so a negative sum counts as 0, while the deduction totals
                    ' keep their sign.
                    If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                        vlTotDed = dRetRd
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                        DedTotINSS = dRetRd
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                        DedParcINSS = dRetRd
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                        RendSal = If(dRetRd > 0, dRetRd, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                        RendFer = If(dRetRd > 0, dRetRd, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                        ' Subgroup 106 counts only for reference years before 2013; from 2013 on
                        ' RendPL is always 0.
                        If Val(txeAnoRef.Text) < 2013 Then
                            RendPL = If(dRetRd > 0, dRetRd, 0)
                        Else
                            RendPL = 0
                        End If
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 107 Then
                        Ded13S = If(dRetRd > 0, dRetRd, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                        vlTotDedPL = dRetRd
                    Else  '' RendIsento, IRRFSobreSalario, IRRFSobreFérias, IRRFSobrePL, IRRFSobre13, outros quaisquer subgrupos
                        ' Any other subgroup is padded to three digits and split into a row digit
                        ' and a two-digit column, so 512 goes to vtCprRd(5,12). A code whose
                        ' digits fall outside rows 4 to 8 or columns 1 to 120 raises error 9,
                        ' which TrataErro reports with the hint to review the subgroups.
                        i = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)
                        iMesAtu = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                        If i <> 8 Then
                            vtCprRd(i, iMesAtu) = dRetRd
                        Else
                            ' Row 8 values are shifted 50 columns, so 803 is stored in
                            ' vtCprRd(8,53); only 8xx codes up to 870 fit within the 120 columns.
                            vtCprRd(i, iMesAtu + 50) = dRetRd
                        End If

                        If i = 8 And iMesAtu < 10 Then

                            ' For 800 to 809 the group expression must hold at least six '#'
                            ' separators. The fields come out in order as retention code, payer
                            ' statement, process number, lawyer type, lawyer registration and
                            ' lawyer name, and the text after the sixth '#' becomes the nature.
                            sExpr = oModObj.CR_f77GetExprMatGrupamento("000", vrCodGrupo, dsetdet.Fields("grrCodSubGrupo").Value)
                            iPos = 1
                            iTam = InStr(iPos, sExpr, "#")

                            vtCprRRA(iMesAtu).CodRetencao = Mid(sExpr, iPos, iTam - iPos)
                            iPos = iTam + 1
                            iTam = InStr(iPos, sExpr, "#")

                            vtCprRRA(iMesAtu).DeclPagador = Mid(sExpr, iPos, iTam - iPos)
                            iPos = iTam + 1
                            iTam = InStr(iPos, sExpr, "#")

                            vtCprRRA(iMesAtu).NroProcesso = Mid(sExpr, iPos, iTam - iPos)
                            iPos = iTam + 1
                            iTam = InStr(iPos, sExpr, "#")

                            vtCprRRA(iMesAtu).IdTpAdv = Mid(sExpr, iPos, iTam - iPos)
                            iPos = iTam + 1
                            iTam = InStr(iPos, sExpr, "#")
                            vtCprRRA(iMesAtu).InscrAdv = Mid(sExpr, iPos, iTam - iPos)
                            iPos = iTam + 1
                            iTam = InStr(iPos, sExpr, "#")
                            vtCprRRA(iMesAtu).NomeAdv = Mid(sExpr, iPos, iTam - iPos)
                            iPos = iTam + 1
                            vtCprRRA(iMesAtu).Natureza = Mid(sExpr, iPos)

                            ' The first payment for a slot starts the observation with the process
                            ' number and the payment month; later payments append ", month", which
                            ' gives for example "... Pagamento: 3, 4, 7".
                            If Trim(vtCprRRA(iMesAtu).Observacao) = "" Then


                                vtCprRRA(iMesAtu).Observacao = "RRA Processo: " & vtCprRRA(iMesAtu).NroProcesso & "  Mês/Meses de Pagamento: " & _
                                Month(CDate(dsethea.Fields("fihDataPagto").Value))
                            Else
                                vtCprRRA(iMesAtu).Observacao &= ", " & Month(CDate(dsethea.Fields("fihDataPagto").Value))
                            End If


                        End If
                    End If
                    dsetdet.MoveNext()
                    VB6Methods.DoEvents6()
                Loop
                ' For payroll type 4 the row 4 values move into row 6. With (4,1)=1000, (4,2)=100,
                ' (4,3)=50, (4,4)=0, (4,6)=30 and row 6 empty, (6,1) becomes 820 and (6,2) becomes
                ' 30. Row 4 and the salary, vacation and PL income totals are then zeroed.
                If dsethea.Fields("tflTipoFolha").Value = 4 Then
                    vtCprRd(6, 1) = vtCprRd(6, 1) + vtCprRd(4, 1)
                    vtCprRd(6, 1) = vtCprRd(6, 1) - vtCprRd(4, 2)
                    vtCprRd(6, 1) = vtCprRd(6, 1) - vtCprRd(4, 3)
                    vtCprRd(6, 1) = vtCprRd(6, 1) - vtCprRd(4, 4)
                    vtCprRd(6, 1) = vtCprRd(6, 1) - vtCprRd(4, 6)
                    vtCprRd(6, 2) = vtCprRd(6, 2) + vtCprRd(4, 6)

                    vtCprRd(4, 1) = 0
                    vtCprRd(4, 2) = 0
                    vtCprRd(4, 3) = 0
                    vtCprRd(4, 4) = 0
                    vtCprRd(4, 5) = 0
                    vtCprRd(4, 6) = 0

                    RendSal = 0
                    RendFer = 0
                    RendPL = 0
                End If

                ' When subgroup 101 gave no deduction, the header's dependent count is multiplied
                ' by the table value for the payment month, so 2 dependents at 150 give 300.
                If vlTotDed = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                    vlTotDed = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(CDate(dsethea.Fields("fihDataPagto").Value)))
                End If

                ' The same fallback fills vlTotDedPL, but only when subgroup 108 has a name in
                ' this group.
                If vlTotDedPL = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                    vlTotDedPL = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(CDate(dsethea.Fields("fihDataPagto").Value)))
                End If

                ' The writer is called once per header with CPF, after all accumulators are set;
                ' -1 stops the run after the progress display is reset.
                iRetIR = fGravaCprCol(0)
                If iRetIR = -1 Then
                    Call CR_sResetProgresso()
                    GoTo FimRotina
                End If
proximoBenefInt:
                icount += 1
                iRet = CR_fSetProgresso("Geração Comprovante de Rendimentos...", 1, "Processando...Empresa " & sCodEmp, "", CShort(icount * fProporc))
                dsethea.MoveNext()
            End While
            ' A final call with argument 1 follows the last header of the company, so the last
            ' beneficiary is written as well.
            iRetIR = fGravaCprCol(1)
            If iRetIR = -1 Then
                Call CR_sResetProgresso()
                GoTo FimRotina
            End If

        Else                                    ''Benef Externo
            ' The external branch uses the reference year stored on the header instead of a
            ' payment-date range, and it filters to person type 1.
            Sql = " FROM BENEF_EXT_HEADER"
            Sql &= " WHERE behCodEmpresa = '" & sCodEmp & "'"
            Sql &= " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
            Sql &= " AND behTipoPessoa = 1"

            If opAbrang(1).Value Then
                Sql &= " AND behNroFilial = " & Val(cbFilial.Text)
            ElseIf opAbrang(2).Value Then
                Sql &= " AND behCodBenefExt = " & vrCodPessoa
            End If

            Sql &= " AND behCodRetencao = '" & Replace(txCdRetIR.Text, "'", "''") & "'"

            iRegTot = 0
            sSelect = "SELECT Count(*) AS C" & Sql
            dsethea = HSIS.BDConexao.Execute(sSelect)
            iRegTot = 0 & dsethea.Fields("c").Value ' Get total # of records.

            If iRegTot = 0 Then
                iRet = oErr.CR_Msg(289, 16, "Crítica (Empresa " & sCodEmp & ")")
                If opAbrang(3).Value Then
                    GoTo ProximaEmp
                Else
                    Call CR_sResetProgresso()
                    GoTo FimRotina
                End If
            End If

            fProporc = 100 / iRegTot
            icount = 0

            ' This ordering matches the internal branch: it groups by company, retention code and
            ' CPF, with filial included only when statements are not unified.
            sSelect = "SELECT *" & Sql
            If chkUnifCompr.Value = 0 Then
                sSelect &= " ORDER BY behCodEmpresa, behCodRetencao, behCPF,"
                sSelect &= " behNroFilial, behCodBenefExt ASC"
            Else
                sSelect &= " ORDER BY behCodEmpresa,  behCodRetencao, behCPF,"
                sSelect &= " behCodBenefExt ASC"
            End If
            dsethea = HSIS.BDConexao.Execute(sSelect)

            iRet = CR_fSetProgresso("Geração Comprovante de Rendimentos...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            ' The previous-key fields are seeded from the first external header, as in the
            ' internal branch.
            filialAnt = dsethea.Fields("behNroFilial").Value
            codRetAnt = dsethea.Fields("behCodRetencao").Value
            codPesAnt = dsethea.Fields("behCodBenefExt").Value
            nomeAnt = dsethea.Fields("behNomeBenef").Value
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                cpfAnt = ""
            Else
                cpfAnt = dsethea.Fields("behCPF").Value
            End If
            cpfAtu = cpfAnt

            For i = 4 To 8
                For iMesAtu = 1 To 120
                    vtCprGlo(i, iMesAtu) = 0
                Next
            Next

            vlDepend = 0
            vlDependPL = 0
            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0
            mesAnt = 0

            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0
            Ded13S = 0
            Do While Not dsethea.EOF() = True
                ''verifica se CPF é nulo
                If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                    ' An external header without a CPF is logged through fGravaOccor(2) and
                    ' skipped in the same way as an internal one.
                    iRetIR = fGravaOccor(2)
                    If iRetIR = -1 Then
                        Call CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    GoTo proximoBenefExt
                End If

                ''Detalhe
                Sql = "SELECT bedMesRef, grrCodSubGrupo,"
                If HSIS.BDClasse = 4 Then
                    Sql &= " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
                Else
                    Sql &= " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
                End If
                Sql &= " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
                Sql &= " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql &= " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
                Sql &= " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
                Sql &= " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
                Sql &= " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
                Sql &= " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
                Sql &= " AND bedCodigoRubrica = grrCodigoRubrica"
                Sql &= " GROUP BY bedMesRef, grrCodSubGrupo"
                Sql &= " ORDER BY bedMesRef, grrCodSubGrupo ASC"
                dsetdet = HSIS.BDConexao.Execute(Sql)

                For i = 4 To 8
                    For iMesAtu = 1 To 120
                        vtCprRd(i, iMesAtu) = 0
                    Next
                Next

                vlTotDed = 0
                vlTotDedPL = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
                Ded13S = 0

                ''Insere as deduções e os rendimentos de cada Mesref que nao foi tributado
                If Not dsetdet.EOF Then
                    ' iMesBE holds the month being accumulated; it starts at the first detail
                    ' month, or 0 when the header has no details.
                    iMesBE = dsetdet.Fields("bedMesRef").Value      ''mes da 1a. tributacao do beneficio
                Else
                    iMesBE = 0
                End If

                Do While Not dsetdet.EOF()
                    ''Grava rendimentos e deduções do mês
                    If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                        iRetIR = fGravaCprExt(0)      ''mes nao tributado
                        If iRetIR = -1 Then
                            Call CR_sResetProgresso()
                            GoTo FimRotina
                        End If
                        iMesBE = dsetdet.Fields("bedMesRef").Value  ''atualiza o novo mes de tributacao  
                    End If

                    dRetRd = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                        vlTotDed = dRetRd
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                        RendSal = If(dRetRd > 0, dRetRd, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                        RendFer = If(dRetRd > 0, dRetRd, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                        If Val(txeAnoRef.Text) < 2013 Then
                            RendPL = If(dRetRd > 0, dRetRd, 0)
                        Else
                            RendPL = 0
                        End If
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 107 Then
                        Ded13S = If(dRetRd > 0, dRetRd, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                        vlTotDedPL = dRetRd
                    Else  '' RendIsento, IRRFSobreSalario, IRRFSobreFérias, IRRFSobrePL, IRRFSobre13, outros quaisquer subgrupos
                        ' The remaining external subgroups use the same digit split as the
                        ' internal branch, but with no 50-column shift for row 8 and no RRA
                        ' parsing.
                        i = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)
                        iMesAtu = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                        vtCprRd(i, iMesAtu) = dRetRd
                    End If
                    dsetdet.MoveNext()
                    VB6Methods.DoEvents6()
                Loop

                ' The closing call writes the last month of this header, or the empty totals when
                ' the header had no details.
                iRetIR = fGravaCprExt(0)          ''tributou no mes informado pelo cliente para este beneficiario

                If iRetIR = -1 Then
                    Call CR_sResetProgresso()
                    GoTo FimRotina
                End If

proximoBenefExt:
                icount += 1
                iRet = CR_fSetProgresso("Geração Comprovante de Rendimentos...", 1, "Processando...Empresa " & sCodEmp, "", CShort(icount * fProporc))

                dsethea.MoveNext()
            Loop

            ' A final call with argument 1 follows the last external header of the company.
            iRetIR = fGravaCprExt(1)              ''ultimo aplicacao

            If iRetIR = -1 Then
                Call CR_sResetProgresso()
                GoTo FimRotina
            End If
        End If

ProximaEmp:
        ' In all-companies mode control returns to BuscaEmp to parse the next code; the loop ends
        ' only when BuscaEmp finds no further comma and jumps to FimEmp.
        If opAbrang(3).Value = True Then
            GoTo BuscaEmp
        End If

FimEmp:

        Call CR_sResetProgresso()

        sOcupaTempo()

        Call CR_s77SetRPreviewDim(Report1, "Comprovante de Rendimentos")

        ' The occurrence report prints only when lgOcorr is 1. In all-companies mode it is not
        ' filtered by company; otherwise it shows only the company just processed.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)

            If opAbrang(3).Value = True Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{COMPR_REND_OCORR.cpoCodEmpresa} = '" & sCodEmp & "'"
            End If
            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)

            Report1.ReportFileName = CR_f76MontaNomeExterno("rroccp", False, 0)
            ' A failed report action shows the report's error code and message, but the main
            ' report is still produced.
            If Not Report1.Action(2) Then
                iRet = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If

        Call CR_s77SetRPreviewDim(Report1, "Comprovante de Rendimentos")

        ' The edit format becomes a print mask, reading up to 30 characters and stopping at the
        ' first space. '@' becomes 'X', a backslash is dropped, and every other character is
        ' copied, so "@@@\-@@" gives "XXX-XX". Past the end, Mid returns "", which adds nothing.
        For iChar = 1 To 30
            Select Case Mid(CGCFormat, iChar, 1)
                Case " "
                    Exit For
                Case "@"
                    sMACGC = sMACGC & "X"
                Case "\"
                Case Else
                    sMACGC = sMACGC & Mid(CGCFormat, iChar, 1)
            End Select
        Next

        For iChar = 1 To 30
            Select Case Mid(CPFFormat, iChar, 1)
                Case " "
                    Exit For
                Case "@"
                    sMACPF = sMACPF & "X"
                Case "\"
                Case Else
                    sMACPF = sMACPF & Mid(CPFFormat, iChar, 1)
            End Select
        Next

        Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)

        ' The main report always filters by retention code. Other scopes add the company, and then
        ' the filial or the person; the all-companies scope prints every company's rows.
        sFormulaRep = " {COMPR_REND_PAGOS.cprCodRetencao} = '" & txCdRetIR.Text & "' "

        If opAbrang(3).Value = False Then
            sFormulaRep &= " And {COMPR_REND_PAGOS.cprCodEmpresa} = '" & sCodEmp & "'"
            If opAbrang(1).Value Then
                sFormulaRep &= " AND {COMPR_REND_PAGOS.cprNroFilial} = " & Val(cbFilial.Text)
            ElseIf opAbrang(2).Value Then
                ' Single person: rows match by person code or by the CPF read into sCPF
                ' earlier.
                sFormulaRep &= " AND ({COMPR_REND_PAGOS.cprCodPessoa} = " & vrCodPessoa
                sFormulaRep &= " OR {COMPR_REND_PAGOS.cprCPF} = '" & sCPF & "')"
            End If
        End If

        Report1.SelectionFormula = sFormulaRep

        ' The formulas go in fixed slots 0 to 9, matching the order the report expects them.
        Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 0)
        Report1.SetFormula("maskImpCPF= '" & sMACPF & "'", 1)
        Report1.SetFormula("maskImpFilial= '" & sMACGC & "'", 2)
        Report1.SetFormula("AnoBase= '" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) & "'", 3)
        Report1.SetFormula("NatRend= '" & vrDescrRetIR & "'", 4)
        Report1.SetFormula("DtEmissao= '" & txeDtEmissao.Text & "'", 5)

        Report1.SetFormula("FuncResp= '" & Replace(txNomFuncResp.Text, "'", "''") & "'", 6)

        Report1.SetFormula("Telefone= ''", 7)
        ' The first filial option sends 0 and every other choice sends 1, but the second
        ' processing type overrides slot 8 with 2.
        If opIdFilial(0).Value Then
            Report1.SetFormula("IdFilial= 0", 8)
        ElseIf opIdFilial(1).Value Then
            Report1.SetFormula("IdFilial= 1", 8)
        Else
            Report1.SetFormula("IdFilial= 1", 8)        '' bug da formula
        End If
        If opTpProc(1).Value Then
            Report1.SetFormula("IdFilial= 2", 8)
        End If

        ' The chosen ordering option index is passed as 0 to 3, and 4 is used when none of the
        ' first four is selected.
        If opOrdem(0).Value Then
            Report1.SetFormula("Ordem= 0", 9)
        ElseIf opOrdem(1).Value Then
            Report1.SetFormula("Ordem= 1", 9)
        ElseIf opOrdem(2).Value Then
            Report1.SetFormula("Ordem= 2", 9)
        ElseIf opOrdem(3).Value Then
            Report1.SetFormula("Ordem= 3", 9)
        Else
            Report1.SetFormula("Ordem= 4", 9)
        End If

        Report1.ReportFileName = CR_f76MontaNomeExterno("rrcprr", False, 0)
        If Not Report1.Action(1) Then
            iRet = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
        End If

FimRotina:
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

TrataErro:

        ' Error 9 (subscript out of range) usually comes from a subgroup code that does not fit
        ' the matrices, so its message asks the user to review the subgroups.
        If Err.Number = 9 Then
            iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Comprov. de Rend. Pagos - Revise os Subgrupos")
        Else
            iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Comprov. de Rend. Pagos")
        End If

        ' A result of 4 retries the failing statement and 5 continues after it; any other result
        ' resets progress and ends through FimRotina, which restores the cursor.
        Select Case iRet
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        Call CR_sResetProgresso()
        Resume FimRotina

    End Sub

#End Region

End Class
