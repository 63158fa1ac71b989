' Handles the generate button of the DIRF form: it checks the form's inputs, asks for an output
' file, and then works through one company or every company in the user's restriction list. For
' each company it turns payroll amounts and external-beneficiary amounts into per-person month
' tables (vtDirf, vtDirfRRA), which it hands to fGrvDirfCol and fGrvDirfExt. It then reads the
' oDrf rows back in branch and retention-code order and writes the text file through the fGeraReg*
' routines, followed by accumulated-income (RRA) records and, when chosen, health-plan records.
' Control moves by labels and GoTo: ProcProxEmp repeats per company, ProcQuebraBlocoNovoDirf
' closes one file, opens the next and returns through the ListaFiliais stack, and FimRotina closes
' the file and restores the cursor. Much state lives in form-level fields shared with those
' routines, so the order of the passes and of each reset matters.
Imports CRLib80
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VB6SpecialMethods

Partial Class f76Dirf2017RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Every failing step returns -1 in iFlag, which resets the progress bar and jumps to
    ''' FimRotina. iComando is raised step by step so that the error handler can report how far the
    ''' run got.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click
        Dim nro_rra As Short
        ' Serves as a stack of return points for the file-splitting block ProcQuebraBlocoNovoDirf.
        ' A 1 returns to the branch break and a 2 to the record-count break, and each push is
        ' matched by one pop in ProcQuebraBloco.
        Dim ListaFiliais As New Stack(Of Integer)
        Dim dirfFile As String
        ' ArquivoAberto is a Short, so assigning True stores -1, which is the value FimRotina and
        ' ProcQuebraBlocoNovoDirf test before closing the file. TamArq counts the files opened,
        ' starting at 1, and the error handler uses it to tell the first file from later ones.
        Dim ArquivoAberto As Short, QtReg As Short, TamArq As Short, iFlag As Short, i As Short
        Dim qtOcorr As Integer
        Dim porc As Single
        Dim col As Short
        Dim valTotDedINSS As Double
        Dim iGrupRub As Short
        Dim unid_grav As String
        Dim valDepend As Double
        Dim lin As Short, nPrimeiro As Short
        Dim qLinhas As Integer
        Dim sCpf As String, ProcSQL As String
        Dim nValorCpo As Double
        Dim CnpjPrestadorSQL As String, CPFTitulAnt As String
        Dim nTagPreenchido As Short, iIdade As Short
        Dim CPFBenef As String, DataNascBenef As Object, JaExiste As Boolean, NomeDep As String
        Dim sTitulo As String
        Dim iComando As Short
        Dim GrupoRRA As String, PosIniBusca As Short, PosFimBusca As Short
        Dim ValorPago As Double

        ' Every runtime error goes to TratarErro. Depending on the error it sends the user back to
        ' choose a path, ends quietly on a dialog cancel, or hands the error to
        ' oErr.CR_TrataErros.
        On Error GoTo TratarErro

        iComando = 0

        ' Val reads only the leading number, so text with no digits gives 0 and fails. Only years
        ' from 2010 to 9999 pass.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            Call oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' When opGrupo(1) is chosen, the group must have a name. With opGrupo(0) the group code is
        ' fixed at 7 just below, and vrCodGrupo then selects the subgroups in every
        ' GRUPAMENTO_RUBRICA query.
        If opGrupo(1).Value Then
            If Trim(txDenomGrupo.Text) = "" Then
                Call oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        If opGrupo(0).Value Then
            vrCodGrupo = 7
        End If

        If Trim(txNomeResp.Text) = "" Then
            Call oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 3
            txNomeResp.SetFocus()
            Exit Sub
        End If

        ' The CPF passes without a question only when it has 11 characters and oLib.CR_fCalcDgCPF
        ' accepts it. Any other value asks for confirmation, and answering Yes goes on with the
        ' value as typed. The second CPF further down follows the same rule.
        sCpf = CRBiblioteca.GetTextBoxValue(txeCPF)
        If Len6(sCpf) = 11 Then
            If Not oLib.CR_fCalcDgCPF(sCpf) Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 3
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                SSTab1.Tab = 3
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        ' The phone must be two numeric parts around the first dash. For 12-3456, i is 3, Mid(1,
        ' 2) gives 12 and Mid(4, ...) gives the rest, 3456. A missing dash or a non-numeric part
        ' stops the run on tab 3.
        i = InStr(txTel.Text, "-")
        If i = 0 Then
            Call oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        If Not IsNumeric6(Mid(txTel.Text, 1, i - 1)) Then
            Call oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        If Not IsNumeric6(Mid(txTel.Text, i + 1, Len6(txTel.Text))) Then
            Call oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        dddTelefResp = Mid(txTel.Text, 1, i - 1)
        nroTelefResp = Mid(txTel.Text, i + 1, Len6(txTel.Text))

        ' The extension is optional, but if given it must be numeric.
        If Trim(txRamalResp.Text) <> "" Then
            If Not IsNumeric6(Trim(txRamalResp.Text)) Then
                Call oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 3
                txRamalResp.SetFocus()
                Exit Sub
            End If
        End If

        ' An empty fax clears nroFaxResp. Otherwise the fax follows the same dash rule as the
        ' phone, but only the part after the dash is kept.
        If Trim(txFax.Text) = "" Then
            nroFaxResp = ""
        Else
            i = InStr(txFax.Text, "-")
            If i = 0 Then
                Call oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not IsNumeric6(Mid(txFax.Text, 1, i - 1)) Then
                Call oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not IsNumeric6(Mid(txFax.Text, i + 1, Len6(txFax.Text))) Then
                Call oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            nroFaxResp = Mid(txFax.Text, i + 1, Len6(txFax.Text))
        End If

        ' The event date is required only when opSitDecl(0) is not selected.
        If Not opSitDecl(0).Value Then
            If Not IsDate6(txeDataEvento.FormattedText) Then
                Call oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The CPF on tab 4 goes through the same length, digit and confirmation steps as the one
        ' on tab 3.
        sCpf = CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If Len6(sCpf) = 11 Then
            If Not oLib.CR_fCalcDgCPF(sCpf) Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 4
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                SSTab1.Tab = 4
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

        If Not IsNumeric6(txVal.Text) Then
            Call oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If
        If Not IsNumeric6(txValAnualMinimo.Text) Then
            Call oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If

        ' A non-numeric record limit is set to 0. This turns off the diagnostic message boxes in
        ' the health-plan pass, because they appear only when the value is above 0.
        If Not IsNumeric6(txNRegistros.Text) Then txNRegistros.Text = 0

        iComando = 1

        ' Declining the confirmation leaves the user on tab 1, where the option is, and nothing
        ' has been opened or deleted yet.
        If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
            sTitulo = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            sTitulo = sTitulo & " limites e exigências estabelecidos para declaração na DIRF."
            sTitulo = sTitulo & " Você confirma a escolha?"
            If MsgBox6(sTitulo, vbYesNo, "Abono Pecuniário") <> MsgBoxResult.Yes Then
                SSTab1.Tab = 1
                Exit Sub
            End If
        End If

        SSTab1.Tab = 0

        ' Subgroup 508 must have a name in the chosen group or the run stops. Subgroup 108's name
        ' is only kept: when it is blank, the dependant amount is never estimated from fihDepIRRF
        ' later on.
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)
        If Trim(sDenomOutrRend) = "" Then
            MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", vbCritical, "Geração DIRF")
            Exit Sub
        End If

        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)

        ' In global mode the company list is read from the user's restrictions and given a
        ' trailing comma. The parsing at ProcProxEmp then finds a closing comma after every code,
        ' the last one included.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then        'Formar DIRF global (todas as empresas selecionadas)
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crRestrEmpresa)
            sListaEmp &= ","
        End If

        iComando = 2

' Errors 71 and 76 raised while the first file is created resume here, so the user can choose
' another path.
PrepPathDirf:
        'Abre tela de escolha do arquivo do path
        ArquivoAberto = 0
        ' With CancelError set, pressing Cancel raises error 32755, which TratarErro turns into a
        ' quiet exit. Action 2 shows the Save dialog.
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = ""
        oCmDialog.CancelError = True
        oCmDialog.Action = 2
        DoEvents6()
        Me.Refresh()

        dirfFile = oCmDialog.FileName
        ' The drive is taken as the first character of the chosen path. opMgDest(0) and
        ' opMgDest(1) reject drives A and B, while opMgDest(2) accepts only those two.
        unid_grav = Strings.Left(dirfFile, 1)
        If opMgDest(0).Value Or opMgDest(1).Value Then
            If unid_grav = "A" Or unid_grav = "B" Then
                Call oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        If opMgDest(2).Value Then        'opMgDest(2) = Disquete
            If unid_grav <> "A" And unid_grav <> "B" Then
                Call oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        iComando = 3

        If dirfFile = "" Then
            Exit Sub
        End If

        ' With opMgDest(1) or opTpProc(1), the name gets a .001 suffix, which
        ' ProcQuebraBlocoNovoDirf later replaces with the next file number.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            dirfFile = dirfFile & ".001"
        End If

        'Determina o tamanho do arquivo
        TamArq = 1

        'Cria arquivo texto para gravação das informações
        ArqMagto = FreeFile6(0)

        ' From here on ArquivoAberto holds -1, so FimRotina closes the file on every exit path,
        ' error exits included.
        FileOpen6(ArqMagto, dirfFile, OpenMode.Output, , , 1000)
        ArquivoAberto = True

        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        'Carrega informações sobre Tabela de Deduções para o Ano Base
        iComando = 4
        iFlag = fCargaDedDep()
        If iFlag = -1 Then GoTo FimRotina

        iComando = 5
        ' With chkProcUnif checked, fMontaProcUnif is called. Each later query then filters on the
        ' codes in tbEmpUnif, from index 1 to its upper bound, joined with OR, instead of on
        ' sCodEmp.
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            iFlag = fMontaProcUnif()
            If iFlag = -1 Then GoTo FimRotina
        End If

        iComando = 6
        ' In global mode all four stores are emptied once, before the company loop, so rows build
        ' up across companies. In single-company mode only the current company's rows are removed,
        ' inside the loop.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            With oDrfOcor
                .ExcluiGeral()
            End With
            With oDrf
                .ExcluiGeral()
            End With
            With oDrfRRA
                .ExcluiGeral()
            End With
            With oDrfDet
                .ExcluiGeral()
            End With
        End If

        ' These counters start once per run. In global mode vrRegDisq, QtReg and vrNrSeq carry
        ' over from one company to the next, because the per-company reset further down runs only
        ' outside global mode.
        iIndEmp = 0            'Índice de separação das empresas
        iNrEmpProc = 0          'Controle de quantidade de empresas processadas
        lgOcorr = 0
        vrRegDisq = 0
        QtReg = 0
        vrNrSeq = 0

        iComando = 7

' Example with sListaEmp = 001,002, : the first pass sets iIndEmp to 1, finds the comma at 4,
' takes 001 and leaves iIndEmp at 4. The second pass takes 002 and leaves it at 8. The third
' searches from 9, finds nothing and jumps to ProcFimDirf.
ProcProxEmp:        'Loop para cada empresa selecionada
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            iIndEmp = iIndEmp + 1
            i = InStr(iIndEmp, sListaEmp, ",")
            If i = 0 Then
                GoTo ProcFimDirf
            End If
            sCodEmp = Mid(sListaEmp, iIndEmp, i - iIndEmp)
            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = i
        Else
            'Formação padrão
            iNrEmpProc = iNrEmpProc + 1
            ' Outside global mode only the session company is processed, and ProcProxValDed then
            ' falls through to ProcFimDirf.
            sCodEmp = HSIS.CodEmpresa
        End If

        iComando = 8

        iFlag = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        iFlag = fPesqPrDirfEmp()
        If iFlag = -1 Then CR_sResetProgresso() : GoTo FimRotina

        iComando = 9
        iFlag = fPesqPrDirfFil()
        If iFlag = -1 Then CR_sResetProgresso() : GoTo FimRotina

        iComando = 10
        ' Outside global mode only the current company's rows are deleted from the four stores,
        ' and lgOcorr starts again at 0 for this company's report.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            With oDrfOcor
                .CodEmpresa = sCodEmp
                .Exclui()
            End With
            With oDrf
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
            With oDrfRRA
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
            With oDrfDet
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
            lgOcorr = 0
        End If

        'Pessoas Físicas
        iComando = 11
        ' The FROM and WHERE part is kept in Sql so that the count query and the data query share
        ' one filter. It covers payroll headers of type-1 people with a retention code, joined to
        ' registration, CPF and contract records. It keeps only contracts started by DtFinal and
        ' payments between dtInicio and DtFinal.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql &= " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If
        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND fihTipoFolhaSecund = tflCodFolha"
        Sql &= " AND tflCodEmpresa = '" & P_EmpTpFolha & "'"
        Sql &= " AND tppCodRetencao is Not Null"
        Sql &= " AND fihCodPessoa = mteCodPessoa"
        Sql &= " AND fihCodPessoa = pfiCodPessoa"
        Sql &= " AND fihCodPessoa = pesCodPessoa"
        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql &= " AND tppTipoFisJur = 1"
        Sql &= " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        ' For the CST0071 custom ID, headers whose secondary payroll type is in the listed set are
        ' left out. The same filter appears in the other header queries.
        If HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        qtOcorr = 0
        ProcSQL = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(ProcSQL)

        iComando = 12

        ' Prefixing 0 turns a count of 37 into the text 037, which converts back to 37, and turns
        ' a Null into 0. A count of zero skips the pass, which also keeps porc from dividing by
        ' zero.
        If dsethea.EOF = False Then qtOcorr = 0 & dsethea.Fields("c").Value
        If qtOcorr = 0 Then GoTo ProcPessJuridica
        iComando = 13
        ' porc is the progress percentage per row. For 400 rows each row adds 0.25.
        porc = 100 / qtOcorr
        qLinhas = 0  'Controle de registros processados

        ProcSQL = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        ProcSQL &= " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        ProcSQL &= " PESSOA_FISICA.pfiCPFNumeroDigito"
        ProcSQL &= Sql
        ' Rows come sorted by company, retention code, CPF, person and payment date. All rows of
        ' one person are therefore consecutive and in date order.
        ProcSQL &= " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        ProcSQL &= " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(ProcSQL)

        iComando = 14

        iFlag = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        iComando = 15
        ' With opRegRec(0) the header's branch number is used as is. Otherwise the branch number
        ' is looked up in vtRegRec.
        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If

        iComando = 16
        'Carrega variáveis auxiliares para controle das quebras
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
        End If
        identifAtu = identifAnt

        ' vtDirfGlo (14 by 260) is cleared once per pass. vtDirf (13 by 260) is cleared for each
        ' header row further down.
        For i = 1 To 14
            For col = 1 To 260
                vtDirfGlo(i, col) = 0
            Next
        Next

        ' Slots 0 to 9 match the col < 10 test that fills vtDirfRRA from 8xx subgroups.
        For col = 0 To 9
            vtDirfRRA(col).CodRetencao = ""
            vtDirfRRA(col).DeclPagador = ""
            vtDirfRRA(col).IdTpAdv = ""
            vtDirfRRA(col).InscrAdv = ""
            vtDirfRRA(col).NomeAdv = ""
            vtDirfRRA(col).NroProcesso = ""
            vtDirfRRA(col).Natureza = ""
            vtDirfRRA(col).VrPgAdv = ""
        Next

        ' The vtDedINSS month table and the month-tracking fields start at zero once per pass, not
        ' once per person.
        For i = 1 To 12
            vtDedINSS(1, i) = 0
            vtDedINSS(2, i) = 0
        Next
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0 : RendFer = 0 : RendPL = 0
        mesAntSal = 0 : mesAntFer = 0 : mesAntPL = 0
        mesAntSalDD = 0 : mesAntFerDD = 0 : mesAntPLDD = 0
        mes13SalDD = 0
        iComando = 17

        Do While dsethea.EOF = False

            ' A row without a CPF is handed to fGravaOccor(1) and its amounts are skipped. It
            ' still goes through ProxReg, so the progress keeps pace with the count.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                iFlag = fGravaOccor(1)
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                Else
                    GoTo ProxReg
                End If
            End If

            iComando = 18

            ' With opSitEst(3), headers whose branch is marked N in vtSitEst are skipped.
            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo ProxReg
                End If
            End If

            iComando = 19

            'Pesquisa os valores constantes no FICHAFINANC_DETALHE
            Sql = "SELECT grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql &= " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql &= " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If
            Sql &= " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql &= " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql &= " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
            Sql &= " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
            Sql &= " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
            Sql &= " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
            Sql &= " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sql &= " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
            Sql &= " AND finCodigoRubrica = grrCodigoRubrica"
            Sql &= " GROUP BY grrCodSubGrupo"
            Sql &= " ORDER BY grrCodSubGrupo ASC"

            dsetdet = HSIS.BDConexao.Execute(Sql)

            ' Zera Valores da tabela a cada nova PessoaFisica
            For i = 1 To 13
                For col = 1 To 260
                    vtDirf(i, col) = 0
                Next
            Next

            ' Both the per-person values and the income fields start again for every header, so
            ' nothing carries from one payroll to the next.
            valTotDedINSS = 0 : valDepend = 0
            DedTotINSS = 0 : DedParcINSS = 0
            RendSal = 0 : RendFer = 0 : RendPL = 0

            iComando = 20

            Do While dsetdet.EOF = False
                ' Concatenating 0 first turns a Null sum into 0 before CR_fFormataValor.
                nValorCpo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                'Verifica o código do subgrupo lido
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    valTotDedINSS = nValorCpo
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                    DedTotINSS = nValorCpo
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                    DedParcINSS = nValorCpo
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = If(nValorCpo > 0, nValorCpo, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(nValorCpo > 0, nValorCpo, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    ' Subgroup 106 counts only for reference years before 2013. From 2013 on,
                    ' RendPL stays 0.
                    If Val(txeAnoRef.Text) < 2013 Then
                        RendPL = If(nValorCpo > 0, nValorCpo, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                    valDepend = nValorCpo
                Else
                    i = Month(dsethea.Fields("fihDataPagto").Value)
                    ' The subgroup is zero-padded to three digits and split. The last two digits
                    ' give the column and the first digit the source, so 205 gives col 5 and
                    ' iGrupRub 2. Both conversions from string to Short are implicit.
                    col = Strings.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                    iGrupRub = Strings.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)

                    ' Group 2 goes to the payment month's row and group 3 always to row 13, in the
                    ' column given by the last two digits. For example, 213 fills vtDirf(month,
                    ' 13) and 313 fills vtDirf(13, 13).
                    If iGrupRub = 2 Then                              'Pagamentos
                        vtDirf(i, col) = nValorCpo
                    ElseIf iGrupRub = 3 Then                          'Décimo Terceiro
                        vtDirf(13, col) = nValorCpo
                    ElseIf iGrupRub = 4 Then
                        ' Subgroups 451 to 480 map to columns 131 to 160. The codes in the Case,
                        ' every third one from 452, go to row 13 one column to the left. So 451
                        ' fills vtDirf(month, 131), 452 fills vtDirf(13, 131), and 453 fills
                        ' vtDirf(month, 133).
                        If dsetdet.Fields("grrCodSubGrupo").Value >= 451 And dsetdet.Fields("grrCodSubGrupo").Value <= 480 Then
                            Select Case dsetdet.Fields("grrCodSubGrupo").Value
                                Case 452, 455, 458, 461, 464, 467, 470, 473, 476, 479
                                    vtDirf(13, col - 1 - 50 + 130) = nValorCpo
                                Case Else
                                    vtDirf(i, col - 50 + 130) = nValorCpo
                            End Select
                        Else
                            ' Other group 4 codes shift by 30. For example, 401 fills column 31,
                            ' the column tested before the dependant amount is set in column 34.
                            vtDirf(i, col + 30) = nValorCpo
                        End If

                    ElseIf iGrupRub = 5 Then
                        ' Group 5 shifts by 20, so 501 fills column 21 and 508 column 28.
                        vtDirf(i, col + 20) = nValorCpo

                    ElseIf iGrupRub = 8 Then
                        ' Group 8 shifts by 50, so 801 fills column 51. For 800 to 809, the
                        ' subgroup's expression from oModObj.CR_f77GetExprGrupamento also fills
                        ' vtDirfRRA at the same index.
                        vtDirf(i, col + 50) = nValorCpo
                        If col < 10 Then
                            GrupoRRA = oModObj.CR_f77GetExprGrupamento("000", vrCodGrupo, dsetdet.Fields("grrCodSubGrupo").Value)

                            ' The expression is split on # into CodRetencao, DeclPagador,
                            ' NroProcesso, IdTpAdv, InscrAdv, NomeAdv and Natureza, with an
                            ' optional VrPgAdv after them. Each of the first six fields needs a
                            ' closing #. A#B#C#D#E#F#G gives Natureza G and VrPgAdv 0, while
                            ' A#B#C#D#E#F#G#H gives Natureza G and VrPgAdv H.
                            PosIniBusca = 1
                            PosFimBusca = InStr(PosIniBusca, GrupoRRA, "#")
                            vtDirfRRA(col).CodRetencao = Mid(GrupoRRA, PosIniBusca, PosFimBusca - PosIniBusca)

                            PosIniBusca = PosFimBusca + 1
                            PosFimBusca = InStr(PosIniBusca, GrupoRRA, "#")
                            vtDirfRRA(col).DeclPagador = Mid(GrupoRRA, PosIniBusca, PosFimBusca - PosIniBusca)

                            PosIniBusca = PosFimBusca + 1
                            PosFimBusca = InStr(PosIniBusca, GrupoRRA, "#")
                            vtDirfRRA(col).NroProcesso = Mid(GrupoRRA, PosIniBusca, PosFimBusca - PosIniBusca)

                            PosIniBusca = PosFimBusca + 1
                            PosFimBusca = InStr(PosIniBusca, GrupoRRA, "#")
                            vtDirfRRA(col).IdTpAdv = Mid(GrupoRRA, PosIniBusca, PosFimBusca - PosIniBusca)

                            PosIniBusca = PosFimBusca + 1
                            PosFimBusca = InStr(PosIniBusca, GrupoRRA, "#")
                            vtDirfRRA(col).InscrAdv = Mid(GrupoRRA, PosIniBusca, PosFimBusca - PosIniBusca)

                            PosIniBusca = PosFimBusca + 1
                            PosFimBusca = InStr(PosIniBusca, GrupoRRA, "#")
                            vtDirfRRA(col).NomeAdv = Mid(GrupoRRA, PosIniBusca, PosFimBusca - PosIniBusca)

                            PosIniBusca = PosFimBusca + 1
                            PosFimBusca = InStr(PosIniBusca, GrupoRRA, "#")
                            If PosFimBusca = 0 Then
                                vtDirfRRA(col).Natureza = Mid(GrupoRRA, PosIniBusca)
                                vtDirfRRA(col).VrPgAdv = "0"
                            Else
                                vtDirfRRA(col).Natureza = Mid(GrupoRRA, PosIniBusca, PosFimBusca - PosIniBusca)
                                PosIniBusca = PosFimBusca + 1
                                ValorPago = Mid(GrupoRRA, PosIniBusca)
                                vtDirfRRA(col).VrPgAdv = Mid(GrupoRRA, PosIniBusca)
                            End If
                        End If
                    ElseIf iGrupRub = 9 Then
                        ' Group 9 shifts by 170, so 901 fills column 171. Codes whose first digit
                        ' is 0, 1, 6 or 7 match no branch and are dropped.
                        vtDirf(i, col + 170) = nValorCpo
                    End If
                End If
                iComando = 21
                dsetdet.MoveNext()
            Loop

            iComando = 22
            ' i must be set again here. The 101 to 108 branches leave it alone, and a header with
            ' no detail rows leaves it at 14 from the clearing loop, which is past the last row of
            ' vtDirf.
            i = Month(dsethea.Fields("fihDataPagto").Value)

            iComando = 23
            ' For payroll type 4, columns 1, 2, 3, 5, 6 and 7 of the month row are added into row
            ' 13 and then cleared in the month row, so these amounts count once, in row 13. Column
            ' 4 is not moved because it is set below from valTotDedINSS.
            If dsethea.Fields("tflTipoFolha").Value = 4 Then                'Décimo Terceiro
                vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(i, 1)
                vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(i, 2)
                vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(i, 3)
                vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(i, 5)
                vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(i, 6)
                vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(i, 7)
                vtDirf(i, 1) = 0
                vtDirf(i, 2) = 0
                vtDirf(i, 3) = 0
                vtDirf(i, 5) = 0
                vtDirf(i, 6) = 0
                vtDirf(i, 7) = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
            End If

            iComando = 24
            ' When no 101 amount was found but the header has dependants, the deduction is
            ' estimated as fihDepIRRF times vtDedDep for the payment month. For example, 2
            ' dependants at 100 give 200. valDepend gets the same estimate only when subgroup 108
            ' has a name.
            If valTotDedINSS = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                valTotDedINSS = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If
            If valDepend = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                valDepend = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            iComando = 25

            ' The deduction goes into column 4 of a row only when that row's column 1 is positive.
            ' The dependant amount goes into column 34 only when column 31 is positive. Rows with
            ' nothing in those columns keep 0.
            If vtDirf(i, 1) > 0 Then vtDirf(i, 4) = valTotDedINSS
            If vtDirf(13, 1) > 0 Then vtDirf(13, 4) = valTotDedINSS

            If vtDirf(i, 31) > 0 Then vtDirf(i, 34) = valDepend

            iComando = 26
            ' fGrvDirfCol(0, 1) is called once per processed header with that header's vtDirf, and
            ' fGrvDirfCol(1, 1) once after the loop. The second argument is 1 in this pass and 2
            ' in the legal-entity pass.
            iFlag = fGrvDirfCol(0, 1)
            If iFlag = -1 Then CR_sResetProgresso() : GoTo FimRotina
ProxReg:
            qLinhas = qLinhas + 1
            iFlag = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/7", qLinhas * porc)

            iComando = 27

            dsethea.MoveNext()
        Loop   'Tabela de Pessoas Fisicas

        iFlag = fGrvDirfCol(1, 1)
        If iFlag = -1 Then CR_sResetProgresso() : GoTo FimRotina

' The legal-entity pass repeats the one above with tppTipoFisJur = 2 and the CNPJ in place of the
' CPF. TIPOFOLHA is not joined, so this pass has no payroll-table filter and does not move type-4
' amounts into row 13.
ProcPessJuridica:
        'Pessoas Jurídicas
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql &= " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If
        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND tppCodRetencao is Not Null"
        Sql &= " AND fihCodPessoa = mteCodPessoa"
        Sql &= " AND fihCodPessoa = pjuCodPessoa"
        Sql &= " AND fihCodPessoa = pesCodPessoa"
        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql &= " AND tppTipoFisJur = 2"
        Sql &= " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        If HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        qtOcorr = 0
        ProcSQL = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(ProcSQL)

        If dsethea.EOF = False Then qtOcorr = 0 & dsethea.Fields("c").Value
        If qtOcorr = 0 Then GoTo ProcBenefExtFis
        porc = 100 / qtOcorr
        qLinhas = 0  'Controle de registros processados

        ProcSQL = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        ProcSQL &= " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        ProcSQL &= " PESSOA_JURIDICA.pjuCGCCompleto"
        ProcSQL &= Sql
        ProcSQL &= " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        ProcSQL &= " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(ProcSQL)

        iFlag = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If
        'Carrega variáveis auxiliares para controle das quebras
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        ' A Null or blank CNPJ gives an empty identifAnt, just as a missing CPF does in the
        ' previous pass.
        If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("pjuCGCCompleto").Value
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For col = 1 To 260
                vtDirfGlo(i, col) = 0
            Next
        Next

        For col = 0 To 9
            vtDirfRRA(col).CodRetencao = ""
            vtDirfRRA(col).DeclPagador = ""
            vtDirfRRA(col).IdTpAdv = ""
            vtDirfRRA(col).InscrAdv = ""
            vtDirfRRA(col).NomeAdv = ""
            vtDirfRRA(col).NroProcesso = ""
            vtDirfRRA(col).VrPgAdv = ""
        Next

        mesAntSal = 0 : mesAntFer = 0 : mesAntPL = 0
        mesAntSalDD = 0 : mesAntFerDD = 0 : mesAntPLDD = 0
        mes13SalDD = 0

        Do While dsethea.EOF = False

            ' A legal entity without a CNPJ is handed to fGravaOccor(1) and skipped, with the
            ' progress still advancing.
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                iFlag = fGravaOccor(1)
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                Else
                    GoTo ProxReg2
                End If
            End If
            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo ProxReg2
                End If
            End If
            'Pesquisa os valores constantes no FICHAFINANC_DETALHE
            Sql = "SELECT grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql &= " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql &= " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If
            Sql &= " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql &= " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql &= " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
            Sql &= " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
            Sql &= " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
            Sql &= " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
            Sql &= " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sql &= " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
            Sql &= " AND finCodigoRubrica = grrCodigoRubrica"
            Sql &= " GROUP BY grrCodSubGrupo"
            Sql &= " ORDER BY grrCodSubGrupo ASC"

            dsetdet = HSIS.BDConexao.Execute(Sql)

            ' Zera Valores da tabela a cada nova pessoa
            For i = 1 To 13
                For col = 1 To 260
                    vtDirf(i, col) = 0
                Next
            Next

            ' Only 201 and 203 from group 2, group 4 shifted by 30 and group 5 shifted by 20 are
            ' kept. Subgroups 101 to 108 are not treated apart here, so they count as group 1 and
            ' are dropped.
            Do While dsetdet.EOF = False
                nValorCpo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                i = Month(dsethea.Fields("fihDataPagto").Value)
                col = Strings.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                iGrupRub = Strings.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)

                If iGrupRub = 2 Then                              'Pagamentos
                    If col = 1 Then
                        vtDirf(i, col) = nValorCpo
                    ElseIf col = 3 Then
                        vtDirf(i, col) = nValorCpo
                    End If
                ElseIf iGrupRub = 4 Then
                    vtDirf(i, col + 30) = nValorCpo

                ElseIf iGrupRub = 5 Then
                    vtDirf(i, col + 20) = nValorCpo
                End If
                dsetdet.MoveNext()
            Loop

            ' One call per header with argument 2. The closing call with 1 follows the loop.
            iFlag = fGrvDirfCol(0, 2)
            If iFlag = -1 Then CR_sResetProgresso() : GoTo FimRotina
ProxReg2:
            qLinhas = qLinhas + 1
            iFlag = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/7", qLinhas * porc)
            dsethea.MoveNext()
        Loop   'Tabela de Pessoas Juridicas

        iFlag = fGrvDirfCol(1, 2)
        If iFlag = -1 Then CR_sResetProgresso() : GoTo FimRotina

' External beneficiaries of type 1 for the reference year come from BENEF_EXT_HEADER. matrExtAnt
' takes behCodBenefExt, just as codPesAnt does.
ProcBenefExtFis:
        ' Beneficiários externos - Pessoas Físicas
        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If

        Sql &= " AND behAnoRef = " & Val(CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql &= " AND behTipoPessoa = 1"

        qtOcorr = 0
        ProcSQL = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(ProcSQL)

        If dsethea.EOF = False Then qtOcorr = 0 & dsethea.Fields("c").Value
        If qtOcorr = 0 Then GoTo ProcBenefExtJur
        porc = 100 / qtOcorr
        qLinhas = 0  'Controle de registros processados

        ProcSQL = "SELECT * "
        ProcSQL = ProcSQL & Sql
        ' Sorting by branch, retention code and CPF keeps each beneficiary's header rows together.
        ProcSQL = ProcSQL & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        ProcSQL = ProcSQL & " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(ProcSQL)

        iFlag = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If
        'Carrega variáveis auxiliares para controle das quebras
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("behCPF").Value
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For col = 1 To 260
                vtDirfGlo(i, col) = 0
            Next
        Next

        For col = 0 To 9
            vtDirfRRA(col).CodRetencao = ""
            vtDirfRRA(col).DeclPagador = ""
            vtDirfRRA(col).IdTpAdv = ""
            vtDirfRRA(col).InscrAdv = ""
            vtDirfRRA(col).NomeAdv = ""
            vtDirfRRA(col).NroProcesso = ""
            vtDirfRRA(col).VrPgAdv = ""
        Next

        mesAntSal = 0 : mesAntFer = 0 : mesAntPL = 0
        mesAntSalDD = 0 : mesAntFerDD = 0 : mesAntPLDD = 0
        mes13SalDD = 0
        RendSal = 0 : RendFer = 0 : RendPL = 0

        Do While dsethea.EOF = False

            ' A beneficiary without a CPF goes to fGravaOccor(2) instead of fGravaOccor(1).
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then 'Beneficiário sem CPF
                iFlag = fGravaOccor(2)
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                Else
                    GoTo proxreg3
                End If
            End If
            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo proxreg3
                End If
            End If

            'Pesquisa os valores constantes no BENEF_EXT_DETALHE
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

            ' Zera Valores da tabela a cada novo beneficiário
            For i = 1 To 13
                For col = 1 To 260
                    vtDirf(i, col) = 0
                Next
            Next

            valTotDedINSS = 0 : valDepend = 0 : lin = 0
            RendSal = 0 : RendFer = 0 : RendPL = 0
            ' iMesBE holds the month being gathered. When a detail row starts a new month,
            ' fGrvDirfExt(0, 1) is called for the finished month before the new row is added. The
            ' last month is handed over after the loop, and fGrvDirfExt(1, 1) is called once after
            ' all beneficiaries.
            If dsetdet.EOF = False Then iMesBE = dsetdet.Fields("bedMesRef").Value Else iMesBE = 0
            Do While dsetdet.EOF = False
                If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                    'Grava os valores do mês anterior do beneficiário externo
                    iFlag = fGrvDirfExt(0, 1)
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    iMesBE = dsetdet.Fields("bedMesRef").Value
                End If

                ' The INSS deduction and the dependant amount are kept per month. They are cleared
                ' whenever the month differs from the previous row's month.
                If dsetdet.Fields("bedMesRef").Value <> lin Then
                    valTotDedINSS = 0
                    valDepend = 0
                End If

                ' i takes the reference month directly, so a bedMesRef of 3 fills row 3.
                i = dsetdet.Fields("bedMesRef").Value
                lin = i
                nValorCpo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                'Verifica o código do subgrupo lido
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    valTotDedINSS = nValorCpo
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = If(nValorCpo > 0, nValorCpo, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(nValorCpo > 0, nValorCpo, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    If Val(txeAnoRef.Text) < 2013 Then
                        RendPL = If(nValorCpo > 0, nValorCpo, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                    valDepend = nValorCpo
                Else
                    col = Strings.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                    iGrupRub = Strings.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)

                    If iGrupRub = 2 Then                              'Pagamentos
                        vtDirf(i, col) = nValorCpo
                    ElseIf iGrupRub = 3 Then                          'Décimo Terceiro
                        vtDirf(13, col) = nValorCpo
                    ElseIf iGrupRub = 4 Then
                        vtDirf(i, col + 30) = nValorCpo
                    ElseIf iGrupRub = 5 Then
                        vtDirf(i, col + 20) = nValorCpo
                    End If
                End If

                ' lin is the month of the row just read. Columns 4 and 34 of that month are
                ' refreshed with the month's running deduction and dependant values, and row 13's
                ' column 4 takes the deduction of the latest month.
                If lin <> 0 Then
                    i = lin
                    If vtDirf(i, 1) > 0 Then vtDirf(i, 4) = valTotDedINSS
                    If vtDirf(13, 1) > 0 Then vtDirf(13, 4) = valTotDedINSS
                    If vtDirf(i, 31) > 0 Then vtDirf(i, 34) = valDepend
                End If

                dsetdet.MoveNext()
            Loop
            iFlag = fGrvDirfExt(0, 1)
            If iFlag = -1 Then
                CR_sResetProgresso()
                GoTo FimRotina
            End If

proxreg3:
            qLinhas = qLinhas + 1
            iFlag = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/7", qLinhas * porc)

            dsethea.MoveNext()
            DoEvents6()
        Loop   'Benefs Externos

        iFlag = fGrvDirfExt(1, 1)
        If iFlag = -1 Then
            CR_sResetProgresso()
            GoTo FimRotina
        End If

' The legal-entity external pass uses behTipoPessoa = 2 and behCGC. It keeps only 201, 203, group
' 4 and group 5, and calls fGrvDirfExt(0, 2) once per beneficiary after all its months have been
' read.
ProcBenefExtJur:
        ' Beneficiários externos - Pessoas Jurídicas
        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If
        Sql &= " AND behAnoRef = " & Val(CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql &= " AND behTipoPessoa = 2"

        qtOcorr = 0
        ProcSQL = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(ProcSQL)

        If dsethea.EOF = False Then qtOcorr = 0 & dsethea.Fields("c").Value
        If qtOcorr = 0 Then GoTo ProcFimBenefExt
        porc = 100 / qtOcorr
        qLinhas = 0  'Controle de registros processados

        ProcSQL = "SELECT * "
        ProcSQL = ProcSQL & Sql
        ProcSQL = ProcSQL & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        ProcSQL = ProcSQL & " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(ProcSQL)

        iFlag = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If
        'Carrega variáveis auxiliares para controle das quebras
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("behCGC").Value
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For col = 1 To 260
                vtDirfGlo(i, col) = 0
            Next
        Next

        mesAntSal = 0 : mesAntFer = 0 : mesAntPL = 0
        mesAntSalDD = 0 : mesAntFerDD = 0 : mesAntPLDD = 0
        mes13SalDD = 0

        Do While dsethea.EOF = False

            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then 'Beneficiário sem CNPJ
                iFlag = fGravaOccor(2)
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                Else
                    GoTo proxReg4
                End If
            End If
            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo proxReg4
                End If
            End If

            'Pesquisa os valores constantes no BENEF_EXT_DETALHE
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

            ' Zera Valores da tabela a cada novo beneficiário
            For i = 1 To 13
                For col = 1 To 260
                    vtDirf(i, col) = 0
                Next
            Next

            Do While dsetdet.EOF = False
                nValorCpo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                ' The month comes from bedMesRef for each row, but vtDirf is handed over only once
                ' per beneficiary, with all months filled.
                i = dsetdet.Fields("bedMesRef").Value
                col = Strings.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                iGrupRub = Strings.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)

                If iGrupRub = 2 Then                              'Pagamentos
                    If col = 1 Then
                        vtDirf(i, col) = nValorCpo
                    ElseIf col = 3 Then
                        vtDirf(i, col) = nValorCpo
                    End If
                ElseIf iGrupRub = 4 Then
                    vtDirf(i, col + 30) = nValorCpo
                ElseIf iGrupRub = 5 Then
                    vtDirf(i, col + 20) = nValorCpo
                End If
                dsetdet.MoveNext()
                DoEvents6()
            Loop

            iFlag = fGrvDirfExt(0, 2)
            If iFlag = -1 Then
                CR_sResetProgresso()
                GoTo FimRotina
            End If

proxReg4:
            qLinhas = qLinhas + 1
            iFlag = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/7", qLinhas * porc)

            dsethea.MoveNext()
        Loop   'Benefs Externos

        iFlag = fGrvDirfExt(1, 2)
        If iFlag = -1 Then
            CR_sResetProgresso()
            GoTo FimRotina
        End If

ProcFimBenefExt:
        ' Both recordsets are released before the write phase, which reads from oDrf instead.
        If Not dsethea Is Nothing Then dsethea = Nothing
        If Not dsetdet Is Nothing Then dsetdet = Nothing

        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)
        ' fPesqCgcCompl signals failure with the text -1, which ends the run.
        cgcResp = fPesqCgcCompl(filial_resp)
        If Trim(cgcResp) = "-1" Then GoTo FimRotina

        ' Outside global mode the record and sequence counters restart for each company.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            vrRegDisq = 0     'Controle de registros colocados num DISQUETE
            QtReg = 0
            vrNrSeq = 0
        End If

        ' Zera Valores da tabela
        For i = 1 To 13
            For col = 1 To 260
                vtDirf(i, col) = 0
            Next
        Next

        vr_Tp2_Tot = 0

        'Primeiro Loop para totalização de Qtde de Registros
        qtOcorr = 0

        ' Each pass reads back only its own company's stored rows. In global mode the table
        ' keeps the rows of the companies already written, which are not written again.
        oDrf.CodEmpresa = sCodEmp
        oDrf.TotalSet = True
        qtOcorr = oDrf.CalcNroRegs()
        ' A company with no stored rows shows a message and goes straight to ProcProxValDed,
        ' skipping the RRA and health-plan parts as well.
        If qtOcorr = 0 Then
            Call oErr.CR_Msg(289, 16, "Crítica")
            GoTo ProcProxValDed
        End If
        porc = 100 / qtOcorr
        'Loop por ordem de filial, código de retenção
        qLinhas = 0  'Controle de registros processados
        ' MontaSet prepares the rows. The loop goes on while Retorno is 0, and LeProximo advances
        ' after each row.
        oDrf.MontaSet()

        iFlag = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        nPrimeiro = 0

        Do While oDrf.Retorno = 0

            ' The first row writes the branch header with fGeraReg1 and the first retention code,
            ' then goes straight to ProcReg, because no group is open yet.
            If nPrimeiro = 0 Then  'Consistência para o primeiro registro do loop

                nPrimeiro = 1

                filial_ant = oDrf.NroFilial
                cdret_ant = oDrf.CodRetencao

                cgcDecl = fPesqCgcCompl(ByVal6(oDrf.NroFilial))
                If Trim(cgcDecl) = "-1" Then CR_sResetProgresso() : GoTo FimRotina
                filialCGCCompleto = cgcDecl

                iFlag = fPesqFil(ByVal6(oDrf.NroFilial))
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If

                iFlag = fGeraReg1()
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If

                iFlag = fGeraRegCodReceita(oDrf.CodRetencao)
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If

                GoTo ProcReg

            End If

            'Verifica se o registro em questão é de uma nova filial, caso seja processa a quebra de FILIAL
            If oDrf.NroFilial <> filial_ant Then

                iFlag = fGeraReg3()
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If
                If opTpProc(1).Value = True Then
                    iFlag = fGeraRegFimDirf()
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If
                    vrNrSeq = 0
                    ListaFiliais.Push(1)
                    'Abrir novo arquivo
                    GoTo ProcQuebraBlocoNovoDirf
                Else
                    GoTo ProcNovaFilial
                End If
ProcRetQuebraFilial:
                ' QtReg = -1 means the user cancelled the disk change. The run then goes to the
                ' report without further records and without the final end record.
                If QtReg = -1 Then GoTo ProcAux
' This label is reached both from a branch change without opTpProc(1) and after the new file has
' been opened.
ProcNovaFilial:
                filial_ant = oDrf.NroFilial
                cdret_ant = oDrf.CodRetencao

                cgcDecl = fPesqCgcCompl(ByVal6(oDrf.NroFilial))
                If Trim(cgcDecl) = "-1" Then CR_sResetProgresso() : GoTo FimRotina
                filialCGCCompleto = cgcDecl

                iFlag = fPesqFil(ByVal6(oDrf.NroFilial))
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If

                iFlag = fGeraReg1()
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If

                iFlag = fGeraRegCodReceita(oDrf.CodRetencao)
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If
            Else
                ' Within the same branch, a new retention code closes the previous group and opens
                ' a new one, without a new branch header.
                If oDrf.CodRetencao <> cdret_ant Then
                    iFlag = fGeraReg3()
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    iFlag = fGeraRegCodReceita(oDrf.CodRetencao)
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    cdret_ant = oDrf.CodRetencao
                End If
            End If
ProcReg:

            'Gera registros DIRF Beneficiários de cada FILIAL
            iFlag = fGeraReg2()
            If iFlag = -1 Then
                CR_sResetProgresso()
                GoTo FimRotina
            End If

            ' Unless opMgDest(0) is selected, each file is closed once vrRegDisq passes 1900. The
            ' end record is written and 2 is pushed, so the split returns to ProcRetQuebraBloco
            ' inside this If, and the loop then goes on with the next row in the new file.
            If opMgDest(0).Value = False Then
                If vrRegDisq > 1900 Then
                    iFlag = fGeraRegFimDirf()
                    ListaFiliais.Push(2)
                    GoTo ProcQuebraBlocoNovoDirf
ProcRetQuebraBloco:
                    If QtReg = -1 Then GoTo ProcAux
                End If
            End If

            qLinhas = qLinhas + 1
            iFlag = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/7", qLinhas * porc)
            oDrf.LeProximo()
        Loop        'Próximo registro de oDrf

        ' After the last row, the open code group is closed.
        iFlag = fGeraReg3()
        If iFlag = -1 Then
            CR_sResetProgresso()
            GoTo FimRotina
        End If
        'Segunda parte: rendimentos recebidos acumuladamente
        qtOcorr = 0

        ' In global mode the RRA rows are read with company code 000 rather than the current
        ' company.
        With oDrfRRA
            If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
                .CodEmpresa = "000"
            Else
                .CodEmpresa = sCodEmp
            End If
            .TotalSet = True
            qtOcorr = .CalcNroRegs()
            If qtOcorr = 0 Then
                GoTo fimseg_parte
            End If
            porc = 100 / qtOcorr
            qLinhas = 0  'Controle de registros processados
            .MontaSet()

            iFlag = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrfRRA.CodEmpresa, "", 0)

            nPrimeiro = 0

            ' Here the break is on NrRRA. Each new number closes the previous group with fGeraReg3
            ' and writes fGeraRegIndPagRRA and the retention code before that number's rows from
            ' fGeraReg2RRA.
            Do While .Retorno = 0

                If nPrimeiro = 0 Then  'Consistência para o primeiro registro do loop

                    nPrimeiro = 1

                    nro_rra = .NrRRA

                    iFlag = fGeraRegIndPagRRA()
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    iFlag = fGeraRegCodReceita(.CodRetencao)
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    GoTo ProcReg_RRA

                End If

                'Verifica se o registro é de um novo RRA, caso seja processa a quebra
                If .NrRRA <> nro_rra Then

                    iFlag = fGeraReg3()
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    iFlag = fGeraRegIndPagRRA()
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    iFlag = fGeraRegCodReceita(.CodRetencao)
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If

                    nro_rra = .NrRRA

                End If
ProcReg_RRA:

                'Gera registros DIRF Beneficiários de cada RRA
                iFlag = fGeraReg2RRA()
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If

                qLinhas = qLinhas + 1
                iFlag = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/7", qLinhas * porc)
                .LeProximo()

            Loop   'Próximo registro de oDrfRRA
        End With

        ' This closes the last RRA group. With no RRA rows, the jump to fimseg_parte skips it.
        iFlag = fGeraReg3()
        If iFlag = -1 Then
            CR_sResetProgresso()
            GoTo FimRotina
        End If

fimseg_parte:

        'Plano privado de assistência à saúde
        If chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            GoTo ProcProxValDed
        End If

        ' Health-plan amounts are summed per provider CNPJ, provider, titular CPF, beneficiary
        ' CPF, birth date, person and dependant number. Only headers with retention code 0561 and
        ' payments between dtInicio and DtFinal count. VLR and VLRCO are later added together for
        ' each row.
        Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR,"
        Sql &= " sum(finVlrCoparticipacao) AS VLRCO"
        Sql &= " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
        If HSIS.CustomID = "CST0004" Then
            Sql &= " RUBRICA,"
        End If
        ' With chkDeclPlanoSaudeGeral unchecked, the DIRF table is joined, so only titulars
        ' already stored for this company with code 0561 are declared.
        If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
        Else
            Sql &= " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
        End If
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If
        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND tppCodRetencao ='0561'"
        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql &= " AND fihCodPessoa = finCodPessoa"
        Sql &= " AND fihDataCompet = finDataCompet"
        Sql &= " AND fihTipoFolha = finTipoFolha"
        Sql &= " AND fihTipoFolhaSecund = finTipoFolhaSecund"
        Sql &= " AND fihDtInicVigencia = finDtInicVigencia"
        Sql &= " AND fihCaracFolha = finCaracFolha"
        Sql &= " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql &= " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql &= " AND finCodFornecedor = prsCodPrestador"
        ' When P_EmpPrest is not 000, providers are read for the current company. Otherwise they
        ' are read under company 000.
        If P_EmpPrest <> "000" Then
            Sql &= " AND prsCodEmpresa = '" & sCodEmp & "'"
        Else
            Sql &= " AND prsCodEmpresa = '" & P_EmpPrest & "'"
        End If
        If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " AND drfCodEmpresa = '" & sCodEmp & "'"
            Sql &= " AND finBenefCPFTitular = drfIdentificacao"
            Sql &= " AND drfCodRetencao = '0561'"
        End If
        If HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If
        ' For the CST0004 custom ID, only rubrics of type D are summed.
        If HSIS.CustomID = "CST0004" Then
            Sql &= " AND finCodigoRubrica = rubCodigoRubrica"
            Sql &= " AND rubTipo = 'D'"
        End If

        Sql &= " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente"
        ' Sorting by provider CNPJ and then titular CPF keeps each titular's rows together under
        ' one provider, which the grouping loop below depends on.
        Sql &= " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente"

        dsethea = HSIS.BDConexao.Execute(Sql)
        If dsethea.EOF Then
            GoTo ProcProxValDed
        End If

        iFlag = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        qtOcorr = 0
        ' The rows are counted by walking the recordset, and the query is then run again so that
        ' reading starts from the first row.
        Do While dsethea.EOF = False
            qtOcorr = qtOcorr + 1
            dsethea.MoveNext()
        Loop

        porc = 100 / qtOcorr

        qLinhas = 0  'Controle de registros processados

        dsethea = HSIS.BDConexao.Execute(Sql)

        ' The plan's opening record and the first provider's record are written before the loop,
        ' both taken from the first row.
        iFlag = fGeraRegIndPagPlanoPrivAssMed()
        If iFlag = -1 Then
            CR_sResetProgresso()
            GoTo FimRotina
        End If
        iFlag = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
        If iFlag = -1 Then
            CR_sResetProgresso()
            GoTo FimRotina
        End If
        ' CnpjPrestadorSQL and CPFTitulAnt start from the first row, so the first row always takes
        ' the gathering branch.
        CnpjPrestadorSQL = dsethea.Fields("prsCGCCompleto").Value
        CPFTitulAnt = dsethea.Fields("finBenefCPFTitular").Value
        ' vtRegBenef is rebuilt with two slots: index 1 holds the titular and dependants start at
        ' index 2. nTagPreenchido below 2 means no dependant has been placed yet.
        ReDim vtRegBenef(0)
        ReDim vtRegBenef(1)
        nTagPreenchido = 0        'Consistência de duplicidade

        Do While dsethea.EOF = False
            ' These message boxes are diagnostic. They appear only when txNRegistros is above 0
            ' and at least that many rows have been processed.
            If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                MsgBox6("Display 1 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
            End If
            If dsethea.Fields("finBenefCPFTitular").Value = CPFTitulAnt And CnpjPrestadorSQL = dsethea.Fields("prsCGCCompleto").Value Then
                'Juntar valores
                If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then
                    'Beneficiário Principal é o Titular
                    If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 2 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                    End If
                    ' A row whose beneficiary CPF is the titular's adds its value to slot 1. The
                    ' other fields of slot 1 are rewritten from the current row.
                    vtRegBenef(1).CPF = dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                    vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(1).RelDepend = ""
                    vtRegBenef(1).Proc = 0
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                ElseIf Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then
                    If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 3 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                    End If
                    'Validar se o beneficiário é dependente do titular
                    iIdade = DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal)
                    If Format6(DateAdd6("yyyy", iIdade, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd") > Format6(DtFinal, "yyyy/mm/dd") Then
                        iIdade = iIdade - 1
                    End If
                    If iIdade < 0 Then iIdade = 0 'Tratado como menor devido a datas de nascimento digitadas incorretamente
                    ' Under 18, the row becomes a dependant entry even without a CPF.
                    If iIdade < 18 Then 'Incluir como dependente
                        'Verificar se o dependente já foi incluído anteriormente
                        'Se encontrar, somar o valor ao dependente
                        'Se não encontrar o beneficiário incluir o mesmo
                        If nTagPreenchido < 2 Then   'Consistência de duplicidade
                            nTagPreenchido = 2
                            ReDim Preserve vtRegBenef(nTagPreenchido)
                        Else
                            JaExiste = False
                            For i = 2 To UBound6(vtRegBenef, 1)
                                CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value
                                NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                If CPFBenef = vtRegBenef(i).CPF And DataNascBenef = vtRegBenef(i).DataNasc And NomeDep = vtRegBenef(i).Nome Then
                                    nTagPreenchido = i
                                    JaExiste = True
                                    Exit For
                                End If
                            Next
                            If Not JaExiste Then
                                nTagPreenchido = UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(nTagPreenchido)
                            End If
                        End If

                        vtRegBenef(nTagPreenchido).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(nTagPreenchido).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(nTagPreenchido).Valor = vtRegBenef(nTagPreenchido).Valor + oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                        vtRegBenef(nTagPreenchido).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(nTagPreenchido).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(nTagPreenchido).Proc = 0
                        vtRegBenef(nTagPreenchido).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(nTagPreenchido).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        ' Slot 1 is given the titular's CPF and name each time, so it is filled
                        ' even when the titular's own row never appears.
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                        'Maior de idade com CPF: beneficiário próprio
                        If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                            MsgBox6("Display 4 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                        End If
                        ' Adults with a CPF use the same search and placement as minors, so they
                        ' become separate entries.
                        If nTagPreenchido < 2 Then    'Consistência de duplicidade
                            nTagPreenchido = 2
                            ReDim Preserve vtRegBenef(nTagPreenchido)
                        Else
                            JaExiste = False
                            For i = 2 To UBound6(vtRegBenef, 1)
                                CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value
                                NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                If CPFBenef = vtRegBenef(i).CPF And DataNascBenef = vtRegBenef(i).DataNasc And NomeDep = vtRegBenef(i).Nome Then
                                    nTagPreenchido = i
                                    JaExiste = True
                                    Exit For
                                End If
                            Next
                            If Not JaExiste Then
                                nTagPreenchido = UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(nTagPreenchido)
                            End If
                        End If
                        vtRegBenef(nTagPreenchido).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(nTagPreenchido).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(nTagPreenchido).Valor = vtRegBenef(nTagPreenchido).Valor + oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                        vtRegBenef(nTagPreenchido).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(nTagPreenchido).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(nTagPreenchido).Proc = 0
                        vtRegBenef(nTagPreenchido).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(nTagPreenchido).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    Else        'Sem CPF para o dependente, colocar no Titular
                        If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                            MsgBox6("Display 5 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                        End If
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                        vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    End If
                ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                    'Sem data de nascimento, mas com CPF
                    If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 6 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                    End If
                    If nTagPreenchido < 2 Then
                        nTagPreenchido = 2
                        ReDim Preserve vtRegBenef(nTagPreenchido)
                    Else
                        JaExiste = False
                        For i = 2 To UBound6(vtRegBenef, 1)
                            CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                            DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value
                            NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            If CPFBenef = vtRegBenef(i).CPF And DataNascBenef = vtRegBenef(i).DataNasc And NomeDep = vtRegBenef(i).Nome Then
                                nTagPreenchido = i
                                JaExiste = True
                                Exit For
                            End If
                        Next
                        If Not JaExiste Then
                            nTagPreenchido = UBound6(vtRegBenef, 1) + 1
                            ReDim Preserve vtRegBenef(nTagPreenchido)
                        End If
                    End If
                    vtRegBenef(nTagPreenchido).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(nTagPreenchido).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(nTagPreenchido).Valor = vtRegBenef(nTagPreenchido).Valor + oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                    vtRegBenef(nTagPreenchido).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(nTagPreenchido).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(nTagPreenchido).Proc = 0
                    vtRegBenef(nTagPreenchido).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(nTagPreenchido).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                Else
                    'Sem data de nascimento e sem CPF: juntar os valores no titular
                    If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 7 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                    End If
                    ' With neither a birth date nor a CPF, the amount is added to the titular's
                    ' slot.
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                End If
            Else        'CPF Titular ou Prestador diferente: gravar o titular corrente
                If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                    MsgBox6("Display 8 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                End If

                ' When the titular or the provider changes, the gathered group is written with
                ' fGeraRegBenefAssMed, and a new provider also gets its own record. The slots are
                ' then reset, and Continue Do reads the same row again without MoveNext, so that
                ' row becomes the first of the new group and is counted then.
                iFlag = fGeraRegBenefAssMed()
                If iFlag = -1 Then
                    CR_sResetProgresso()
                    GoTo FimRotina
                End If

                CPFTitulAnt = dsethea.Fields("finBenefCPFTitular").Value

                If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                    MsgBox6("Display 9 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                End If

                If dsethea.Fields("prsCGCCompleto").Value <> CnpjPrestadorSQL Then
                    If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 10 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                    End If
                    If CDbl(txNRegistros.Text) > 0 And qLinhas >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 11 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & CPFTitulAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & CnpjPrestadorSQL, vbCritical, "Monitoramento")
                    End If
                    iFlag = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                    If iFlag = -1 Then
                        CR_sResetProgresso()
                        GoTo FimRotina
                    End If
                    CnpjPrestadorSQL = dsethea.Fields("prsCGCCompleto").Value
                End If
                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)
                nTagPreenchido = 0
                Continue Do
            End If

            qLinhas = qLinhas + 1
            iFlag = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 7/7 Reg.: " & qLinhas, qLinhas * porc)
            dsethea.MoveNext()
        Loop

        ' The last group gathered is written after the loop.
        iFlag = fGeraRegBenefAssMed()
        If iFlag = -1 Then
            CR_sResetProgresso()
            GoTo FimRotina
        End If
ProcProxValDed:

        ' In global mode control returns to ProcProxEmp for the next company. The end record is
        ' written once, when the list runs out.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then GoTo ProcProxEmp

ProcFimDirf:
        'Gera registro tipo 9
        iFlag = fGeraRegFimDirf()
        If iFlag = -1 Then
            CR_sResetProgresso()
            GoTo FimRotina
        End If

ProcAux:
        CR_sResetProgresso()
        Me.Refresh()
        'Gera o relatório
        CR_s77SetRPreviewDim(Report1, "DIRF")
        ' The occurrence report is printed only when lgOcorr is 1. In global mode no selection is
        ' applied, and otherwise rows are limited to the current company. Quotes in the company
        ' name are doubled so the formula text stays valid.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
            If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If
            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)
            ' A failed print shows the report's own error code and message.
            If Not Report1.Action(1) Then
                iFlag = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If
FimRotina:
        CR_sResetProgresso()
        Me.Refresh()

        ' Only a file that is still open is closed. After a cancelled disk change ArquivoAberto is
        ' 0 and nothing is closed.
        If ArquivoAberto = -1 Then
            FileClose6(ArqMagto)
        End If
        MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

TratarErro:
        ' 32755 comes from the dialog's CancelError. Errors 71 and 76 on the first file send the
        ' user back to choose a path, while after a split, with TamArq above 1, they end the run.
        If Err.Number = 32755 Then
            MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        ElseIf Err.Number = 71 And TamArq > 1 Then
            MsgBox6("Unidade não preparada!", vbCritical, "Geração DIRF")
            GoTo FimRotina
        ElseIf Err.Number = 76 And TamArq > 1 Then
            MsgBox6("Caminho inexistente!", vbCritical, "Geração DIRF")
            GoTo FimRotina
        ElseIf Err.Number = 71 Then
            MsgBox6("Unidade não preparada!", vbCritical, "Geração DIRF")
            Resume PrepPathDirf
        ElseIf Err.Number = 76 Then
            MsgBox6("Caminho inexistente!", vbCritical, "Geração DIRF")
            Resume PrepPathDirf
        End If
        ' Any other error goes to oErr.CR_TrataErros with iComando in the title. A result of 4
        ' retries the failing line, 5 continues after it, and anything else ends at FimRotina.
        iFlag = oErr.CR_TrataErros(Err.Number, ErrorToString(), 1, "Geração DIRF Ln.: " & iComando)
        Select Case iFlag
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        Resume FimRotina
        Resume

' This block is reached only by GoTo, after a value has been pushed onto ListaFiliais.
ProcQuebraBlocoNovoDirf:
        'Fecha o arquivo corrente e abre o próximo
        If ArquivoAberto = -1 Then
            FileClose6(ArqMagto)
        End If
        ArquivoAberto = 0
        ' On a disk-change prompt, Cancel sets QtReg to -1 and returns without opening a file. The
        ' return point sees -1 and goes to ProcAux.
        If opMgDest(2).Value Then
            iFlag = MsgBox6("Coloque outro disquete na unidade!", vbOKCancel, "Troca de Disquete")
            If iFlag = vbCancel Then
                QtReg = -1
                GoTo ProcQuebraBloco
            End If
            QtReg = 0
        Else
            QtReg = 0
        End If

        TamArq = TamArq + 1
        ' TamArq, which is 2 at the first split, replaces the last three characters, so
        ' DIRF.TXT.001 becomes DIRF.TXT.002.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            dirfFile = Mid(dirfFile, 1, Len6(dirfFile) - 3)
            dirfFile = dirfFile & Format6(TamArq, "000")
        End If

        'Cria arquivo texto para gravação das informações
        ArqMagto = FreeFile6(0)

        FileOpen6(ArqMagto, dirfFile, OpenMode.Output, , , 730)
        ArquivoAberto = True
        ' The record count restarts for the new file, so the 1900 limit applies to each file
        ' separately.
        vrRegDisq = 0
ProcQuebraBloco:
        ' An empty stack raises error 3, which goes to TratarErro. Otherwise the popped value
        ' chooses the label to return to.
        If ListaFiliais.Count = 0 Then Err.Raise(3)
        Select Case ListaFiliais.Pop()
            Case 1
                GoTo ProcRetQuebraFilial
            Case 2
                GoTo ProcRetQuebraBloco
        End Select

    End Sub
End Class
