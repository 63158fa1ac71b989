' Validates the income-statement form and fills the statement tables for one company, or for each
' company in the restriction list when opAbrang(3) is set, then prints an occurrences report and
' the statements report. For each company it counts and reads either payroll headers or
' external-beneficiary headers for the year and withholding code. It sums each header's detail
' amounts by subgroup into shared form fields such as vtCprRd, RendSal and vlTotDed. It hands
' these to fGravaCprCol or fGravaCprExt with argument 0 per record, then with argument 1 once
' after the last record. Headers without a CPF go to fGravaOccor instead, and lgOcorr decides
' whether the occurrences report is printed.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports CRLib80

Partial Friend Class f77ComprovRendimentos2013
    Inherits VB6Form

    ''' <summary>
    ''' Errors jump to Erro. Validation failures leave with Exit Sub before the hourglass is set.
    ''' Every later exit goes through fim so the mouse pointer is restored.
    ''' </summary>
    Private Sub sGera()
        Dim lRetorno As Short
        ' Row index for the value tables; only rows 4 to 7 are cleared here.
        Dim vBaseRD As Short '--> Controle posição valores base RD
        Dim lgTotRegs As Integer
        Dim lgPerc As Single
        Dim IncrFor As Short
        Dim iLs As Short
        Dim CGCFormat, CGCMask, CPFFormat, CPFMask As String
        Dim vi, vj As Short
        ' K holds the record count and is then reused as the column index of the clearing loops;
        ' lgPerc is computed from it before that reuse.
        Dim K As Integer
        Dim sSelect As String

        Dim vMaskCGC As String

        Dim vMaskCPF As String

        Dim vlRend As Double

        Dim sCPF As String
        Dim sFormulaRep As String

        On Error GoTo Erro

        sCPF = ""

        Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Comprovante de Rendimentos")

        ' For year 2013 this gives 01/01/2013 and 31/12/2013, which bound fihDataPagto in the
        ' payroll query. An empty year leaves both blank, but the range check below then stops,
        ' since Val of an empty text is 0.
        If CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            dtInicio = "01/01/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If

        If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
            lRetorno = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' chkSubDD and chkLimDed are accepted only for base year 2004; any other year with either
        ' box checked stops generation.
        If CRBiblioteca.GetTextBoxValue(txeAnoRef) <> 2004 Then
            If chkSubDD.Value = 1 Or chkLimDed.Value = 1 Then
                VB6Methods.MsgBox6("Assinalamento indevido para ano base (calendário) diferente de 2004!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Crítica")
                Exit Sub
            End If
        End If

        ' Single-person scope needs both a registration number and an already resolved
        ' vrCodPessoa.
        If opAbrang(2).Value Then
            If Trim(txNroMatric.Text) = "" Or vrCodPessoa = 0 Then
                lRetorno = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                txNroMatric.SetFocus()
                Exit Sub
            End If
        End If

        ' opAbrang(3) cannot be combined with opIdFilial(1).
        If opAbrang(3).Value And opIdFilial(1).Value Then
            lRetorno = CR77Lib.oErr.CR_Msg(562, 64, "Crítica")
            Exit Sub
        End If

        If Trim(txCdRetIR.Text) = "" Then
            lRetorno = CR77Lib.oErr.CR_Msg(293, 64, "Crítica")
            cmdPLst(1).SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsDate6(txeDtEmissao.Text) Then
            lRetorno = CR77Lib.oErr.CR_Msg(22, 64, "Crítica")
            txeDtEmissao.SetFocus()
            Exit Sub
        End If

        If Trim(txNomFuncResp.Text) = "" Then
            lRetorno = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            txNomFuncResp.SetFocus()
            Exit Sub
        End If

        ' CGCFormat and CPFFormat are the edit masks turned into report masks after printing. A result
        ' above 0 means a mask could not be read.
        If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            lRetorno = CR77Lib.oErr.CR_Msg(30, 64, "Crítica")
            Exit Sub
        End If

        If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            lRetorno = CR77Lib.oErr.CR_Msg(30, 64, "Crítica")
            Exit Sub
        End If

        ' opGrupo(1) requires a group name before any reading starts.
        If opGrupo(1).Value Then '--> Outro
            If Trim(txDenomGrupo.Text) = "" Then
                lRetorno = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        ' Busca Código do Grupo Padrão - 06
        If opGrupo(0).Value Then
            vrCodGrupo = 6
        End If

        ' The trailing comma makes every code, including the last, end in a comma, which the
        ' TrataEmp parser needs; for example, "01,02" becomes "01,02,".
        If opAbrang(3).Value Then
            sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.CR_CSREmpresa)
            sListaEmp = sListaEmp & ","
        End If

        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' fCargaDedDep loads vtDedDep, the per-month dependant deduction values used in the
        ' fallback below; -1 ends the run.
        lRetorno = CShort(fCargaDedDep())
        If lRetorno = -1 Then GoTo fim

        ' When subgroup 108 has no name, the dependant fallback for vlTotDedPL is not applied.
        sExSG108 = CR77Lib.oModObj.CR_fGetNomeSubGrupo(CR77Lib.P_EmpRubrica, vrCodGrupo, 108)

        ' In multi-company mode, earlier occurrences and paid records are cleared once, with
        ' argument 1, instead of per company as below.
        If opAbrang(3).Value = True Then
            oCRndOcor.Exclui(1)

            oCRndPago.CodRetencao = txCdRetIR.Text
            oCRndPago.Limpa(1)
        End If

        ' iIndEmp is the scan position in sListaEmp, and lgOcorr is reset here for the whole run.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0

' Per-company loop head, re-entered from NxtEmp. Trace with "01,02,": pass 1 starts at 1, finds
' the comma at 3 and takes "01"; pass 2 starts at 4, finds the comma at 6 and takes "02"; pass 3
' starts at 7, finds no comma and goes to FimProc.
TrataEmp:

        If opAbrang(3).Value = False Then
            iNrEmpProc += 1
            sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        Else
            iIndEmp += 1
            iLs = InStr(iIndEmp, sListaEmp, ",")
            If iLs = 0 Then GoTo FimProc
            sCodEmp = Mid(sListaEmp, iIndEmp, iLs - iIndEmp)
            iNrEmpProc += 1
            iIndEmp = iLs
        End If

        lRetorno = CR77LibView.CR_fSetProgresso("Geração Comprovante de Rendimentos...", 2, "Inicializando...Empresa " & sCodEmp)

        If opAbrang(3).Value = False Then
            With oCRndOcor
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
        End If

        ' For a single person, the paid records are cleared with Limpa(2) after setting the person
        ' and CPF. sCPF is kept so the report selection can also match by CPF. Other scopes clear
        ' with Limpa(0).
        If opAbrang(3).Value = False Then
            With oCRndPago
                .CodEmpresa = sCodEmp
                .CodRetencao = txCdRetIR.Text
                If opAbrang(2).Value = True Then
                    .CodPessoa = vrCodPessoa

                    sCPF = CR77Lib.oModObj.CR_fBuscaCPF(vrCodPessoa)
                    .CPF = sCPF
                    .Limpa(2)
                Else
                    .Limpa(0)
                End If
            End With
        End If

        ' Outside multi-company mode lgOcorr restarts per company, so only the last company's flag
        ' reaches the report.
        If opAbrang(3).Value = False Then
            lgOcorr = 0
        End If

        ' opBenImp(0) reads payroll headers; any other choice reads external-beneficiary headers.
        If opBenImp(0).Value Then

            ' Sql holds only the FROM and WHERE parts, so the count query and the data query share
            ' identical filters.
            Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
            Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS,"
            Sql = Sql & " PESSOA_FUNC"
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
            Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
            Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
            Sql = Sql & " AND tflCodEmpresa = '" & CR77Lib.P_EmpTpFolha & "'"
            Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pfiCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"

            If chkSoDesligados.Value = 1 Then
                Sql = Sql & " AND mteUltSituacao='3'"
            End If

            ' Only contracts started by the last day of the year are taken, and only payments
            ' dated inside the year.
            Sql = Sql & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)

            Sql = Sql & " AND tppTipoFisJur = 1"

            If opAbrang(1).Value Then
                Sql = Sql & " AND fihNroFilial = " & Val(cbFilial.Text)
            ElseIf opAbrang(2).Value Then
                Sql = Sql & " AND fihCodPessoa = " & vrCodPessoa
            End If

            Sql = Sql & " AND tppCodRetencao = '" & Replace(txCdRetIR.Text, "'", "''") & "'"

            Sql = Sql & " AND fihDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)

            If CR77LibLogin.HSIS.CustomID = "CST0071" Then
                Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
            End If

            ' Prefixing "0 &" turns a null count into "0", while a count of 5 becomes "05", which
            ' converts to 5.
            K = 0
            sSelect = "SELECT Count(*) AS C" & Sql
            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(sSelect, , 0)
            K = 0 & dsethea.Fields("c").Value

            If K = 0 Then
                lRetorno = CR77Lib.oErr.CR_Msg(289, 16, "Crítica (Empresa " & sCodEmp & ")")
                ' In all-companies mode an empty company is skipped. An empty single company
                ' ends the run.
                If opAbrang(3).Value Then
                    GoTo NxtEmp
                End If
                CR77Lib.CR_sResetProgresso()
                GoTo fim
            End If

            ' lgPerc is the percent per header; with K = 400 it is 0.25, so progress reaches 100
            ' at the last header.
            lgPerc = 100 / K

            lgTotRegs = 0

            sSelect = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
            sSelect = sSelect & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
            sSelect = sSelect & " PESSOA_FISICA.pfiCPFNumeroDigito"
            sSelect = sSelect & Sql

            ' The order keeps each CPF's headers together within company and withholding code;
            ' branch comes before person unless statements are unified.
            If chkUnifCompr.Value = 0 Then
                sSelect = sSelect & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
                sSelect = sSelect & " fihNroFilial, fihCodPessoa, fihDataPagto ASC"
            Else
                sSelect = sSelect & " ORDER BY fihCodEmpresa,  tppCodRetencao, pfiCPFNumeroDigito,"
                sSelect = sSelect & " fihCodPessoa, fihDataPagto ASC"
            End If

            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(sSelect, , 0)

            lRetorno = CR77LibView.CR_fSetProgresso("Geração Comprovante de Rendimentos...", 2, "Inicializando...Empresa " & sCodEmp)

            ' The previous-record keys are seeded from the current record, which the non-zero
            ' count is relied on to provide.
            filialAnt = CType(dsethea.Fields("fihNroFilial").Value, Short)
            codRetAnt = CType(dsethea.Fields("tppCodRetencao").Value, String)
            codPesAnt = CType(dsethea.Fields("fihCodPessoa").Value, Integer)
            nomeAnt = CType(dsethea.Fields("mteNomeExtenso").Value, String)

            ' A null or blank CPF becomes an empty string, and cpfAtu starts equal to cpfAnt.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then
                cpfAnt = ""
            Else
                If Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    cpfAnt = ""
                Else
                    cpfAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
                End If
            End If

            cpfAtu = cpfAnt

            ' The per-company totals in vtCprGlo are cleared over the same rows and columns that
            ' subgroup codes map to.
            For vBaseRD = 4 To 7
                For K = 1 To 40
                    vtCprGlo(vBaseRD, K) = 0
                Next K
            Next vBaseRD

            vlDepend = 0
            vlDependPL = 0

            'inicializar a variavel com 0
            For IncrFor = 1 To 12
                vtDedINSS(1, IncrFor) = 0 '--> Total
                vtDedINSS(2, IncrFor) = 0 '--> Parcelas
            Next IncrFor

            DedTotINSS = 0
            DedParcINSS = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0

            ' Month trackers restart for every company.
            mesAnt = 0
            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

            Ded13S = 0

            While dsethea.EOF = False

                ' A header without a CPF is logged with fGravaOccor(1) and skipped to NxtReg,
                ' which still counts it for progress.
                If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then
                    lRetorno = fGravaOccor(1)
                    If lRetorno = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo fim
                    End If
                    GoTo NxtReg
                ElseIf Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    lRetorno = fGravaOccor(1)
                    If lRetorno = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo fim
                    End If
                    GoTo NxtReg
                End If

                ' Sums the header's rubric values per subgroup of the chosen group, each scaled by
                ' grrFatorMultipl / grrFatorDivisao; a value of 100 with factors -1 and 1
                ' contributes -100.
                Sql = "SELECT grrCodSubGrupo,"
                If CR77LibLogin.HSIS.BDClasse = 4 Then

                    Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
                Else
                    Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
                End If

                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
                ' Details are matched to the header by person, competence date, both payroll
                ' types, start of validity and payroll character, so each header gets only its own
                ' payroll's amounts.
                Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
                Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
                Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
                Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
                Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
                Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
                Sql = Sql & " GROUP BY grrCodSubGrupo"
                Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
                dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

                'inicializar a variavel com 0
                For vBaseRD = 4 To 7
                    For K = 1 To 40
                        vtCprRd(vBaseRD, K) = 0
                    Next K
                Next vBaseRD

                vlTotDed = 0
                vlTotDedPL = 0
                DedTotINSS = 0
                DedParcINSS = 0

                RendSal = 0
                RendFer = 0
                RendPL = 0
                Ded13S = 0

                While dsetdet.EOF = False

                    ' "0 &" turns a null VLR into 0 before it is formatted.
                    vlRend = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    ' Subgroups 101 to 108 fill named totals. Negative sums in 104, 105, 106 and
                    ' 107 are stored as 0, and 106 counts only for years before 2013.
                    If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then

                        vlTotDed = vlRend

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then

                        DedTotINSS = vlRend

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then

                        'tratamento para soma INSS e parcelas
                        DedParcINSS = vlRend

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then

                        ' Salários
                        If vlRend > 0 Then
                            RendSal = vlRend
                        Else
                            RendSal = 0
                        End If

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then

                        ' Férias
                        If vlRend > 0 Then
                            RendFer = vlRend
                        Else
                            RendFer = 0
                        End If

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then

                        'manter subgrupo 106 para anos anteriores (loterias)
                        If Val(txeAnoRef.Text) < 2013 Then
                            ' Participação nos lúcros
                            If vlRend > 0 Then
                                RendPL = vlRend
                            Else
                                RendPL = 0
                            End If
                        Else
                            RendPL = 0
                        End If

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 107 Then

                        ' 13o salário
                        If vlRend > 0 Then
                            Ded13S = vlRend
                        Else
                            Ded13S = 0
                        End If

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                        'deduções
                        vlTotDedPL = vlRend

                    Else

                        ' Other subgroups are split by their three-digit code into row = first
                        ' digit and column = last two digits, so 512 goes to vtCprRd(5, 12). A
                        ' code that lands outside the array raises error 9, which the handler
                        ' reports with the subgroup hint.
                        vi = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                        vj = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))

                        If vi < 8 Then
                            vtCprRd(vi, vj) = vlRend
                        End If

                    End If
                    dsetdet.MoveNext()
                    ' Lets the form repaint during long detail reads.
                    VB6Methods.DoEvents6()
                End While

                'Arruma rendimento para IR sobre Ferias para Folha Secundária 83 do sistema ANTIGO
                If dsethea.Fields("tflTipoFolha").Value = 4 Then
                    ' The row 4 amounts are folded into row 6 and then cleared so they are not
                    ' counted twice. With (4,1)=1000, (4,2)=80 and (4,6)=50, (6,1) gains 870 and
                    ' (6,2) gains 50.
                    vtCprRd(6, 1) = vtCprRd(6, 1) + vtCprRd(4, 1)

                    'Retirar INSS sobre Ferias
                    vtCprRd(6, 1) = vtCprRd(6, 1) - vtCprRd(4, 2)

                    'Retirar AP do Pes sobre Ferias
                    vtCprRd(6, 1) = vtCprRd(6, 1) - vtCprRd(4, 3)

                    'Retirar Pensão Alimentícia sobre Ferias
                    vtCprRd(6, 1) = vtCprRd(6, 1) - vtCprRd(4, 4)

                    'Retirar IRRF da Tab Progressiva sobre Ferias
                    vtCprRd(6, 1) = vtCprRd(6, 1) - vtCprRd(4, 6)

                    'IRRF da Tab Progressiva sobre Ferias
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

                ' Without a subgroup 101 amount, the deduction becomes the IRRF dependant count
                ' times that payment month's vtDedDep; 2 dependants paid in March give 2 ×
                ' vtDedDep(3).
                If vlTotDed = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                    vlTotDed = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
                End If

                If vlTotDedPL = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                    vlTotDedPL = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
                End If

                ' A -1 from any write function stops the run after resetting progress.
                lRetorno = fGravaCprCol(0)
                If lRetorno = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo fim
                End If
' Skipped headers also land here, so the progress still reaches 100.
NxtReg:

                lgTotRegs = lgTotRegs + 1

                lRetorno = CR77LibView.CR_fSetProgresso("Geração Comprovante de Rendimentos...", 1, "Processando...Empresa " & sCodEmp, "", lgTotRegs * lgPerc)

                dsethea.MoveNext()
            End While
            ' Called with 1 once after the last header of the company.
            lRetorno = fGravaCprCol(1)
            If lRetorno = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo fim
            End If

        Else

            ' Beneficiaries are filtered by the year number and not by dates, with the same scope
            ' and withholding-code rules as the payroll branch.
            Sql = " FROM BENEF_EXT_HEADER"
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
            Sql = Sql & " AND behAnoRef = " & Val(CRBiblioteca.GetTextBoxValue(txeAnoRef))
            Sql = Sql & " AND behTipoPessoa = 1"
            If opAbrang(1).Value Then
                Sql = Sql & " AND behNroFilial = " & Val(cbFilial.Text)
            ElseIf opAbrang(2).Value Then
                Sql = Sql & " AND behCodBenefExt = " & vrCodPessoa
            End If
            Sql = Sql & " AND behCodRetencao = '" & Replace(txCdRetIR.Text, "'", "''") & "'"

            K = 0
            sSelect = "SELECT Count(*) AS C" & Sql
            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(sSelect, , 0)
            K = 0 & dsethea.Fields("c").Value

            If K = 0 Then
                lRetorno = CR77Lib.oErr.CR_Msg(289, 16, "Crítica (Empresa " & sCodEmp & ")")
                If opAbrang(3).Value Then
                    GoTo NxtEmp
                End If
                CR77Lib.CR_sResetProgresso()
                GoTo fim
            End If

            lgPerc = 100 / K

            lgTotRegs = 0

            ' Ordering by CPF keeps each beneficiary's rows together, as in the payroll branch.
            sSelect = "SELECT *" & Sql

            If chkUnifCompr.Value = 0 Then
                sSelect = sSelect & " ORDER BY behCodEmpresa, behCodRetencao, behCPF,"
                sSelect = sSelect & " behNroFilial, behCodBenefExt ASC"
            Else
                sSelect = sSelect & " ORDER BY behCodEmpresa,  behCodRetencao, behCPF,"
                sSelect = sSelect & " behCodBenefExt ASC"
            End If

            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(sSelect, , 0)

            lRetorno = CR77LibView.CR_fSetProgresso("Geração Comprovante de Rendimentos...", 2, "Inicializando...Empresa " & sCodEmp)

            filialAnt = CType(dsethea.Fields("behNroFilial").Value, Short)
            codRetAnt = CType(dsethea.Fields("behCodRetencao").Value, String)
            codPesAnt = CType(dsethea.Fields("behCodBenefExt").Value, Integer)
            nomeAnt = CType(dsethea.Fields("behNomeBenef").Value, String)

            If IsDBNull(dsethea.Fields("behCPF").Value) Then
                cpfAnt = ""
            Else
                If Trim(dsethea.Fields("behCPF").Value) = "" Then
                    cpfAnt = ""
                Else
                    cpfAnt = dsethea.Fields("behCPF").Value
                End If
            End If

            cpfAtu = cpfAnt

            For vBaseRD = 4 To 7
                For K = 1 To 40
                    vtCprGlo(vBaseRD, K) = 0
                Next K
            Next vBaseRD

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

            While dsethea.EOF = False

                If IsDBNull(dsethea.Fields("behCPF").Value) Then
                    lRetorno = fGravaOccor(2)
                    If lRetorno = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo fim
                    End If
                    GoTo NxtBenef
                ElseIf Trim(dsethea.Fields("behCPF").Value) = "" Then
                    lRetorno = fGravaOccor(2)
                    If lRetorno = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo fim
                    End If
                    GoTo NxtBenef
                End If

                ' Ler detalhe do beneficiário
                Sql = "SELECT bedMesRef, grrCodSubGrupo,"
                If CR77LibLogin.HSIS.BDClasse = 4 Then
                    ' Cast para considerar numeros com casas decimais
                    Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
                Else
                    Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
                End If
                ' Details are grouped by month as well, so one beneficiary yields rows per month
                ' and subgroup in month order.
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
                Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
                Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
                Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
                Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
                Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"

                Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
                Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"

                dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

                'inicializar a variavel com 0
                For vBaseRD = 4 To 7
                    For K = 1 To 40
                        vtCprRd(vBaseRD, K) = 0
                    Next K
                Next vBaseRD

                vlTotDed = 0
                vlTotDedPL = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
                Ded13S = 0

                ' iMesBE starts at the first detail month, or 0 when there are no details.
                If Not dsetdet.EOF Then
                    iMesBE = dsetdet.Fields("bedMesRef").Value
                Else
                    iMesBE = 0
                End If

                '--> Enquanto não fim detalhe do beneficiário
                While dsetdet.EOF = False
                    ' A month change writes the month just read with fGravaCprExt(0); the last
                    ' month is written after the loop. Rows (1,104), (1,105), (2,104) give one
                    ' write on reaching month 2 and one after the loop.
                    If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                        lRetorno = fGravaCprExt(0)
                        If lRetorno = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo fim
                        End If
                        iMesBE = dsetdet.Fields("bedMesRef").Value
                    End If

                    vlRend = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then

                        vlTotDed = vlRend

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                        If vlRend > 0 Then
                            RendSal = vlRend
                        Else
                            RendSal = 0
                        End If
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                        If vlRend > 0 Then
                            RendFer = vlRend
                        Else
                            RendFer = 0
                        End If
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                        If Val(txeAnoRef.Text) < 2013 Then
                            If vlRend > 0 Then
                                RendPL = vlRend
                            Else
                                RendPL = 0
                            End If
                        Else
                            RendPL = 0
                        End If
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 107 Then
                        If vlRend > 0 Then
                            Ded13S = vlRend
                        Else
                            Ded13S = 0
                        End If
                    Else
                        If dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                            'deduções
                            vlTotDedPL = vlRend
                        Else

                            ' The code is split into row and column as in the payroll branch.
                            vi = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                            vj = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))

                            vtCprRd(vi, vj) = vlRend

                        End If
                    End If
                    dsetdet.MoveNext()
                    VB6Methods.DoEvents6()
                End While '-- Fim ficha detalhe benef

                ' Runs even with no detail rows, with iMesBE = 0.
                lRetorno = fGravaCprExt(0)
                If lRetorno = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo fim
                End If
NxtBenef:

                lgTotRegs = lgTotRegs + 1
                lRetorno = CR77LibView.CR_fSetProgresso("Geração Comprovante de Rendimentos...", 1, "Processando...Empresa " & sCodEmp, "", lgTotRegs * lgPerc)
                dsethea.MoveNext()
            End While
            ' Called with 1 once after the last beneficiary of the company.
            lRetorno = fGravaCprExt(1)
            If lRetorno = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo fim
            End If

        End If

' Only multi-company mode returns to TrataEmp; the other scopes process a single company.
NxtEmp:
        If opAbrang(3).Value = True Then GoTo TrataEmp
FimProc:
        CR77Lib.CR_sResetProgresso()
        sOcupaTempo()

        Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Comprovante de Rendimentos")

        ' The occurrences report is printed only when lgOcorr is 1. Outside multi-company mode it
        ' is limited to the current company.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)

            If opAbrang(3).Value = True Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{COMPR_REND_OCORR.cpoCodEmpresa} = '" & sCodEmp & "'"
            End If

            Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rroccp", False, 0)

            If Report1.Action(2) = False Then
                lRetorno = CR77Lib.oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If

        ' Formatar e enviar Filial e CPF
        Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Comprovante de Rendimentos")

        ' Turns the edit mask into a report mask: it stops at the first space, turns each @ into
        ' X, drops backslashes and keeps other characters, so "@@\.@@@" becomes "XX.XXX". At most
        ' 30 characters are read.
        For vi = 1 To 30
            Select Case Mid(CGCFormat, vi, 1)
                Case " "
                    Exit For
                Case "@"
                    vMaskCGC = vMaskCGC & "X"
                Case "\"
                Case Else
                    vMaskCGC = vMaskCGC & Mid(CGCFormat, vi, 1)
            End Select
        Next vi

        ' The same conversion is applied to the CPF mask.
        For vi = 1 To 30
            Select Case Mid(CPFFormat, vi, 1)
                Case " "
                    Exit For
                Case "@"
                    vMaskCPF = vMaskCPF & "X"
                Case "\"
                Case Else
                    vMaskCPF = vMaskCPF & Mid(CPFFormat, vi, 1)
            End Select
        Next vi

        Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)

        ' The withholding code always filters the report. Company, branch or person are added only
        ' outside multi-company mode, and a person matches by code or by the CPF read earlier.
        sFormulaRep = " {COMPR_REND_PAGOS.cprCodRetencao} = '" & txCdRetIR.Text & "' "

        If Not opAbrang(3).Value Then
            sFormulaRep = sFormulaRep & " And {COMPR_REND_PAGOS.cprCodEmpresa} = '" & sCodEmp & "'"

            If opAbrang(1).Value Then
                sFormulaRep = sFormulaRep & " AND {COMPR_REND_PAGOS.cprNroFilial} = " & Val(cbFilial.Text)
            ElseIf opAbrang(2).Value Then
                sFormulaRep = sFormulaRep & " AND ({COMPR_REND_PAGOS.cprCodPessoa} = " & vrCodPessoa
                sFormulaRep = sFormulaRep & " OR {COMPR_REND_PAGOS.cprCPF} = '" & sCPF & "')"
            End If
        End If

        Report1.SelectionFormula = sFormulaRep

        Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 0)

        Report1.SetFormula("maskImpCPF= '" & vMaskCPF & "'", 1)

        Report1.SetFormula("maskImpFilial= '" & vMaskCGC & "'", 2)

        Report1.SetFormula("AnoBase= '" & CRBiblioteca.GetTextBoxValue(txeAnoRef) & "'", 3)

        Report1.SetFormula("NatRend= '" & vrDescrRetIR & "'", 4)
        Report1.SetFormula("DtEmissao= '" & txeDtEmissao.Text & "'", 5)
        Report1.SetFormula("FuncResp= '" & Replace(txNomFuncResp.Text, "'", "''") & "'", 6)

        Report1.SetFormula("Telefone= ''", 7)

        ' IdFilial is 0 for opIdFilial(0) and 1 otherwise. opTpProc(1) overrides it with 2 because
        ' it is set afterwards.
        If opIdFilial(0).Value Then
            Report1.SetFormula("IdFilial= 0", 8)
        ElseIf opIdFilial(1).Value Then
            Report1.SetFormula("IdFilial= 1", 8)
        Else
            Report1.SetFormula("IdFilial= 1", 8)
        End If

        If opTpProc(1).Value Then
            Report1.SetFormula("IdFilial= 2", 8)
        End If

        ' Ordem is the index of the first selected opOrdem, or 4 when none of 0 to 3 is selected.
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

        Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrcprd", False, 0)

        ' A print failure is shown, and the run then ends through fim.
        If Report1.Action(1) = False Then
            lRetorno = CR77Lib.oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
        End If

fim:

        MousePointer = VBRUN.MousePointerConstants.vbDefault

        Exit Sub

' Error 9 gets the hint to review the subgroups. A handler answer of 4 retries the failing line
' and 5 continues after it; any other answer resets progress and ends at fim.
Erro:

        If Err.Number = 9 Then
            lRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Comprov. de Rend. Pagos - Revise os Subgrupos")
        Else
            lRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Comprov. de Rend. Pagos")
        End If
        Select Case lRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        CR77Lib.CR_sResetProgresso()

        Resume fim

        Resume

    End Sub

End Class
