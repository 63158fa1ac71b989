Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods
Imports CRLib80

Partial Friend Class f76Dirf2018RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Numeric labels 1 to 27 mark stages so that Erl, used in the error title at L17, can name the
    ''' stage reached; the stages after the employee pass carry no numeric label. Label 7 is also
    ''' the jump target that starts the next company in global mode.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click
        Dim nrproc As Short
        Dim PilhaDisq As New Stack(Of Integer)
        Dim NomArquDisq As String
        ' d marks whether the output file is open (-1 after FileOpen6). f is set to 1 just before
        ' opening and decides how L17 treats drive and path errors. e is passed to TrocaDisq, and
        ' -1 there ends writing. g collects return values that are not tested, except the one from
        ' CR_TrataErros. h serves as a hyphen position, a loop index and a month row.
        Dim d, e, f, g, h As Short
        Dim i As Integer
        Dim percentprgbar As Single
        Dim k, l As Short
        Dim vm3 As Double
        Dim n As Short
        Dim unid_grav As String
        Dim DedPrev As Double
        ' iQuebra is 0 before the first row of each write loop and 1 afterwards, so the first row
        ' opens a declaration or group without comparing against earlier values.
        Dim q, iQuebra As Short
        Dim reg_ped As Integer
        Dim sSql As String
        Dim vlr As Double
        Dim txprsCGCCompleto, txfinBenefCPFTitular As String
        ' indexpos is the vtRegBenef slot of the dependent last written in the health-plan loop; 0
        ' means no dependent yet in the current group, so the next one goes to slot 2 without a
        ' search.
        Dim indexpos, iano As Short
        Dim CPFBenef As String
        Dim DataNascBenef As Object
        Dim indBenRegSaudetrat As Boolean
        Dim NomeDep As String
        Dim msg As String
        Dim GrupoRRA As String
        Dim l1, posFim As Short
        Dim vlr9 As Double
        Dim aux As String
        Dim cpfR, cpfRespDec As String

        ' Every runtime error from here on, including the one raised by cancelling the save
        ' dialog, is sent to L17.
        On Error GoTo L17

        ' Val returns 0 for blank or non-numeric text, so those fail the lower bound too; "abc"
        ' gives 0 and "2017" passes. Each validation failure below shows a message, moves to the
        ' tab holding the field, focuses it and leaves before anything is opened or deleted.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            g = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        'SS73579
        If opGrupo(1).Value Then
            ' A group name is required only when the second grouping option is chosen; the first
            ' option instead fixes vrCodGrupo just below.
            If Trim(txDenomGrupo.Text) = "" Then
                g = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        ' vrCodGrupo selects the rubric grouping: every subgroup lookup and every detail query
        ' below filters grrCodGrupo by it. With the other option chosen, this handler leaves it at
        ' its current value.
        If opGrupo(0).Value = True Then
            vrCodGrupo = 7
        End If

        ' The death date is optional; it is checked as a date only when the box holds something.
        If Trim(CRBiblioteca.GetTextBoxValue(txeDtObito)) <> "" Then
            Dim txeDtObitoGetTextBox As String = txeDtObito.FormattedText
            If Not IsDate6(txeDtObitoGetTextBox) Then
                g = oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDtObito.SetFocus()
                Exit Sub
            End If
        End If

        ' The inventory CPF is optional. When filled, an 11-character value with valid check
        ' digits passes silently; any other length, or a bad check digit, asks for confirmation
        ' and continues only on Yes.
        Dim cpf_invent As String
        cpf_invent = CRBiblioteca.GetTextBoxValue(txeCPfInvent)
        If (Trim(cpf_invent) <> "") Then
            If Len6(cpf_invent) = 11 Then
                If Not oLib.CR_fCalcDgCPF(cpf_invent) Then
                    If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                        SSTab1.Tab = 1
                        txeCPfInvent.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 1
                    txeCPfInvent.SetFocus()
                    Exit Sub
                End If
            End If
        End If

        If Trim(txNomeResp.Text) = "" Then
            g = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 3
            txNomeResp.SetFocus()
            Exit Sub
        End If

        ' Unlike the inventory CPF, this one is checked even when empty: an empty value has length
        ' 0, not 11, so the user must confirm with Yes to go on. A value such as "123" (length 3)
        ' asks directly, without a digit check.
        cpfR = CRBiblioteca.GetTextBoxValue(txeCPF)
        If Len6(cpfR) = 11 Then
            If Not oLib.CR_fCalcDgCPF(cpfR) Then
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

        ' The phone must be area code, hyphen, number, with both parts numeric. For "11-5555" h is
        ' 3, the part before is "11" and the part after is "5555"; a value with no hyphen is
        ' rejected outright.
        h = InStr(txTel.Text, "-")
        If h = 0 Then
            g = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        If Not IsNumeric6(Mid(txTel.Text, 1, h - 1)) Then
            g = oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        If Not IsNumeric6(Mid(txTel.Text, h + 1, Len6(txTel.Text))) Then
            g = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        ' Only after both parts pass are they kept in the form-level dddTelefResp and
        ' nroTelefResp; Mid with the full length as its count simply takes the rest of the text.
        dddTelefResp = Mid(txTel.Text, 1, h - 1)
        nroTelefResp = Mid(txTel.Text, h + 1, Len6(txTel.Text))
        ' The extension is optional but must be numeric when present.
        If Trim(txRamalResp.Text) <> "" Then
            If Not IsNumeric6(Trim(txRamalResp.Text)) Then
                g = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 3
                txRamalResp.SetFocus()
                Exit Sub
            End If
        End If

        ' Fax is optional. When filled it is validated like the phone, but only the part after the
        ' hyphen is stored in nrofaxResp; the area code is checked and then discarded.
        If Trim(txFax.Text) = "" Then
            nrofaxResp = ""
        Else
            h = InStr(txFax.Text, "-")
            If h = 0 Then
                g = oErr.CR_Msg(375, 16, "DIRF")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not IsNumeric6(Mid(txFax.Text, 1, h - 1)) Then
                g = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not IsNumeric6(Mid(txFax.Text, h + 1, Len6(txFax.Text))) Then
                g = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            nrofaxResp = Mid(txFax.Text, h + 1, Len6(txFax.Text))
        End If

        ' An event date is required for every declaration situation except the first option.
        If Not opSitDecl(0).Value Then
            If Not IsDate6(txeDataEvento.FormattedText) Then
                g = oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The estate responsible's CPF follows the same rule as the responsible's CPF: an empty or
        ' wrong-length value still needs an explicit Yes.
        cpfRespDec = CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If Len6(cpfRespDec) = 11 Then
            If Not oLib.CR_fCalcDgCPF(cpfRespDec) Then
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

        ' Both amount boxes on the first tab must hold numbers before generation can start.
        If Not IsNumeric6(txVal.Text) Then
            g = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(txValAnualMinimo.Text) Then
            g = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If

        ' A non-numeric record threshold is silently reset to 0 rather than rejected. The
        ' health-plan loop compares its progress counter against this value and shows its
        ' monitoring boxes only when it is greater than 0, so 0 turns them off.
        If Not IsNumeric6(txNRegistros.Text) Then txNRegistros.Text = 0

        'Aviso sobre o Abono Pecuniário
1:
        ' When the allowance option is ticked, the user must confirm the stated limits; any answer
        ' but Yes returns to tab 1 without generating.
        If chkTratamAbono.Value = 1 Then
            msg = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            msg = msg & " limites e exigências estabelecidos para declaração na DIRF."
            msg = msg & " Você confirma a escolha?"

            If MsgBox6(msg, vbYesNo, "Abono Pecuniário") <> vbYes Then
                SSTab1.Tab = 1
                Exit Sub
            End If
        End If

        SSTab1.Tab = 0

        'SS73581
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)

        ' Subgroup 508 must have a name in the chosen grouping, as the message explains; an empty
        ' name stops the run here, before the save dialog or any deletion.
        If Trim(sDenomOutrRend) = "" Then
            MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!",
                    vbCritical, "Geração DIRF")
            Exit Sub
        End If
        ' sExSG108 holds the name of subgroup 108; when it is blank, the employee pass does not
        ' fall back to a dependent-based value for DedPrev.
        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)

        'Verifica se uma ou mais empresas devem ser selecionadas
        If chkGlobal.Value = 1 Then
            ' In global mode the list comes from CR_GetStrRestricao for the logical-access
            ' restriction type. A comma is appended so the parser at label 7 finds a terminator
            ' after the last code; "001,002" becomes "001,002,".
            sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.CRTRAcessoLogico)
            sListaEmp += ","
        End If

        'Chama dialog para obtencao do nome do arquivo e do path a ser gerado
2:
        ' d = 0 says the file is not open yet. Label 2 is also where L17 resumes after a drive or
        ' path error while f is 1 or less, so the dialog is shown again.
        d = 0
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = ""
        ' With CancelError on, pressing Cancel raises a trappable error that lands in L17 instead
        ' of returning a file name.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2 'Save

        ' DoEvents6 and Refresh let the form repaint after the dialog closes, before the drive
        ' check.
        DoEvents6()
        Me.Refresh()
        NomArquDisq = oCmDialog.FileName

        'Verifica se a unidade de gravacao eh a, b ou c
        unid_grav = VB.Left(NomArquDisq, 1)

        'Critica a unidade de gravacao para Meio Magnetico igual a
        'disco rigido ou disquete
        If (opMgDest(0).Value) Or (opMgDest(1).Value) Then
            ' unid_grav is the first character of the chosen path. Destinations 0 and 1 reject
            ' drives A and B, while destination 2 accepts only A or B; "C:\DIRF.TXT" fails under
            ' destination 2.
            If unid_grav = "A" Or unid_grav = "B" Then
                g = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        'Critica a unidade de gravacao para Meio Magnetico igual
        'a unidade de disquete
        If (opMgDest(2).Value) Then
            If unid_grav <> "A" And unid_grav <> "B" Then
                g = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If
3:
        ' An empty name stops here with nothing opened.
        If NomArquDisq = "" Then
            Exit Sub
        End If

        'Trata as remessas das unidades disquete e fita magnetica
        If opMgDest(1).Value Or opTpProc(1).Value Then
            'Trata as remessas do disquete
            NomArquDisq = NomArquDisq & ".001"
        End If

        ' For destination 1 or process type 1 the name gets ".001" appended just above, so
        ' "DIRF.TXT" is opened as "DIRF.TXT.001". f is 1 from here on and can only exceed 1 after
        ' being passed to TrocaDisq, which is what L17 checks for drive and path errors.
        f = 1
        ' The handle is kept in ArqMagto; L15 closes it.
        ArqMagto = FreeFile6(0)
        FileOpen6(ArqMagto, NomArquDisq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 1000)
        ' d becomes -1 only after the open succeeds, which lets L15 close the file without
        ' touching an unopened handle.
        d = -1 'True

        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        'Carga Dep. IRRF
4:
        ' Every helper in this handler reports failure by returning -1, and each such return ends
        ' the run at L15. The dependent deduction data is loaded once, before the company loop.
        k = fCargaDedDep()
        If k = -1 Then
            GoTo L15
        End If

        'Monta procuração unificada de todas as empresas
5:
        ' With unified procuration on, each payee query below filters on all companies in
        ' tbEmpUnif, from index 1 to its upper bound, instead of sCodEmp alone.
        If chkProcUnif.Value = 1 Then
            k = fMontaProcUnif()
            If k = -1 Then
                GoTo L15
            End If
        End If

        'Deleta ocorrencia e dirf caso exista
6:
        ' Global mode empties the four DIRF tables once, before any company is processed; the
        ' per-company deletes at label 10 run only in single mode. So in global mode the rows of
        ' earlier companies stay stored while later ones are added.
        If chkGlobal.Value = 1 Then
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

        'Inicializa variaveis
        iIndEmp = 0
        ' These counters are reset once per run. In global mode vrRegDisq, e and vrNrSeq then
        ' carry over from one company to the next, while single mode resets them again before
        ' writing.
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        e = 0
        vrNrSeq = 0

        'Começa a geração da DIRF
        'loop para pegar empresas selecionadas
7:
        ' Parsing keeps iIndEmp on the comma that ended the previous code. For "001,002,": the
        ' first pass starts at 1, finds the comma at 4 and takes "001"; the next starts at 5,
        ' finds 8 and takes "002"; the third starts at 9, finds none and jumps to L12 to write the
        ' end record.
        If chkGlobal.Value = 1 Then
            iIndEmp += 1
            h = InStr(iIndEmp, sListaEmp, ",")
            If h = 0 Then GoTo L12
            sCodEmp = Mid(sListaEmp, iIndEmp, h - iIndEmp)

            iNrEmpProc += 1
            iIndEmp = h
        Else
            iNrEmpProc += 1
            ' Single mode uses HSIS.CodEmpresa as its only company; L11 then does not loop back.
            sCodEmp = HSIS.CodEmpresa
        End If

        'Carrega parametros de DIRF de empresa
8:
        aux = "Geração DIRF..."
        ' Calls passing 2 show an initialising message at 0 percent, calls passing 1 report the
        ' current percentage, and CR_sResetProgresso is called on each abort path so the progress
        ' display is cleared.
        g = CR_fSetProgresso(aux, 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        ' Both parameter lookups run before any query. This handler only reads dtInicio, DtFinal,
        ' P_EmpTpFolha, vtRegRec, vtSitEst and filial_resp, so their values must be in place by
        ' the time the queries and loops below use them.
        k = fPesqPrDirfEmp()
        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        'Carrega parametros de DIRF da Filial Matriz
9:
        k = fPesqPrDirfFil()
        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        'DIRF Normal
10:
        ' In single mode only this company's rows are deleted from the four tables, and lgOcorr is
        ' cleared so that the occurrence report at L13 reflects this run.
        If chkGlobal.Value = 0 Then
            'deleta ocorrencias da empresa na tabela dirf
            With oDrfOcor
                .CodEmpresa = sCodEmp
                .Exclui()
            End With

            'deleta dirf da empresa e filial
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
                'SS71431 parametro filial zerado
                .Exclui(0)
            End With

            lgOcorr = 0
        End If

        'preparação da instruçao SQL
11:
        ' Sql holds only the FROM/WHERE part, so the count query and the row query share identical
        ' filters and the progress percentage matches the rows actually read.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql += " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"

        ' Company codes are embedded with single quotes doubled. With unified companies "001" and
        ' "002" the clause reads WHERE (fihCodEmpresa = '001' OR fihCodEmpresa = '002'); the
        ' parenthesis keeps the OR apart from the AND conditions that follow.
        If chkProcUnif.Value = 0 Then 'SS72550
            Sql += " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For h = 1 To UBound6(tbEmpUnif, 1)
                If h = 1 Then
                    Sql += " WHERE (fihCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                Else
                    Sql += " OR fihCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                End If
            Next h
            Sql += ")"
        End If

        Sql += " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql += " AND fihTipoFolhaSecund = tflCodFolha"
        Sql += " AND tflCodEmpresa = '" & Replace(P_EmpTpFolha, "'", "''") & "'"
        'SS73080 - respeita o link entre as tabelas tipofolha e fichafinanc_header
        Sql += " AND (tflESTpFolhaESocial Is Null "
        ' Payroll types with no eSocial type are kept along with every type other than 5. The
        ' explicit Is Null branch is needed because a bare <> 5 is not true for null in SQL.
        Sql += " OR  (tflESTpFolhaESocial Is Not Null AND tflESTpFolhaESocial <> 5))" 'RESCISÃO
        Sql += " AND tppCodRetencao is Not Null"
        Sql += " AND fihCodPessoa = mteCodPessoa"
        Sql += " AND fihCodPessoa = pfiCodPessoa"
        Sql += " AND fihCodPessoa = pesCodPessoa"
        Sql += " AND fihCodPessoa = pfuCodPessoa"
        ' Only people whose contract started by DtFinal, with payment dates between dtInicio and
        ' DtFinal inclusive, are read. tppTipoFisJur 1 selects individuals; the legal-entity pass
        ' repeats the query with 2.
        Sql += " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql += " AND tppTipoFisJur = 1"
        Sql += " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql += " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        'SS71753
        If HSIS.CustomID = "CST0071" Then
            ' For one custom installation ID a fixed list of secondary payroll types is left out;
            ' the same exclusion is repeated in the legal-entity and health-plan queries.
            Sql += " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        'Cria set de pessoas a processar
        i = 0
        sSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(sSql, , 0)
12:
        If dsethea.EOF = False Then
            ' The "0" prefix is concatenated, not added: a count of 15 yields "015", which
            ' converts to 15 when assigned to the Integer.
            i = 0 & dsethea.Fields("c").Value
        End If

        ' With no individuals, the whole employee pass is skipped, including its closing
        ' fGrvDirfCol(1, 1).
        If i = 0 Then
            GoTo ProcPJ
        End If

        'Calcula % de incremento a cada registro processado
13:
        ' i is positive here, so the division is safe; for i = 400 each processed row adds 0.25 to
        ' the bar.
        percentprgbar = 100 / i
        reg_ped = 0

        'Processa Empregados
        sSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        sSql += " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        sSql += " PESSOA_FISICA.pfiCPFNumeroDigito"
        sSql += Sql
        ' Sorting by company, retention code, CPF, person and payment date keeps each payee's rows
        ' adjacent and in date order.
        sSql += " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        sSql += " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(sSql, , 0)

        'Mensagem de progresso
14:
        aux = "Geração DIRF..."
        g = CR_fSetProgresso(aux, 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        'Verifica se considera filial matriz ou filial real
15:
        ' With the first option the row's own branch is used; otherwise vtRegRec maps it to the
        ' branch that reports for it. If vtRegRec(3) holds 1, rows of branch 3 are reported under
        ' branch 1.
        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If
16:
        ' The previous-payee fields are seeded from the first row before the loop, so they
        ' describe the payee in progress when fGrvDirfCol is first called. This relies on the row
        ' query returning the rows counted above.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
        ' A null or blank CPF is stored as an empty identifier instead of being read as text.
        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then
            identifAnt = ""
        Else
            If Trim(CType(dsethea.Fields("pfiCPFNumeroDigito").Value, String)) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If
        End If

        identifAtu = identifAnt

        'Inicializa vetor com dados gerais de um funcionario
        For h = 1 To 14
            For l = 1 To 260
                vtDirfGlo(h, l) = 0
            Next l
        Next h

        For l = 0 To 9
            vtDirfRRA(l).CodRetencao = ""
            vtDirfRRA(l).DeclPagador = ""
            vtDirfRRA(l).IdTpAdv = ""
            vtDirfRRA(l).InscrAdv = ""
            vtDirfRRA(l).NomeAdv = ""
            vtDirfRRA(l).NroProcesso = ""
            vtDirfRRA(l).Natureza = ""
            vtDirfRRA(l).VrPgAdv = ""
        Next l

        For h = 1 To 12
            vtDedINSS(1, h) = 0
            vtDedINSS(2, h) = 0
        Next h

        ' The single-value accumulators and month trackers start at 0 for the pass; several are
        ' reset again for each header row.
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0 'DEPENDENTE SJ
        mesAntFerDD = 0 'DEPENDENTE SJ
        mesAntPLDD = 0  'DEPENDENTE SJ
        mes13SalDD = 0  'DEPENDENTE SJ
17:
        While dsethea.EOF = False

            ' A row with no CPF is not summed: fGravaOccor(1) records an occurrence and the row is
            ' skipped through L5, where it still advances the progress counter.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then
                k = fGravaOccor(1)
                If k = -1 Then
                    CR_sResetProgresso()
                    GoTo L15
                Else
                    GoTo L5
                End If
            Else
                If Trim(CType(dsethea.Fields("pfiCPFNumeroDigito").Value, String)) = "" Then
                    k = fGravaOccor(1)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    Else
                        GoTo L5
                    End If
                End If
            End If

            'Verifica a situacao do estabelecimento
18:
            ' When the fourth establishment-situation option is chosen, rows of branches marked
            ' "N" in vtSitEst are skipped.
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo L5
                End If
            End If

            ' CUSTOMIZADO 9.0
            'Carrega valor para totalizacao conforme o Grupo de Agrupamento da tabela GRUPO_FINANCEIROS
19:
            ' For the current header row this sums each subgroup of the chosen grouping, scaling
            ' each value by grrFatorMultipl / grrFatorDivisao. The six fin* conditions tie the
            ' detail rows to exactly this header. For database class 4 the value is cast to double
            ' first; the rest of the query is the same.
            Sql = "SELECT grrCodSubGrupo,"

            If HSIS.BDClasse = 4 Then
                Sql += " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql += " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If

            Sql += " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql += " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
            Sql += " AND grrCodGrupo=" & vrCodGrupo  '--- define o grupo de agrupamento
            Sql += " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
            Sql += " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
            Sql += " AND finTipoFolha = '" & Replace("" & dsethea.Fields("fihTipoFolha").Value, "'", "''") & "'"
            Sql += " AND finTipoFolhaSecund = '" & Replace("" & dsethea.Fields("fihTipoFolhaSecund").Value, "'", "''") & "'"
            Sql += " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sql += " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
            Sql += " AND finCodigoRubrica = grrCodigoRubrica"
            ' Grouping by subgroup gives one row per subgroup, which is why the assignments below
            ' overwrite instead of adding.
            Sql += " GROUP BY grrCodSubGrupo" 'SS75516 agregação dos totais por Rubrica
            Sql += " ORDER BY grrCodSubGrupo ASC" 'SS75516 ordenação pelo CODSUBGRUPO das RUBRICAS

            dsetdet = HSIS.BDConexao.Execute(Sql, , 0)

            'Inicializa vetor antes de ler os detalhes
            For h = 1 To 13
                For l = 1 To 260
                    vtDirf(h, l) = 0
                Next l
            Next h

            ' vtDirf holds only the current header: rows 1 to 12 are payment months and row 13 is
            ' the 13th-salary line. vm3, DedPrev and the INSS and income accumulators restart with
            ' each header as well.
            vm3 = 0
            DedPrev = 0
            DedTotINSS = 0
            DedParcINSS = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0
20:
            While dsetdet.EOF = False
                ' Each grouped value passes through CR_fFormataValor before it is stored.
                vlr = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                ' CUSTOMIZADO 9.0
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then   '- DIRETOR
                    ' Subgroups 101 to 108 go to single variables instead of the matrix: 101 to
                    ' vm3, 102 and 103 to the INSS totals, 104 and 105 to salary and vacation
                    ' income, 106 to RendPL and 108 to DedPrev. 107 and any other 1xx code fall to
                    ' the else branch, where a leading digit of 1 matches no case and the value is
                    ' dropped.
                    vm3 = vlr
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then   '- DESC PREVIDENCIARIO
                    DedTotINSS = vlr
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                    DedParcINSS = vlr
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then   '- REND.SAL
                    ' Negative salary or vacation totals are clamped to 0.
                    If vlr > 0 Then
                        RendSal = vlr
                    Else
                        RendSal = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then  'DE RENDIMENTOS DE FÉRIAS
                    If vlr > 0 Then
                        RendFer = vlr
                    Else
                        RendFer = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    ' RendPL is taken only for reference years before 2013, clamped at 0; from
                    ' 2013 on it stays 0.
                    If Val(txeAnoRef.Text) < 2013 Then
                        If vlr > 0 Then
                            RendPL = vlr
                        Else
                            RendPL = 0
                        End If
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then   '- IR
                    DedPrev = vlr
                Else
                    ' Other codes are split by their three-digit form: the first digit n picks the
                    ' block and the last two digits l the column. For 203, n = 2 and l = 3, so the
                    ' value lands in vtDirf(payment month, 3); 315 goes to row 13, column 15.
                    h = CShort(Month(dsethea.Fields("fihDataPagto").Value))
                    l = CShort(VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2))
                    n = CShort(VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1))
                    ' Offsets per block: 2xx column l, 3xx row 13 column l, 4xx column l + 30
                    ' except the 451-480 range, 5xx l + 20, 8xx l + 50, 9xx l + 170. Codes
                    ' starting with 0, 6 or 7 are ignored.
                    If n = 2 Then
                        'UNIÃO
                        vtDirf(h, l) = vlr
                    ElseIf n = 3 Then
                        ' VALOR DO 13 SALÁRIO
                        vtDirf(13, l) = vlr
                    ElseIf n = 4 Then
                        'CUSTOMIZAÇÃO 9.0
                        If dsetdet.Fields("grrCodSubGrupo").Value >= 451 And dsetdet.Fields("grrCodSubGrupo").Value <= 480 Then
                            ' In 451 to 480 the listed codes go to row 13, one column to the left,
                            ' so each shares a column with the code before it. 454 fills
                            ' vtDirf(month, 134) and 455 fills vtDirf(13, 134), since 55 - 1 - 50
                            ' + 130 = 134. The rest go to the payment month at column l + 80.
                            Select Case dsetdet.Fields("grrCodSubGrupo").Value
                                Case 452, 455, 458, 461, 464, 467, 470, 473, 476, 479
                                    vtDirf(13, l - 1 - 50 + 130) = vlr
                                Case Else
                                    vtDirf(h, l - 50 + 130) = vlr
                            End Select
                        Else
                            ' Other 4xx codes go to column l + 30; 401 lands in column 31, the
                            ' column that decides below whether DedPrev is stored in column 34.
                            vtDirf(h, l + 30) = vlr
                        End If
                    ElseIf n = 5 Then
                        'UNIÃO - FASE 1
                        vtDirf(h, l + 20) = vlr
                    ElseIf n = 8 Then
                        ' 8xx codes go to column l + 50. For 800 to 809, slot l of vtDirfRRA also
                        ' receives the fields of the subgroup's grouping expression, separated by
                        ' #: retention code, payer declaration, process number, lawyer type,
                        ' lawyer registration, lawyer name, nature, then an optional paid value.
                        vtDirf(h, l + 50) = vlr
                        If l < 10 Then
                            ' The expression is read under company "000" for the current grouping;
                            ' each Mid takes the text between the scan position l1 and the next #.
                            GrupoRRA = oModObj.CR_f77GetExprGrupamento("000", vrCodGrupo, dsetdet.Fields("grrCodSubGrupo").Value)
                            l1 = 1
                            posFim = InStr(l1, GrupoRRA, "#")
                            vtDirfRRA(l).CodRetencao = Mid(GrupoRRA, l1, posFim - l1)
                            l1 = posFim + 1
                            posFim = InStr(l1, GrupoRRA, "#")
                            vtDirfRRA(l).DeclPagador = Mid(GrupoRRA, l1, posFim - l1)
                            l1 = posFim + 1
                            posFim = InStr(l1, GrupoRRA, "#")
                            vtDirfRRA(l).NroProcesso = Mid(GrupoRRA, l1, posFim - l1)
                            l1 = posFim + 1
                            posFim = InStr(l1, GrupoRRA, "#")
                            vtDirfRRA(l).IdTpAdv = Mid(GrupoRRA, l1, posFim - l1)
                            l1 = posFim + 1
                            posFim = InStr(l1, GrupoRRA, "#")
                            vtDirfRRA(l).InscrAdv = Mid(GrupoRRA, l1, posFim - l1)
                            l1 = posFim + 1
                            posFim = InStr(l1, GrupoRRA, "#")
                            vtDirfRRA(l).NomeAdv = Mid(GrupoRRA, l1, posFim - l1)
                            l1 = posFim + 1
                            posFim = InStr(l1, GrupoRRA, "#")
                            ' When no # follows the nature, the rest of the text is the nature and
                            ' the lawyer payment is "0"; for "a#b#c#d#e#f#g" Natureza is "g". With
                            ' another #, the text after it becomes VrPgAdv.
                            If posFim = 0 Then 'sem o caracter # de separação
                                vtDirfRRA(l).Natureza = Mid(GrupoRRA, l1)
                                vtDirfRRA(l).VrPgAdv = "0"
                            Else
                                vtDirfRRA(l).Natureza = Mid(GrupoRRA, l1, posFim - l1)
                                l1 = posFim + 1
                                vlr9 = Mid(GrupoRRA, l1)
                                vtDirfRRA(l).VrPgAdv = Mid(GrupoRRA, l1)
                            End If
                        End If
                    ElseIf n = 9 Then
                        vtDirf(h, l + 170) = vlr
                    End If
                End If
21:
                dsetdet.MoveNext()
            End While
22:
            ' The month is read again because the clearing loop left h at 14, and the detail loop
            ' sets h only for codes of 2xx and above.
            h = CShort(Month(dsethea.Fields("fihDataPagto").Value))
23:
            ' For payroll type 4, columns 1, 2, 3, 5, 6 and 7 just filled for the payment month
            ' are moved into row 13 and cleared in the month, and salary, vacation and profit
            ' income are dropped. Column 4 is not moved but set below from vm3. So 5000 in
            ' vtDirf(12, 1) becomes +5000 in vtDirf(13, 1), and only row 13 then gets vm3 in
            ' column 4.
            If dsethea.Fields("tflTipoFolha").Value = 4 Then
                vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(h, 1)
                vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(h, 2)
                vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(h, 3)
                vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(h, 5)
                vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(h, 6)
                vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(h, 7)
                vtDirf(h, 1) = 0
                vtDirf(h, 2) = 0
                vtDirf(h, 3) = 0
                vtDirf(h, 5) = 0
                vtDirf(h, 6) = 0
                vtDirf(h, 7) = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
            End If
24:
            ' When no subgroup 101 value came in but the header has dependents, vm3 is derived as
            ' their count times vtDedDep for the payment month; 2 dependents at 100 give 200.
            If vm3 = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                vm3 = (dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value)))
            End If

            ' DedPrev gets the same dependent-based value only when subgroup 108 exists in the
            ' grouping and no 108 value was found.
            If DedPrev = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                DedPrev = (dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value)))
            End If
25:
            ' Column 4 of a row receives vm3 only when column 1 of that row is positive, and
            ' column 34 receives DedPrev only when column 31 is positive, so a month with no
            ' column-1 amount carries no column-4 value.
            If vtDirf(h, 1) > 0 Then
                vtDirf(h, 4) = vm3   'IR
            End If

            If vtDirf(13, 1) > 0 Then
                vtDirf(13, 4) = vm3   'IR
            End If

            If vtDirf(h, 31) > 0 Then
                vtDirf(h, 34) = DedPrev   'IR
            End If
26:
            ' Each summed header row is passed to fGrvDirfCol with 0 first and 1 for individuals;
            ' the call after the loop passes 1 first, and the legal-entity pass uses 2 as second
            ' argument.
            k = fGrvDirfCol(0, 1)

            If k = -1 Then
                CR_sResetProgresso()
                GoTo L15
            End If
' Skipped rows join here, so the progress counter still reaches i and the bar ends at 100.
L5:
            reg_ped += 1

            'Mensagem de progresso
            aux = "Geração DIRF..."
            g = CR_fSetProgresso(aux, 1, "Processando...Empresa " & sCodEmp, "Fase 1/7", reg_ped * percentprgbar)

            'Le proximo registro do tipo pessoa
27:
            dsethea.MoveNext()
        End While

        ' After the last row, fGrvDirfCol runs once more with 1 as first argument, with vtDirf
        ' still holding the last header's values.
        k = fGrvDirfCol(1, 1)

        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        'Processa Pessoas Juridicas com cgc
ProcPJ:
        ' The legal-entity pass repeats the employee pass with tppTipoFisJur 2 and the CNPJ from
        ' PESSOA_JURIDICA. It does not join TIPOFOLHA, so the payroll-type filters are absent
        ' here.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql += " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
        If chkProcUnif.Value = 0 Then
            Sql += " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For h = 1 To UBound6(tbEmpUnif, 1)
                If h = 1 Then
                    Sql += " WHERE (fihCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                Else
                    Sql += " OR fihCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                End If
            Next h
            Sql += ")"
        End If

        Sql += " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql += " AND tppCodRetencao is Not Null"
        Sql += " AND fihCodPessoa = mteCodPessoa"
        Sql += " AND fihCodPessoa = pjuCodPessoa"
        Sql += " AND fihCodPessoa = pesCodPessoa"
        Sql += " AND fihCodPessoa = pfuCodPessoa"
        Sql += " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql += " AND tppTipoFisJur = 2"
        Sql += " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql += " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        'SS71753
        If HSIS.CustomID = "CST0071" Then
            Sql += " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        'Cria set de pessoas a processar
        i = 0
        sSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(sSql, , 0)

        If dsethea.EOF = False Then
            i = 0 & dsethea.Fields("c").Value
        End If

        If i = 0 Then
            ' With no legal entities, control goes straight to the foreign-individual pass,
            ' skipping the final fGrvDirfCol(1, 2).
            GoTo ProcExtPF
        End If

        'Calcula % de incremento a cada registro processado
        percentprgbar = 100 / i
        reg_ped = 0

        sSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        sSql += " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        sSql += " PESSOA_JURIDICA.pjuCGCCompleto"
        sSql += Sql
        sSql += " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        sSql += " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(sSql, , 0)

        'Mensagem de progresso
        aux = "Geração DIRF..."
        g = CR_fSetProgresso(aux, 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        'Verifica se considera filial matriz ou filial real
        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
        If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) Then
            identifAnt = ""
        Else
            If Trim(CType(dsethea.Fields("pjuCGCCompleto").Value, String)) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pjuCGCCompleto").Value
            End If
        End If

        identifAtu = identifAnt
        'Inicializa vetor com dados gerais de um ocorrendista
        For h = 1 To 14
            For l = 1 To 260
                vtDirfGlo(h, l) = 0
            Next l
        Next h

        For l = 0 To 9
            vtDirfRRA(l).CodRetencao = ""
            vtDirfRRA(l).DeclPagador = ""
            vtDirfRRA(l).IdTpAdv = ""
            vtDirfRRA(l).InscrAdv = ""
            vtDirfRRA(l).NomeAdv = ""
            vtDirfRRA(l).NroProcesso = ""
            vtDirfRRA(l).VrPgAdv = ""
        Next l

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0  'SJ
        mes13SalDD = 0

        While dsethea.EOF = False

            ' A missing or blank CNPJ is recorded through fGravaOccor(1), as for a missing CPF,
            ' and the row is skipped.
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) Then
                k = fGravaOccor(1)
                If k = -1 Then
                    CR_sResetProgresso()
                    GoTo L15
                Else
                    GoTo L6
                End If
            Else
                If Trim(CType(dsethea.Fields("pjuCGCCompleto").Value, String)) = "" Then
                    k = fGravaOccor(1)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    Else
                        GoTo L6
                    End If
                End If
            End If

            'Verifica a situacao do estabelecimento
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo L6
                End If
            End If

            Sql = "SELECT grrCodSubGrupo,"

            If HSIS.BDClasse = 4 Then
                Sql += " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql += " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If

            Sql += " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql += " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
            Sql += " AND grrCodGrupo=" & vrCodGrupo  '--- define o grupo de agrupamento
            Sql += " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
            Sql += " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
            Sql += " AND finTipoFolha = '" & Replace("" & dsethea.Fields("fihTipoFolha").Value, "'", "''") & "'"
            Sql += " AND finTipoFolhaSecund = '" & Replace("" & dsethea.Fields("fihTipoFolhaSecund").Value, "'", "''") & "'"
            Sql += " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sql += " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
            Sql += " AND finCodigoRubrica = grrCodigoRubrica"
            Sql += " GROUP BY grrCodSubGrupo" 'SS75516 agregação dos totais por Rubrica
            Sql += " ORDER BY grrCodSubGrupo ASC" 'SS75516 ordenação pelo CODSUBGRUPO das RUBRICAS

            dsetdet = HSIS.BDConexao.Execute(Sql, , 0)

            'Inicializa vetor antes de ler os detalhes
            For h = 1 To 13
                For l = 1 To 260
                    vtDirf(h, l) = 0
                Next l
            Next h

            ' Only some codes are kept for legal entities: 201 and 203 in their own column, 4xx at
            ' l + 30 and 5xx at l + 20. Subgroups 1xx, 3xx, 8xx, 9xx and other 2xx codes are read
            ' and ignored, and there is no vm3, DedPrev or payroll-type-4 handling.
            While dsetdet.EOF = False
                vlr = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                h = CShort(Month(dsethea.Fields("fihDataPagto").Value))
                l = CShort(VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2))
                n = CShort(VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1))
                If n = 2 Then
                    'UNIÃO
                    If l = 1 Then
                        vtDirf(h, l) = vlr
                    ElseIf l = 3 Then
                        vtDirf(h, l) = vlr
                    End If
                ElseIf n = 4 Then
                    'CUSTOMIZAÇÃO 9.0
                    vtDirf(h, l + 30) = vlr
                ElseIf n = 5 Then
                    'UNIÃO - FASE 1
                    vtDirf(h, l + 20) = vlr
                End If

                dsetdet.MoveNext()
            End While

            ' One call per header row, with 2 as second argument for legal-entity data.
            k = fGrvDirfCol(0, 2)

            If k = -1 Then
                CR_sResetProgresso()
                GoTo L15
            End If

L6:
            reg_ped += 1
            'Mensagem de progresso
            aux = "Geração DIRF..."
            g = CR_fSetProgresso(aux, 1, "Processando...Empresa " & sCodEmp, "Fase 2/7", reg_ped * percentprgbar)

            dsethea.MoveNext()
        End While

        k = fGrvDirfCol(1, 2)

        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        'BENEFICIÁRIOS NO EXTERIOR - PESSOA FISICA
ProcExtPF:
        ' Foreign beneficiaries come from BENEF_EXT_HEADER for the reference year typed on the
        ' form, not the date range; type 1 selects individuals.
        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = 0 Then
            Sql += " WHERE behCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For h = 1 To UBound6(tbEmpUnif, 1)
                If h = 1 Then
                    Sql += " WHERE (behCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                Else
                    Sql += " OR behCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                End If
            Next h
            Sql += ")"
        End If
        Sql += " AND behAnoRef = " & Val(CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql += " AND behTipoPessoa = 1"

        'Cria set de pessoas a processar
        i = 0
        sSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(sSql, , 0)
        If dsethea.EOF = False Then
            i = 0 & dsethea.Fields("c").Value
        End If

        If i = 0 Then
            GoTo ProcExtPJ
        End If

        'Calcula % de incremento a cada registro processado
        percentprgbar = 100 / i
        reg_ped = 0

        sSql = "SELECT * "
        sSql += Sql
        ' Ordered by company, branch, retention code, CPF and beneficiary code.
        sSql += " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        sSql += " behCodBenefExt ASC"
        dsethea = HSIS.BDConexao.Execute(sSql, , 0)

        'Mensagem de progresso
        aux = "Geração DIRF..."
        g = CR_fSetProgresso(aux, 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        'Verifica se considera filial matriz ou filial real
        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If

        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        ' Foreign beneficiaries have no external registration here, so the beneficiary code is
        ' used in its place.
        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCPF").Value) Then
            identifAnt = ""
        Else
            If Trim(CType(dsethea.Fields("behCPF").Value, String)) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If
        End If

        identifAtu = identifAnt
        'Inicializa vetor com dados gerais de um ocorrendista
        For h = 1 To 14
            For l = 1 To 260
                vtDirfGlo(h, l) = 0
            Next l
        Next h

        For l = 0 To 9
            vtDirfRRA(l).CodRetencao = ""
            vtDirfRRA(l).DeclPagador = ""
            vtDirfRRA(l).IdTpAdv = ""
            vtDirfRRA(l).InscrAdv = ""
            vtDirfRRA(l).NomeAdv = ""
            vtDirfRRA(l).NroProcesso = ""
            vtDirfRRA(l).VrPgAdv = ""
        Next l

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0  'SJ
        mes13SalDD = 0  'SJ
        RendSal = 0
        RendFer = 0
        RendPL = 0

        While dsethea.EOF = False
            ' Both foreign passes record a missing identifier with fGravaOccor(2), against 1 in
            ' the resident passes.
            If IsDBNull(dsethea.Fields("behCPF").Value) Then
                k = fGravaOccor(2)
                If k = -1 Then
                    CR_sResetProgresso()
                    GoTo L15
                Else
                    GoTo L7
                End If
            Else
                If Trim(CType(dsethea.Fields("behCPF").Value, String)) = "" Then
                    k = fGravaOccor(2)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    Else
                        GoTo L7
                    End If
                End If
            End If

            'Verifica a situacao do estabelecimento
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo L7
                End If
            End If

            ' Detail sums are grouped by reference month as well as subgroup, so one header yields
            ' one row per month and subgroup, sorted by month first.
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"

            If HSIS.BDClasse = 4 Then
                Sql += " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql += " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If

            Sql += " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql += " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
            Sql += " AND grrCodGrupo=" & vrCodGrupo  '--- define o grupo de agrupamento
            Sql += " AND bedCodEmpresa = " & "'" & Replace("" & dsethea.Fields("behCodEmpresa").Value, "'", "''") & "'"
            Sql += " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
            Sql += " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
            Sql += " AND bedCodRetencao = " & "'" & Replace("" & dsethea.Fields("behCodRetencao").Value, "'", "''") & "'"
            Sql += " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
            Sql += " AND bedCodigoRubrica = grrCodigoRubrica"
            Sql += " GROUP BY bedMesRef, grrCodSubGrupo" 'SS75516
            Sql += " ORDER BY bedMesRef, grrCodSubGrupo ASC" 'SS75516

            dsetdet = HSIS.BDConexao.Execute(Sql, , 0)

            'Inicializa vetor antes de ler os detalhes
            For h = 1 To 13
                For l = 1 To 260
                    vtDirf(h, l) = 0
                Next l
            Next h

            ' q holds the month of the previous detail row and starts at 0, so a first row with
            ' any month other than 0 counts as a new month.
            vm3 = 0
            DedPrev = 0
            q = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0
            ' iMesBE is seeded with the first detail row's month so that row does not trigger a
            ' write; with no detail rows it is 0.
            If dsetdet.EOF = False Then
                iMesBE = dsetdet.Fields("bedMesRef").Value
            Else
                iMesBE = 0
            End If

            While dsetdet.EOF = False

                ' When the month changes, fGrvDirfExt(0, 1) is called for the beneficiary before
                ' the new month's first value is stored. vtDirf is cleared per header, not per
                ' month, so that call also sees the earlier months already filled.
                If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                    k = fGrvDirfExt(0, 1)

                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                    iMesBE = dsetdet.Fields("bedMesRef").Value
                End If

                ' vm3 and DedPrev restart at each new month so one month's subgroup 101 or 108
                ' value does not carry into the next.
                If dsetdet.Fields("bedMesRef").Value <> q Then
                    vm3 = 0
                    DedPrev = 0
                End If

                ' Here the matrix row is the detail's reference month, not the header's payment
                ' date.
                h = dsetdet.Fields("bedMesRef").Value
                q = h
                vlr = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                ' CUSTOMIZADO 9.0
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    ' This pass has no branch for 102 and 103, so those values reach the else
                    ' branch with n = 1 and are dropped; 8xx and 9xx codes are not kept either.
                    vm3 = vlr
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then  'SJ -  REND SAL
                    If vlr > 0 Then
                        RendSal = vlr
                    Else
                        RendSal = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then 'SJ - DE RENDIMENTOS DE FÉRIAS
                    If vlr > 0 Then
                        RendFer = vlr
                    Else
                        RendFer = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then 'SJ
                    If Val(txeAnoRef.Text) < 2013 Then
                        If vlr > 0 Then
                            RendPL = vlr
                        Else
                            RendPL = 0
                        End If
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then   '- IR
                    DedPrev = vlr
                Else
                    l = CShort(VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2))
                    n = CShort(VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1))

                    ' The block layout matches the employee pass for 2xx, 3xx, 4xx and 5xx, but
                    ' every 4xx code goes to l + 30 because the 451-480 range has no special case
                    ' here.
                    If n = 2 Then
                        'UNIÃO
                        vtDirf(h, l) = vlr
                    ElseIf n = 3 Then
                        ' VALOR DO 13 SALÁRIO
                        vtDirf(13, l) = vlr
                    ElseIf n = 4 Then
                        vtDirf(h, l + 30) = vlr
                    ElseIf n = 5 Then
                        'UNIÃO - FASE 1
                        vtDirf(h, l + 20) = vlr
                    End If
                End If

                ' After every detail row the derived columns are refreshed for the current month,
                ' so they hold the latest vm3 and DedPrev whatever the row order. With 101 giving
                ' 150 and then 201 giving 2000 in month 3, vtDirf(3, 4) becomes 150 after the
                ' second row. Row 13 column 4 also takes the current month's vm3.
                If q <> 0 Then
                    h = q

                    'controle unico do IRRF deducao do dependente
                    If vtDirf(h, 1) > 0 Then
                        vtDirf(h, 4) = vm3
                    End If

                    If vtDirf(13, 1) > 0 Then
                        vtDirf(13, 4) = vm3
                    End If

                    If vtDirf(h, 31) > 0 Then
                        vtDirf(h, 34) = DedPrev
                    End If
                End If

                dsetdet.MoveNext()
            End While

            ' The last month of each beneficiary is written after its detail loop, including when
            ' there were no detail rows.
            k = fGrvDirfExt(0, 1)

            If k = -1 Then
                CR_sResetProgresso()
                GoTo L15
            End If

L7:
            reg_ped += 1

            'Mensagem de progresso
            aux = "Geração DIRF..."
            g = CR_fSetProgresso(aux, 1, "Processando...Empresa " & sCodEmp, "Fase 3/7", reg_ped * percentprgbar)

            dsethea.MoveNext()
            ' DoEvents6 keeps the form responsive between beneficiaries.
            DoEvents6()
        End While

        ' Closing call for the foreign-individual pass, with 1 as first argument.
        k = fGrvDirfExt(1, 1)

        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        'BENEFICIÁRIOS NO EXTERIOR - PESSOA JURIDICA
ProcExtPJ:
        ' In the foreign legal-entity pass, type 2 and behCGC identify the payee. Unlike the
        ' individual pass, each beneficiary is written once, after all its months, and only 201,
        ' 203, 4xx and 5xx are kept.
        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = 0 Then
            Sql += " WHERE behCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For h = 1 To UBound6(tbEmpUnif, 1)
                If h = 1 Then
                    Sql += " WHERE (behCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                Else
                    Sql += " OR behCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                End If
            Next h
            Sql += ")"
        End If
        Sql += " AND behAnoRef = " & Val(CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql += " AND behTipoPessoa = 2"

        'Cria set de pessoas a processar
        i = 0
        sSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(sSql, , 0)

        If dsethea.EOF = False Then
            i = 0 & dsethea.Fields("c").Value
        End If

        If i = 0 Then
            GoTo FimProc
        End If

        'Calcula % de incremento a cada registro processado
        percentprgbar = 100 / i
        reg_ped = 0

        sSql = "SELECT * "
        sSql += Sql
        sSql += " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        sSql += " behCodBenefExt ASC"
        dsethea = HSIS.BDConexao.Execute(sSql, , 0)

        'Mensagem de progresso
        aux = "Geração DIRF..."
        g = CR_fSetProgresso(aux, 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        'Verifica se considera filial matriz ou filial real
        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt
        If IsDBNull(dsethea.Fields("behCGC").Value) Then
            identifAnt = ""
        Else
            If Trim(CType(dsethea.Fields("behCGC").Value, String)) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If
        End If

        identifAtu = identifAnt

        'Inicializa vetor com dados gerais de um ocorrendista
        For h = 1 To 14
            For l = 1 To 260
                vtDirfGlo(h, l) = 0
            Next l
        Next h

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0  'SJ
        mes13SalDD = 0  'SJ

        While dsethea.EOF = False
            'SS69296
            If IsDBNull(dsethea.Fields("behCGC").Value) Then
                k = fGravaOccor(2)
                If k = -1 Then
                    CR_sResetProgresso()
                    GoTo L15
                Else
                    GoTo L8
                End If
            Else
                If Trim(CType(dsethea.Fields("behCGC").Value, String)) = "" Then
                    k = fGravaOccor(2)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    Else
                        GoTo L8
                    End If
                End If
            End If

            'Verifica a situacao do estabelecimento
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo L8
                End If
            End If

            'Monta dirf para ser impresso
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"

            If HSIS.BDClasse = 4 Then
                Sql += " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql += " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If

            Sql += " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql += " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
            Sql += " AND grrCodGrupo=" & vrCodGrupo  '--- define o grupo de agrupamento
            Sql += " AND bedCodEmpresa = " & "'" & Replace("" & dsethea.Fields("behCodEmpresa").Value, "'", "''") & "'"
            Sql += " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
            Sql += " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
            Sql += " AND bedCodRetencao = " & "'" & Replace("" & dsethea.Fields("behCodRetencao").Value, "'", "''") & "'"
            Sql += " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
            Sql += " AND bedCodigoRubrica = grrCodigoRubrica"
            Sql += " GROUP BY bedMesRef, grrCodSubGrupo" 'SS75516
            Sql += " ORDER BY bedMesRef, grrCodSubGrupo ASC" 'SS75516

            dsetdet = HSIS.BDConexao.Execute(Sql, , 0)

            'Inicializa vetor antes de ler os detalhes
            For h = 1 To 13
                For l = 1 To 260
                    vtDirf(h, l) = 0
                Next l
            Next h

            While dsetdet.EOF = False
                vlr = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                ' Each detail month indexes the matrix row directly.
                h = dsetdet.Fields("bedMesRef").Value
                l = CShort(VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2))
                n = CShort(VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1))
                'União
                If n = 2 Then
                    If l = 1 Then
                        vtDirf(h, l) = vlr
                    ElseIf l = 3 Then
                        vtDirf(h, l) = vlr
                    End If
                ElseIf n = 4 Then
                    vtDirf(h, l + 30) = vlr
                ElseIf n = 5 Then
                    'UNIÃO - FASE 1
                    vtDirf(h, l + 20) = vlr
                End If

                dsetdet.MoveNext()
                DoEvents6()
            End While

            ' One fGrvDirfExt call per beneficiary, with 2 for legal entities.
            k = fGrvDirfExt(0, 2)

            If k = -1 Then
                CR_sResetProgresso()
                GoTo L15
            End If

L8:
            reg_ped += 1
            'Mensagem de progresso
            aux = "Geração DIRF..."
            g = CR_fSetProgresso(aux, 1, "Processando...Empresa " & sCodEmp, "Fase 4/7", reg_ped * percentprgbar)

            dsethea.MoveNext()
        End While

        k = fGrvDirfExt(1, 2)

        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If
FimProc:
        ' Both recordsets are released before the stored rows are read back.
        If Not (dsethea Is Nothing) Then
            dsethea = Nothing
        End If
        If Not (dsetdet Is Nothing) Then
            dsetdet = Nothing
        End If

        'GRAVA REGISTROS ATUALIZADOS PARA A TABELA DIRF E DIRF_OCORR
        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)
        'SS71602
        cgcResp = fPesqCgcCompl(filial_resp)
        ' fPesqCgcCompl signals failure with the text "-1"; the responsible branch's CNPJ is
        ' looked up before any record is written.
        If Trim(cgcResp) = "-1" Then GoTo L15

        'Designa posicao inicial para controle de
        'gravacao de reg 2 no disquete
        If chkGlobal.Value = 0 Then
            ' In single mode the disk counters restart for this company; in global mode they keep
            ' running across companies.
            vrRegDisq = 0
            e = 0
            vrNrSeq = 0
        End If

        'Zerar a matriz antes do ultimo for garante que os ultimos
        'meses subsequentes dos dependentes sejam gravados

        'Inicializa vetor com dados trimestrais de um funcionario
        For h = 1 To 13
            For l = 1 To 260
                vtDirf(h, l) = 0
            Next l
        Next h

        vr_Tp2_Tot = 0

        'Calcula o numero de registros totais
        i = 0
        ' The break logic in the loop below compares each stored row's branch and retention code
        ' only with the row before it.
        With oDrf
            ' Each pass reads back only its own company's stored rows. In global mode the table
            ' keeps the rows of the companies already written, which are not written again.
            .CodEmpresa = sCodEmp

            'Abaixo inclui set de empresa selecionada
            .TotalSet = True
            ' With TotalSet on, CalcNroRegs gives the count used for the bar. No rows shows a
            ' message and skips RRA and the health plan for this company, going to L11.
            i = .CalcNroRegs()

            If i = 0 Then
                g = oErr.CR_Msg(289, 16, "Crítica")
                GoTo L11
            End If

            'Calcula % de incremento a cada registro processado
            percentprgbar = 100 / i
            reg_ped = 0

            'Abre set para totalizacao da DIRF
            .MontaSet()

            'mensagem de progresso
            aux = "Geração DIRF..."
            g = CR_fSetProgresso(aux, 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)
            'SS62721 Inicializando o determinador de QUEBRA em ZERO
            iQuebra = 0
            Do While .Retorno = 0
                ' Trace with rows (branch 1, code X), (1, X), (1, Y), (2, Y): row 1 writes record
                ' 1, a code record for X and a beneficiary; row 2 only a beneficiary; row 3 closes
                ' with fGeraReg3, writes a code record for Y and a beneficiary; row 4 closes
                ' again, optionally ends and swaps the volume, then writes record 1, code Y and a
                ' beneficiary.
                If iQuebra = 0 Then
                    iQuebra = 1
                    filial_ant = .NroFilial
                    cdret_ant = .CodRetencao
                    ' Each declaration header needs the branch's CNPJ and branch data looked up
                    ' first; fPesqFil receives the branch number by value.
                    cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(.NroFilial))
                    If Trim(cgcDecl) = "-1" Then CR_sResetProgresso() : GoTo L15
                    filialCGCCompleto = cgcDecl
                    k = fPesqFil(VB6SpecialMethods.ByVal6(.NroFilial))
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If

                    'SS32655
                    'REGISTRO TIPO 01 DIRF- INICIO DA DECLARAÇÃO
                    k = fGeraReg1()

                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If

                    'REGISTRO TIPO 02 DIRF- CADASTRO CODIGO DE RECEITA
                    k = fGeraRegCodReceita(.CodRetencao)

                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                ' A branch change takes precedence over a code change: it closes the open group,
                ' starts a new declaration and also updates cdret_ant, so the code test is not
                ' reached on that row.
                ElseIf .NroFilial <> filial_ant Then
                    k = fGeraReg3() 'SS32655
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                    ' With the second process type each branch gets its own volume: the end record
                    ' is written, the sequence restarts at 0 and TrocaDisq moves to the next file.
                    ' If e comes back as -1, writing stops and control goes to the report at L13.
                    If opTpProc(1).Value = True Then
                        k = fGeraRegFimDirf()
                        If k = -1 Then
                            CR_sResetProgresso()
                            GoTo L15
                        End If
                        'Designa posicao inicial para controle de gravacao de reg 2 no disquete
                        vrNrSeq = 0
                        TrocaDisq(d, g, e, f, NomArquDisq)
                        If e = -1 Then GoTo L13
                    End If

                    filial_ant = .NroFilial
                    cdret_ant = .CodRetencao
                    cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(.NroFilial))
                    If Trim(cgcDecl) = "-1" Then CR_sResetProgresso() : GoTo L15
                    filialCGCCompleto = cgcDecl
                    k = fPesqFil(VB6SpecialMethods.ByVal6(.NroFilial))
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If

                    'REGISTRO TIPO 01 DIRF- INICIO DA DECLARAÇÃO
                    k = fGeraReg1()
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If

                    'REGISTRO TIPO 02 DIRF- CADASTRO CODIGO DE RECEITA
                    k = fGeraRegCodReceita(.CodRetencao)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                ElseIf .CodRetencao <> cdret_ant Then
                    k = fGeraReg3() 'SS32655
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If

                    'REGISTRO TIPO 02 DIRF- CADASTRO CODIGO DE RECEITA
                    k = fGeraRegCodReceita(.CodRetencao)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                    cdret_ant = .CodRetencao
                End If

                'REGISTRO TIPO 02 DIRF- BENEFICIÁRIO
                k = fGeraReg2()
                ' Every stored row produces one beneficiary record, after any headers its break
                ' required.
                If k = -1 Then
                    CR_sResetProgresso()
                    GoTo L15
                End If

                'Uso do vrRegDisq em aplicativo com unid. fita
                If opMgDest(0).Value = False Then
                    ' Outside the first destination, once vrRegDisq passes 1900 an end record is
                    ' written and TrocaDisq opens the next volume. This handler only resets
                    ' vrRegDisq and does not advance it.
                    If vrRegDisq > 1900 Then
                        k = fGeraRegFimDirf()
                        'Designa posicao inicial para controle de gravacao de reg 2 no disquete
                        TrocaDisq(d, g, e, f, NomArquDisq)
                        If e = -1 Then GoTo L13
                    End If
                End If

                reg_ped += 1

                'Mensagem de progresso
                aux = "Geração DIRF..."
                g = CR_fSetProgresso(aux, 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/7", reg_ped * percentprgbar)
                .LeProximo()
            Loop
        End With

        'TOTALIZAR VALORES DO CADASTRO DO BENEFICIÁRIO DO ÚLTIMO REGISTRO
        k = fGeraReg3() 'SS31415

        ' The group left open by the last row is closed here, since the loop closes groups only
        ' when a following row breaks.
        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        'RRA
        i = 0
        With oDrfRRA
            ' In global mode the RRA rows are read under company code "000", in single mode under
            ' sCodEmp. With no rows, the closing fGeraReg3 below is skipped as well.
            If chkGlobal.Value = 1 Then
                .CodEmpresa = "000"
            Else
                .CodEmpresa = sCodEmp
            End If

            'Abaixo inclui set de empresa selecionada
            .TotalSet = True
            i = .CalcNroRegs()
            'Verifica se o select não traz nenhum registro
            If i = 0 Then   'SS32657
                GoTo PlanoSaude
            End If

            'Calcula % de incremento a cada registro processado
            percentprgbar = 100 / i
            reg_ped = 0

            'Abre set para totalizacao da DIRF
            .MontaSet()
            'SS61623 necessário montar o set antes da mensagem de progresso
            aux = "Geração DIRF..."
            g = CR_fSetProgresso(aux, 2, "Inicializando...Empresa " & oDrfRRA.CodEmpresa, "", 0)
            'SS62721 Inicializando o determinador de QUEBRA em ZERO
            iQuebra = 0
            Do While .Retorno = 0
                ' RRA groups break on the process number alone. The first row and every change
                ' write the indicator record and a code record for the row's retention code, and a
                ' change first closes the previous group.
                If iQuebra = 0 Then
                    iQuebra = 1
                    nrproc = .NrRRA
                    'INDICATIVO DE RECLAMATORIA TRABALHISTA
                    'SS32661
                    k = fGeraRegIndPagRRA()
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If

                    'REGISTRO TIPO 02 DIRF- CADASTRO CODIGO DE RECEITA
                    k = fGeraRegCodReceita(.CodRetencao)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                ElseIf .NrRRA <> nrproc Then
                    k = fGeraReg3()
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                    'SS62720 INDICATIVO DE RECLAMATORIA TRABALHISTA
                    k = fGeraRegIndPagRRA()
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                    'REGISTRO TIPO 02 DIRF- CADASTRO CODIGO DE RECEITA
                    k = fGeraRegCodReceita(.CodRetencao)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                    nrproc = .NrRRA
                End If

                'REGISTRO TIPO 02.04 DIRF- Agrupamento das Rubricas em RRA
                k = fGeraReg2RRA()
                If k = -1 Then
                    CR_sResetProgresso()
                    GoTo L15
                End If

                reg_ped += 1

                'Mensagem de progresso
                aux = "Geração DIRF..."
                g = CR_fSetProgresso(aux, 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/7", reg_ped * percentprgbar)
                .LeProximo()
            Loop
        End With

        ' Closes the last RRA group.
        k = fGeraReg3()

        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        ' PLANO PRIVADO ASSISTENCIA SAUDE
        'SS72003 codigo de identificação 189 para PLANO PRIVADO DE ASSISTENCIA A SAUDE
        'SS59348 cadastro do beneficiário da dirf referente a planos privados de assistência médica
PlanoSaude:
        ' The health-plan section runs only when its checkbox is ticked; otherwise control goes to
        ' the end of this company.
        If chkIdPlanoPrivAssistSaude.Value = 0 Then GoTo L11

        '-- SELECT da FichaFinanceira com Informação do CNPJ do Prestador do Plano
        Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        ' Each result row is one combination of provider, supplier, titular, beneficiary, birth
        ' date, person and dependent, with plan value and co-participation summed separately.
        Sql += " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR,"
        Sql += " sum(finVlrCoparticipacao) AS VLRCO"

        Sql += " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
        If HSIS.CustomID = "CST0004" Then
            Sql += " RUBRICA,"
        End If

        ' Without the general option, the DIRF table is joined so that only titulars already
        ' stored under retention code 0561 for this company, matched on drfIdentificacao, are
        ' declared. With it, every titular with plan payments is included.
        If chkDeclPlanoSaudeGeral.Value = 0 Then
            Sql += " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
        Else
            Sql += " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
        End If
        If chkProcUnif.Value = 0 Then 'SS72550
            Sql += " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For h = 1 To UBound6(tbEmpUnif, 1)
                If h = 1 Then
                    Sql += " WHERE (fihCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                Else
                    Sql += " OR fihCodEmpresa = '" & Replace(tbEmpUnif(h), "'", "''") & "'"
                End If
            Next h
            Sql += ")"
        End If

        Sql += " AND fihTipoPessoa = tppCodTipoPessoa"
        ' Only payees whose person type carries retention code 0561 are read, with detail payment
        ' dates inside the year's range.
        Sql += " AND tppCodRetencao ='0561'"
        Sql += " AND fihCodPessoa = pfuCodPessoa"
        Sql += " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        Sql += " AND fihCodPessoa = finCodPessoa"
        Sql += " AND fihDataCompet = finDataCompet"
        Sql += " AND fihTipoFolha = finTipoFolha"
        Sql += " AND fihTipoFolhaSecund = finTipoFolhaSecund"
        Sql += " AND fihDtInicVigencia = finDtInicVigencia"
        Sql += " AND fihCaracFolha = finCaracFolha"
        Sql += " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql += " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        Sql += " AND finCodFornecedor = prsCodPrestador"

        ' When P_EmpPrest is not "000", providers are looked up under the current company;
        ' otherwise under the code "000".
        If P_EmpPrest <> "000" Then
            Sql += " AND prsCodEmpresa = " & "'" & Replace(sCodEmp, "'", "''") & "'"
        Else
            Sql += " AND prsCodEmpresa = " & "'" & Replace(P_EmpPrest, "'", "''") & "'"
        End If

        If chkDeclPlanoSaudeGeral.Value = 0 Then
            Sql += " AND drfCodEmpresa = " & "'" & Replace(sCodEmp, "'", "''") & "'"
            Sql += " AND finBenefCPFTitular = drfIdentificacao"
            Sql += " AND drfCodRetencao = '0561'"
        End If

        'SS71753
        If HSIS.CustomID = "CST0071" Then
            Sql += " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        'SS77827
        If HSIS.CustomID = "CST0004" Then
            ' For one custom installation ID only rubrics of type D are summed.
            Sql += " AND finCodigoRubrica = rubCodigoRubrica"
            Sql += " AND rubTipo = 'D'"
        End If

        'SS77792
        Sql += " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql += " finBenefDataNascimento, finCodPessoa, finNroDependente"

        ' Sorting by provider CNPJ first, then titular, keeps each provider's titulars together,
        ' so the provider can change only at a titular break.
        Sql += " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql += " finBenefDataNascimento, finCodPessoa, finNroDependente"

        dsethea = HSIS.BDConexao.Execute(Sql, , 0)

        ' With no plan rows nothing is written for this section.
        If dsethea.EOF Then GoTo L11

        aux = "Geração DIRF..."
        g = CR_fSetProgresso(aux, 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        'Calcula % de incremento a cada registro processado
        i = 0
        ' The rows are counted by walking the set, then the same query is run again to get a set
        ' positioned on its first row; i is at least 1 because EOF was false.
        While dsethea.EOF = False
            i += 1
            dsethea.MoveNext()
        End While

        percentprgbar = 100 / i
        reg_ped = 0
        dsethea = HSIS.BDConexao.Execute(Sql, , 0)

        'REGISTRO TIPO 02.06 DIRF- Indicativo de Beneficiarios do Plano Privado de Assistência Médica
        k = fGeraRegIndPagPlanoPrivAssMed()
        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        'REGISTRO TIPO 02.07 DIRF- Operadora do Plano Priv. Assistencia Médica
        k = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

        'SS73448 inicialização das pessoas junto ao primeiro registro do SET
        txprsCGCCompleto = dsethea.Fields("prsCGCCompleto").Value
        ' The provider and titular of the group in progress start from the first row. vtRegBenef
        ' is rebuilt with slots 0 and 1; slot 1 is the titular, and dependents take slots 2
        ' upward.
        txfinBenefCPFTitular = dsethea.Fields("finBenefCPFTitular").Value
        ReDim vtRegBenef(0)
        ReDim vtRegBenef(1)
        indexpos = 0 'SS77567
        Do While Not dsethea.EOF
            'SS61550 Monitor de processamento por Pessoa/beneficiarios
            If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                MsgBox6("Display 1 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
            End If
            'SS61551 vetor vtRegBenef com o valor integral da pessoa e dependentes para o pagamento do Plano
            If dsethea.Fields("finBenefCPFTitular").Value = txfinBenefCPFTitular And txprsCGCCompleto = dsethea.Fields("prsCGCCompleto").Value Then
                ' The titular's own row adds to slot 1. The "0" prefix makes a null sum read as 0:
                ' VLR 120.5 and VLRCO 30 become "0120.5" and "030", so 150.5 is added.
                If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then 'SS73451
                    If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                        MsgBox6("Display 2 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                    End If

                    vtRegBenef(1).CPF = dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)  'SS77832
                    'SS79550
                    vtRegBenef(1).Valor += oLib.CR_fFormataValor((CDbl("0" & dsethea.Fields("VLR").Value) + CDbl("0" & dsethea.Fields("VLRCO").Value)))
                    vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value    'SS61093
                    vtRegBenef(1).RelDepend = "" 'SS77832
                    vtRegBenef(1).Proc = 0 'SS77832
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value

                ElseIf Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then
                    If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                        MsgBox6("Display 3 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                    End If
                    'SS76080 Calcula a idade do Beneficiario
                    iano = DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal)
                    If Format6(DateAdd6("yyyy", iano, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd") > Format6(DtFinal, "yyyy/mm/dd") Then
                        iano -= 1
                    End If
                    If iano < 0 Then
                        iano = 0
                    End If

                    ' Dependents under 18 get their own slot even without a CPF. The first
                    ' dependent of a group goes straight to slot 2. Later ones are matched on CPF,
                    ' birth date and dependent name together: a match reuses that slot and adds to
                    ' its value, and no match takes a new slot after the last.
                    If iano < 18 Then
                        If indexpos < 2 Then
                            indexpos = 2
                            ReDim Preserve vtRegBenef(indexpos)
                        Else
                            indBenRegSaudetrat = False 'SS62072
                            For h = 2 To UBound6(vtRegBenef, 1)
                                CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value 'SS65631
                                NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS71064

                                If (CPFBenef = vtRegBenef(h).CPF And DataNascBenef = vtRegBenef(h).DataNasc And NomeDep = vtRegBenef(h).Nome) Then 'SS61401
                                    indexpos = h
                                    indBenRegSaudetrat = True 'SS62072
                                    Exit For
                                End If
                            Next h

                            ' With no match, the slot after the last one is taken and the array is
                            ' grown to it.
                            If Not indBenRegSaudetrat Then 'SS62072
                                indexpos = UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(indexpos)
                            End If
                        End If

                        ' The slot's fields are overwritten on every row while Valor accumulates.
                        ' Slot 1 is set to the titular's CPF and name, so the titular is present
                        ' even without a row of its own.
                        vtRegBenef(indexpos).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(indexpos).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS76559
                        vtRegBenef(indexpos).Valor += oLib.CR_fFormataValor(((CDbl("0" & dsethea.Fields("VLR").Value)) + CDbl("0" & dsethea.Fields("VLRCO").Value)))
                        vtRegBenef(indexpos).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value    'SS61093
                        vtRegBenef(indexpos).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS71064
                        vtRegBenef(indexpos).Proc = 0
                        vtRegBenef(indexpos).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(indexpos).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value

                        'SS77810 Titular na posição 1 da tabela de beneficiario
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                    ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then 'SS76250
                        If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                            MsgBox6("Display 4 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                        End If
                        If indexpos < 2 Then
                            indexpos = 2
                            ReDim Preserve vtRegBenef(indexpos)
                        Else
                            indBenRegSaudetrat = False 'SS62072
                            For h = 2 To UBound6(vtRegBenef, 1)
                                CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value 'SS65631
                                NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS71064

                                If (CPFBenef = vtRegBenef(h).CPF And DataNascBenef = vtRegBenef(h).DataNasc And NomeDep = vtRegBenef(h).Nome) Then 'SS61401
                                    indexpos = h
                                    indBenRegSaudetrat = True 'SS62072
                                    Exit For
                                End If
                            Next h

                            If Not indBenRegSaudetrat Then 'SS62072
                                indexpos = UBound6(vtRegBenef, 1) + 1 'SS77759
                                ReDim Preserve vtRegBenef(indexpos)
                            End If
                        End If

                        vtRegBenef(indexpos).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(indexpos).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS76559
                        vtRegBenef(indexpos).Valor += oLib.CR_fFormataValor(((CDbl("0" & dsethea.Fields("VLR").Value)) + CDbl("0" & dsethea.Fields("VLRCO").Value)))
                        vtRegBenef(indexpos).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value    'SS61093
                        vtRegBenef(indexpos).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS71064
                        vtRegBenef(indexpos).Proc = 0
                        vtRegBenef(indexpos).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(indexpos).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value

                        'SS77810 Titular na posição 1 da tabela de beneficiario
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    Else
                        'Sem CPF do dependente: o valor do plano é atribuído ao titular
                        If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                            MsgBox6("Display 5 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                        End If

                        'SS77810 / SS77647 / SS77844 / SS79550
                        vtRegBenef(1).Valor += oLib.CR_fFormataValor((CDbl("0" & dsethea.Fields("VLR").Value)) + CDbl("0" & dsethea.Fields("VLRCO").Value))
                        vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)  'SS77832
                    End If

                ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                    If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                        MsgBox6("Display 6 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                    End If

                    If indexpos < 2 Then
                        indexpos = 2
                        ReDim Preserve vtRegBenef(indexpos)
                    Else
                        indBenRegSaudetrat = False 'SS62072
                        For h = 2 To UBound6(vtRegBenef, 1)
                            CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                            DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value 'SS65631
                            NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS71064

                            If (CPFBenef = vtRegBenef(h).CPF And DataNascBenef = vtRegBenef(h).DataNasc And NomeDep = vtRegBenef(h).Nome) Then
                                indexpos = h
                                indBenRegSaudetrat = True 'SS62072
                                Exit For
                            End If
                        Next h
                        If Not indBenRegSaudetrat Then 'SS62072
                            indexpos = UBound6(vtRegBenef, 1) + 1
                            ReDim Preserve vtRegBenef(indexpos)
                        End If
                    End If

                    vtRegBenef(indexpos).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(indexpos).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS76559
                    vtRegBenef(indexpos).Valor += oLib.CR_fFormataValor(((CDbl("0" & dsethea.Fields("VLR").Value)) + CDbl("0" & dsethea.Fields("VLRCO").Value)))
                    vtRegBenef(indexpos).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value   'SS61093
                    vtRegBenef(indexpos).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value) 'SS71064
                    vtRegBenef(indexpos).Proc = 0
                    vtRegBenef(indexpos).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(indexpos).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value

                    'SS77810 Titular na posição 1 da tabela de beneficiario
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                Else
                    'SS71065
                    If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                        MsgBox6("Display 7 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                    End If
                    'SS77525 Somando o valor ao titular
                    vtRegBenef(1).Valor += oLib.CR_fFormataValor((CDbl("0" & dsethea.Fields("VLR").Value)) + CDbl("0" & dsethea.Fields("VLRCO").Value))
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)  'SS77832
                End If
            Else
                'Mudou o titular: grava os beneficiarios acumulados
                If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                    MsgBox6("Display 8 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                End If
                ' On a group break, the accumulated titular and dependents are written before
                ' tracking moves to the new row.
                k = fGeraRegBenefAssMed()
                If k = -1 Then
                    CR_sResetProgresso()
                    GoTo L15
                End If
                txfinBenefCPFTitular = dsethea.Fields("finBenefCPFTitular").Value
                If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                    MsgBox6("Display 9 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                End If
                ' A new provider also gets its operator record, using the new row's supplier,
                ' before its first titular group.
                If dsethea.Fields("prsCGCCompleto").Value <> txprsCGCCompleto Then
                    If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                        MsgBox6("Display 10 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                    End If
                    If txNRegistros.Text > 0 And reg_ped >= txNRegistros.Text Then
                        MsgBox6("Display 11 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & txfinBenefCPFTitular & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & txprsCGCCompleto, vbCritical, "Monitoramento")
                    End If
                    'REGISTRO TIPO 02.07 DIRF- Operadora do Plano Priv. Assistencia Médica
                    k = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                    If k = -1 Then
                        CR_sResetProgresso()
                        GoTo L15
                    End If
                    txprsCGCCompleto = dsethea.Fields("prsCGCCompleto").Value
                End If
                ' The array is rebuilt and indexpos cleared. The loop restarts on the same row
                ' without MoveNext or a progress step, so that row opens the new group and is
                ' counted only once.
                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)
                indexpos = 0
                'Reprocessa o registro atual com o novo titular
                Continue Do
            End If

            ' Progress advances once per row actually summed.
            reg_ped += 1

            'Mensagem de progresso
            aux = "Geração DIRF..."
            g = CR_fSetProgresso(aux, 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 7/7 Reg.: " & reg_ped, reg_ped * percentprgbar)
            'Le proximo registro
            dsethea.MoveNext()
        Loop

        'REGISTRO DIRF- Beneficiarios do Plano Privado de Assistência Médica
        k = fGeraRegBenefAssMed()
        ' The last group is written after the loop, since breaks are detected only on a following
        ' row.
        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

L11:
        ' Global mode returns to label 7 for the next company without an end record; that record
        ' is written once at L12 when the list runs out.
        If chkGlobal.Value = 1 Then GoTo 7

L12:
        ' Single mode reaches the end record straight from L11; global mode reaches it from label
        ' 7 when no comma remains.
        k = fGeraRegFimDirf()
        If k = -1 Then
            CR_sResetProgresso()
            GoTo L15
        End If

L13:
        CR_sResetProgresso()
        Me.Refresh()

        'Exibe relatorio de criticas
        CR_s77SetRPreviewDim(Report1, "DIRF")

        ' The occurrence report is shown only when lgOcorr is 1. Global mode applies no selection
        ' formula, so all companies' occurrences appear, while single mode filters on sCodEmp. The
        ' company-name formula doubles its quotes.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD) 'SS79694
            If chkGlobal.Value = 1 Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = " & "'" & sCodEmp & "'"
            End If

            'SS59643
            Report1.SetFormula("NomEmpr= " & "'" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)

            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)

            ' Action(1) reports failure by returning False, with the code and text in CodErro and
            ' MsgErro.
            If Not Report1.Action(1) Then
                g = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If

L15:
        ' Common exit for success, aborts and handled errors. The file is closed only when d is
        ' -1, so an abort before the open leaves nothing to close.
        CR_sResetProgresso()
        Me.Refresh()
        If d = -1 Then
            FileClose6(ArqMagto)
        End If

        MousePointer = VBRUN.MousePointerConstants.vbDefault

        Exit Sub

        'Trata erros previstos
L17:
        ' Error 32755 ends the handler with only the cursor restored: no message and no L15
        ' cleanup.
        If Err.Number = 32755 Then
            MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        ' Errors 71 and 76, whose messages name an unready drive and a missing path, are split by
        ' f. While f is 1 or less the user returns to the save dialog at label 2 to choose another
        ' place; once f has gone above 1, the run ends at L15.
        If f > 1 Then
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", vbCritical, "Geração DIRF")
                GoTo L15
            End If
            If Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", vbCritical, "Geração DIRF")
                GoTo L15
            End If
        Else
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", vbCritical, "Geração DIRF")
                Resume 2
            End If
            If Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", vbCritical, "Geração DIRF")
                Resume 2
            End If
        End If

        ' Any other error goes to CR_TrataErros with the last numeric label as its position. A
        ' result of 4 retries the failing statement, 5 continues with the next one, and anything
        ' else cleans up at L15.
        g = oErr.CR_TrataErros(Err.Number, ErrorToString(), 1, "Geração DIRF Ln.: " & CStr(Erl))
        Select Case g
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume L15
        Resume
    End Sub

End Class
