' Validates the DIRF parameters on the form's tabs, asks for an output path and writes the DIRF
' text file for the logged company or, in global mode, for every company in the security manager's
' list. For each company four collection passes run: payroll persons of type 1 (joined to
' PESSOA_FISICA, keyed by CPF), payroll persons of type 2 (joined to PESSOA_JURIDICA, keyed by
' CGC), and external beneficiaries of each type. Each pass counts its rows, reads header rows,
' sums their detail by rubric subgroup into the module-level vtDirf grid and passes each row to
' fGrvDirfCol or fGrvDirfExt. A fifth pass walks the records oDrf reads for the company and calls
' fGeraReg1, fGeraReg2, fGeraReg3 and fGeraReg9 at branch, retention-code and end breaks, opening
' numbered follow-on files through FIMMUDA. Control moves by GoTo labels; any routine returning -1
' ends through FIMTRAT, which resets the progress display and closes the open file.
Imports VB = Microsoft.VisualBasic
Imports VBRUN = Microsoft.VisualBasic.Constants
Imports VBA = Microsoft.VisualBasic.Strings
Imports ADODB.DataTypeEnum
Imports ADODB.CursorLocationEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports System.Data.SqlClient
Imports CR77Lib
Imports CR77LibLogin
Imports CR77LibRelats
Imports CR77LibView
Imports CR77LibAlter


Partial Class f76Dirf2007ES

    Inherits VBLibrary.VB6Form

    Private Sub cmdGera_Click() Handles cmdGera.Click


        ' Output path from the save dialog; under the numbered-file options its last three
        ' characters hold the file sequence, which FIMMUDA rewrites each time it opens the next
        ' file.
        Dim Arquivo As String
        ' pilhaRetorno records where to resume after FIMMUDA has opened the next output file. The
        ' value 1 means a branch break in per-CGC mode, which resumes at 8. The value 2 means the
        ' per-file record limit was hit, which resumes at 9. Every GoTo FIMMUDA must push exactly
        ' one value first.
        Dim pilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)()

        ' vnSequencial2 counts header rows handled in the current pass and vnQtdLin holds that
        ' pass's row count; together they drive the progress bar.
        Dim vnSequencial2, vnQtdLin As Integer
        Dim vnSequencial6, vRetorno As Short
        Dim vnSequencial7 As Integer
        Dim vnSequencial8 As Long
        ' Progress step per row, 100 divided by the row count: with 400 rows each row adds 0.25,
        ' so row 200 shows 50.
        Dim var As Single
        Dim valor As Double
        Dim DescArq As String
        Dim i, nSeq2 As Short
        ' JaAcessou is -1 exactly while ArqMagto is open, so the exit paths close the file at most
        ' once; JaLeuReg stays 0 until the fifth pass has handled its first oDrf record.
        Dim JaAcessou, JaLeuReg As Short
        Dim msgRet As Short
        ' Set to -1 when the diskette swap in FIMMUDA is cancelled; labels 8 and 9 then jump to
        ' the report instead of writing more records.
        Dim nUnidade As Short
        Dim nroPadrao As Short
        Dim pos6 As Short
        Dim ganN As Double
        ' Despite its name, holds the position of the hyphen in the phone field and later in the
        ' fax field.
        Dim posAno As Short
        Dim vsCpf As String

        Dim msgRetE As Short
        Dim Msg As String
        ' Number of the current output file, 1 for the first; TratErro uses it to decide whether a
        ' drive or path error lets the user pick another path (first file) or stops the run (later
        ' files).
        Dim y1 As Short
        ' Every runtime error below, including Cancel in the save dialog and drive errors while
        ' opening files, goes to TratErro.
        On Error GoTo TratErro
        ' The reference year must lie between 1900 and 9999; Val of non-numeric text gives 0 and
        ' fails the check.
        If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
            msgRetE = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        Else
            ' chkSubDD and chkLimDed are accepted only when the reference year is 2004; for any
            ' other year a ticked box stops generation on tab 0.
            If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> 2004 Then
                If chkSubDD.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Or chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                    VBLibrary.VB6Methods.MsgBox6("Assinalamento indevido para ano base (calendário) diferente de 2004!", MsgBoxStyle.Information, "Crítica")
                    SSTab1.Tab = 0
                    Exit Sub
                End If
            End If
        End If
        ' Option 1 requires a group description; option 0 forces group code 7, which every rubric
        ' query below uses as grrCodGrupo. Otherwise vrCodGrupo keeps whatever value it already
        ' held.
        If opGrupo(1).Value = True Then
            If Trim(txDenomGrupo.Text) = "" Then
                msgRetE = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If
        If opGrupo(0).Value = True Then
            vrCodGrupo = 7
        End If
        ' Each group of checks first switches SSTab1 to the page holding its fields, so the field
        ' receiving focus after a failed check is on the visible page.
        SSTab1.Tab = 3

        If Trim(txNomeResp.Text) = "" Then
            msgRetE = oErr.CR_Msg(24, 64, "Crítica")
            txNomeResp.SetFocus()
            Exit Sub
        Else
            'aqui começo o teste
            vsCpf = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
            ' An 11-character CPF with valid check digits passes silently; a different length or
            ' bad digits asks for confirmation, and any answer other than 6 returns focus to the
            ' field.
            If VBLibrary.VB6Methods.Len6(vsCpf) = 11 Then
                If oLib.CR_fCalcDgCPF(vsCpf) = False Then
                    If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        End If
        ' The phone must be written as area-hyphen-number: the text before the first hyphen
        ' becomes dddTelefResp and the rest nroTelefResp, both numeric, so '11-5551234' gives 11
        ' and 5551234. Mid with the whole text length as count simply takes everything after the
        ' hyphen.
        posAno = InStr(txTel.Text, "-")
        If posAno = 0 Then
            msgRetE = oErr.CR_Msg(374, 16, "DIRF")
            txTel.SetFocus()
            Exit Sub
        Else
            If Not VBLibrary.VB6Methods.IsNumeric6(Mid(txTel.Text, 1, posAno - 1)) Then
                msgRetE = oErr.CR_Msg(374, 16, "DIRf")
                txTel.SetFocus()
                Exit Sub
            Else
                If Not VBLibrary.VB6Methods.IsNumeric6(Mid(txTel.Text, posAno + 1, VBLibrary.VB6Methods.Len6(txTel.Text))) Then
                    msgRetE = oErr.CR_Msg(374, 16, "DIRF")
                    txTel.SetFocus()
                    Exit Sub
                Else
                    dddTelefResp = Mid(txTel.Text, 1, posAno - 1)
                    nroTelefResp = Mid(txTel.Text, posAno + 1, VBLibrary.VB6Methods.Len6(txTel.Text))
                End If
            End If
        End If

        ' An empty extension is replaced by 0 so it passes the numeric check below.
        If Trim(txRamalResp.Text) = "" Then
            txRamalResp.Text = 0
        End If
        If Not VBLibrary.VB6Methods.IsNumeric6(Trim(txRamalResp.Text)) Then
            msgRetE = oErr.CR_Msg(24, 64, "Crítica")
            txRamalResp.SetFocus()
            Exit Sub
        End If

        ' Fax is optional and stored as "0" when empty; when given it needs the same
        ' area-hyphen-number shape, but only the part after the hyphen is kept in nrofaxResp.
        If Trim(txFax.Text) = "" Then
            nrofaxResp = "0"
        Else
            posAno = InStr(txFax.Text, "-")
            If posAno = 0 OrElse Not VBLibrary.VB6Methods.IsNumeric6(Mid(txFax.Text, 1, posAno - 1)) Then
                msgRetE = oErr.CR_Msg(375, 16, "RAIS")
                txFax.SetFocus()
                Exit Sub
            Else
                If Not VBLibrary.VB6Methods.IsNumeric6(Mid(txFax.Text, posAno + 1, VBLibrary.VB6Methods.Len6(txFax.Text))) Then
                    msgRetE = oErr.CR_Msg(375, 16, "RAIS")
                    txFax.SetFocus()
                    Exit Sub
                Else
                    nrofaxResp = Mid(txFax.Text, posAno + 1, VBLibrary.VB6Methods.Len6(txFax.Text))
                End If
            End If
        End If

        SSTab1.Tab = 4

        ' Unless opSitDecl(0) is selected, the event date must be a valid date.
        If opSitDecl(0).Value = False Then
            If VBLibrary.VB6Methods.IsDate6(txeDataEvento.FormattedText) = False Then
                msgRetE = oErr.CR_Msg(22, 16, "Crítica")
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The second CPF field follows the same rule as the first: 11 characters with valid check
        ' digits, or a confirmation answered with 6.
        vsCpf = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If VBLibrary.VB6Methods.Len6(vsCpf) = 11 Then
            If oLib.CR_fCalcDgCPF(vsCpf) = False Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

        'fim do seu teste
        If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) = False Then
            msgRetE = oErr.CR_Msg(24, 64, "Crítica")
            txVal.SetFocus()
            Exit Sub
        End If

        SSTab1.Tab = 0
        ' Global mode takes the company list from the security manager; the appended comma makes
        ' every code, the last one included, end in a comma, which the parser after PROXEMP relies
        ' on to find it.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            'geração para todas as empresas gravadas no sistema
            '---------------------------------------------------------------------
            'Inicializações
            '---------------------------------------------------------------------
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crEnumTipoEmpresa)
            sListaEmp = sListaEmp & ","
        End If

INICIO:
        ' INICIO is also the restart point after a drive or path error on the first file, so
        ' JaAcessou is cleared before a new path is asked for.
        JaAcessou = 0
        '-----------------------
        'sets the dialog caption
        'and file filter
        '-----------------------
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF"
        oCmDialog.FileName = "DIRF"
        oCmDialog.InitDir = "" 'this RESETS the object
        'turn on cancel error trap
        oCmDialog.CancelError = True
        ' Action 2 shows the Save As dialog; because CancelError is set, pressing Cancel raises
        ' error 32755, which TratErro turns into a quiet exit.
        oCmDialog.Action = 2
        VBLibrary.VB6Methods.DoEvents6()
        Me.Refresh()

        'display the open dialog
        'get the selected file name
        Arquivo = oCmDialog.FileName
        ' The first character of the path drives the drive check: destinations 0 and 1 reject
        ' paths beginning with A or B, while destination 2 requires one of them.
        DescArq = VBA.Left(Arquivo, 1)
        If (opMgDest(0).Value = True Or opMgDest(1).Value = True) Then
            If (DescArq = "A" Or DescArq = "B") Then
                msgRetE = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If
        If opMgDest(2).Value = True Then
            If (DescArq <> "A" And DescArq <> "B") Then
                msgRetE = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If
        If Arquivo = "" Then
            Exit Sub
        Else
            ' Destination 1 and per-CGC processing produce numbered files, so the first path gets
            ' '.001'; FIMMUDA later replaces those three digits.
            If opMgDest(1).Value = True Or opTpProc(1).Value = True Then
                Arquivo = Arquivo & ".001"
            End If
        End If
        y1 = 1

        ' The file is opened in Output mode, so an existing file of that name is replaced;
        ' MousePointer 11 is the hourglass, restored to 0 on every exit.
        ArqMagto = VBLibrary.VB6FileMethods.FreeFile6(0)
        VBLibrary.VB6FileMethods.FileOpen6(ArqMagto, Arquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        JaAcessou = -1
        MousePointer = 11
        ' fCargaDedDep and, when unified processing is ticked, fMontaProcUnif must succeed before
        ' any company is read; later code reads vtDedDep and tbEmpUnif, and -1 from either call
        ' ends through FIMTRAT.
        msgRet = fCargaDedDep()
        If msgRet = -1 Then
            GoTo FIMTRAT
        End If
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            msgRet = fMontaProcUnif()
            If msgRet = -1 Then
                GoTo FIMTRAT
            End If
        End If

        'exercício 2006
        '--------------
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            oDrfOcor.ExcluiGeral()
            oDrf.ExcluiGeral()
        End If
        ' Counters are reset once per run here; whether they are reset again per company depends
        ' on the mode, just before the fifth pass.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        nUnidade = 0
        vrNrSeq = 0
PROXEMP:
        ' Parses the next code from the comma list: iIndEmp steps past the previous comma and
        ' InStr finds the next one. For '01,02,' the first pass yields '01' (comma at 3), the
        ' second starts at 4 and yields '02' (comma at 6), and the third finds no comma from 7 on
        ' and jumps to GERAFIM.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            iIndEmp = iIndEmp + 1
            i = InStr(iIndEmp, sListaEmp, ",")
            If i = 0 Then GoTo GERAFIM
            sCodEmp = Mid(sListaEmp, iIndEmp, i - iIndEmp)
            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = i
        Else
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        End If
        ' fPesqPrDirfEmp and fPesqPrDirfFil run for each company before its passes; -1 from either
        ' stops the whole run, not only this company.
        msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        msgRet = fPesqPrDirfEmp()
        If msgRet = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
        msgRet = fPesqPrDirfFil()
        If msgRet = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
        '20/11/2001
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            oDrfOcor.CodEmpresa = sCodEmp 'exclui erros
            oDrfOcor.Exclui()
            oDrf.CodEmpresa = sCodEmp
            oDrf.Exclui(0)
            lgOcorr = 0
        End If

        ' Pass 1 filter: type-1 persons with a non-null retention code, a contract started by
        ' DtFinal and a payment date between dtInicio and DtFinal. Quotes in literals are doubled;
        ' under unified processing the company test becomes an OR list over tbEmpUnif, such as
        ' (fihCodEmpresa = '01' OR fihCodEmpresa = '02').
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            pos6 = VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For i = 1 To pos6
                If i = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                End If
            Next
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
        Sql = Sql & " AND tflCodEmpresa = '" & Replace(CR77Lib.P_EmpTpFolha, "'", "''") & "'"
        Sql = Sql & " AND tppCodRetencao is Not Null"
        Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfiCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & _
            CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 1"
        Sql = Sql & " AND fihDataPagto BETWEEN " & _
            CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse) & _
            " AND " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)

        ' The same FROM and WHERE are counted first. Prefixing "0" turns a Null count into 0, and
        ' 25 into "025", still 25. A zero count skips the pass, which also guarantees that a first
        ' row exists when its fields are read right after the main query.
        vnQtdLin = 0
        Msg = "SELECT Count(*) AS C" & Sql
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Msg, , 0)
        If Not dsethea.EOF Then
            vnQtdLin = 0 & dsethea.Fields("c").Value
        End If

        If vnQtdLin = 0 Then
            GoTo B
        End If

        var = 100 / vnQtdLin
        vnSequencial2 = 0
        Msg = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        Msg = Msg & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        Msg = Msg & " PESSOA_FISICA.pfiCPFNumeroDigito"
        Msg = Msg & Sql
        ' Ordering by company, retention code, CPF, person and payment date brings all rows of one
        ' person together, in date order.
        Msg = Msg & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        Msg = Msg & " fihCodPessoa, fihDataPagto ASC"
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Msg, , 0)

        msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        ' With opRegRec(0) the branch number is used as it is; otherwise it is looked up through
        ' vtRegRec.
        If opRegRec(0).Value = True Then 'filial
            filialAtu = dsethea!fihNroFilial
        Else
            filialAtu = vtRegRec(dsethea!fihNroFilial)
        End If
        ' The ...Ant and identif values are module-level and are set from the first row before any
        ' row is processed, together with a zeroed vtDirfGlo and zeroed month accumulators.
        filialAnt = filialAtu
        codRetAnt = dsethea!tppCodRetencao
        codPesAnt = dsethea!fihCodPessoa
        nomeAnt = dsethea!mteNomeExtenso
        matrExtAnt = dsethea!mteNroMatrExterno
        If IsDBNull(dsethea!pfiCPFNumeroDigito) _
        OrElse Trim(dsethea!pfiCPFNumeroDigito) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea!pfiCPFNumeroDigito
        End If
        identifAtu = identifAnt
        For i = 1 To 14
            For nSeq2 = 1 To 20
                vtDirfGlo(i, nSeq2) = 0
            Next
        Next

        ' Only pass 1 clears vtDedINSS and the INSS scalars here; the other passes leave vtDedINSS
        ' as pass 1 left it.
        For i = 1 To 12
            vtDedINSS(1, i) = 0
            vtDedINSS(2, i) = 0
        Next
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
        ' One iteration per header row: rows without a CPF are logged with fGravaOccor(1) and
        ' skipped, rows of a branch flagged "N" in vtSitEst are skipped under opSitEst(3), and the
        ' rest have their detail summed and passed to fGrvDirfCol(0, 1).
        While dsethea.EOF = False
            If IsDBNull(dsethea!pfiCPFNumeroDigito) _
            OrElse Trim(dsethea!pfiCPFNumeroDigito) = "" Then
                msgRet = fGravaOccor(1)
                If msgRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FIMTRAT
                End If
                GoTo A
            End If
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea!fihNroFilial) = "N" Then
                    GoTo A
                End If
            End If

            ' Sums value times grrFatorMultipl divided by grrFatorDivisao per subgroup of group
            ' vrCodGrupo, over the detail rows matching every key column of the current header
            ' row; for BDClasse 4 the value is cast to double first.
            Sql = "SELECT grrCodSubGrupo,"
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql = Sql & " WHERE grrCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "' AND grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND finCodPessoa = " & dsethea!fihCodPessoa
            Sql = Sql & " AND finDataCompet = " & dsethea!fihDataCompet
            Sql = Sql & " AND finTipoFolha = '" & Replace(dsethea!fihTipoFolha & "", "'", "''") & "'"
            Sql = Sql & " AND finTipoFolhaSecund = '" & Replace(dsethea!fihTipoFolhaSecund & "", "'", "''") & "'"
            Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dsethea!fihDtInicVigencia, CR77LibLogin.HSIS.BDClasse)
            Sql = Sql & " AND finCaracFolha = " & dsethea!fihCaracFolha
            Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY grrCodSubGrupo"
            Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
            dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            ' vtDirf is cleared for every header row, so each fGrvDirfCol call sees only that
            ' row's values.
            For i = 1 To 13
                For nSeq2 = 1 To 20
                    vtDirf(i, nSeq2) = 0
                Next
            Next
            ganN = 0
            'variavel ganho acumulados = zero R$
            DedTotINSS = 0
            DedParcINSS = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0
            ' Subgroups 101 to 106 fill scalars, with negative 104 to 106 values stored as 0. Any
            ' other code is split into digits: 203 formats as "203", first digit 2 stores it as a
            ' base in vtDirf(payment month, 3), while 305, first digit 3, goes to vtDirf(13, 5).
            ' Other first digits store nothing.
            While dsetdet.EOF = False
                valor = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet!VLR)
                If dsetdet!grrCodSubGrupo = 101 Then
                    ganN = valor
                ElseIf dsetdet!grrCodSubGrupo = 102 Then
                    DedTotINSS = valor
                ElseIf dsetdet!grrCodSubGrupo = 103 Then
                    DedParcINSS = valor
                ElseIf dsetdet!grrCodSubGrupo = 104 Then
                    RendSal = (If(valor > 0, valor, 0))
                ElseIf dsetdet!grrCodSubGrupo = 105 Then
                    RendFer = (If(valor > 0, valor, 0))
                ElseIf dsetdet!grrCodSubGrupo = 106 Then
                    RendPL = (If(valor > 0, valor, 0))
                Else
                    i = Month(dsethea!fihDataPagto)
                    nSeq2 = VBA.Right(VBLibrary.VB6Methods.Format6(dsetdet!grrCodSubGrupo, "000", 0, 0), 2)
                    vnSequencial6 = VBA.Left(VBLibrary.VB6Methods.Format6(dsetdet!grrCodSubGrupo, "000", 0, 0), 1)
                    If vnSequencial6 = 2 Then 'base
                        vtDirf(i, nSeq2) = valor
                    ElseIf vnSequencial6 = 3 Then 'impto
                        vtDirf(13, nSeq2) = valor
                    End If
                End If
                dsetdet.MoveNext()
            End While
            ' After the clearing loop i holds 14 and the subgroup loop sets it only in its last
            ' branch, so the payment month is taken again here. For tflTipoFolha 4, columns 1, 2,
            ' 3, 5, 6 and 7 of that month are added into row 13 and cleared, and RendSal, RendFer
            ' and RendPL are zeroed.
            i = Month(dsethea!fihDataPagto)
            If dsethea!tflTipoFolha = 4 Then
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

            ' Without a subgroup-101 value, ganN is computed from the header instead: fihDepIRRF 2
            ' with a vtDedDep of 150.00 for the payment month gives 300.00.
            If ganN = 0 And dsethea!fihDepIRRF <> 0 Then
                'ganho não tributável de 105 não pode ser zero...
                'ganho não tributável = Nr de dependentes * valor da dedução
                ganN = dsethea!fihDepIRRF * vtDedDep(Month(dsethea!fihDataPagto))
            End If

            ' ganN goes into column 4 only of rows whose column 1 is positive, so a row with
            ' nothing in column 1 stays empty there.
            If vtDirf(i, 1) > 0 Then
                vtDirf(i, 4) = ganN
            End If
            If vtDirf(13, 1) > 0 Then
                vtDirf(13, 4) = ganN
            End If

            msgRet = fGrvDirfCol(0, 1)
            If msgRet = -1 Then
                CR_sResetProgresso()
                GoTo FIMTRAT
            End If
' Skipped rows also reach label A, so progress and MoveNext run for every header row.
A:
            vnSequencial2 = vnSequencial2 + 1
            '25/01/2003 - altera o "fase":
            msgRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/5", vnSequencial2 * var)
            dsethea.MoveNext()
        End While

        ' After the last header row fGrvDirfCol is called once more, with first argument 1.
        msgRet = fGrvDirfCol(1, 1)
        If msgRet = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If

' Pass 2 repeats pass 1 for type-2 persons keyed by pjuCGCCompleto; it has no TIPOFOLHA join and
' no tflCodEmpresa filter.
B: 'sócios supress/azação 04/08/2000

        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            pos6 = VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For i = 1 To pos6
                If i = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                End If
            Next
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND tppCodRetencao is Not Null"
        Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pjuCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & _
            CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 2" '=pessoa jurídica
        Sql = Sql & " AND fihDataPagto BETWEEN " & _
            CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse) & _
            " AND " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)

        vnQtdLin = 0
        Msg = "SELECT Count(*) AS C" & Sql
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Msg, , 0)
        If Not dsethea.EOF Then
            vnQtdLin = 0 & dsethea.Fields("c").Value
        End If

        If vnQtdLin = 0 Then
            GoTo D
        End If

        var = 100 / vnQtdLin
        vnSequencial2 = 0
        Msg = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        Msg = Msg & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        Msg = Msg & " PESSOA_JURIDICA.pjuCGCCompleto"
        Msg = Msg & Sql
        Msg = Msg & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        Msg = Msg & " fihCodPessoa, fihDataPagto ASC"
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Msg, , 0)

        msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value = True Then 'filial
            filialAtu = dsethea!fihNroFilial
        Else
            filialAtu = vtRegRec(dsethea!fihNroFilial)
        End If
        filialAnt = filialAtu
        codRetAnt = dsethea!tppCodRetencao
        codPesAnt = dsethea!fihCodPessoa 'fihCodPessoa
        nomeAnt = dsethea!mteNomeExtenso 'mteNomeExtenso
        matrExtAnt = dsethea!mteNroMatrExterno 'mteNroMatrExterno
        If IsDBNull(dsethea!pjuCGCCompleto) _
        OrElse Trim(dsethea!pjuCGCCompleto) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea!pjuCGCCompleto
        End If
        identifAtu = identifAnt
        For i = 1 To 14
            For nSeq2 = 1 To 20
                vtDirfGlo(i, nSeq2) = 0
            Next
        Next
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        While dsethea.EOF = False
            If IsDBNull(dsethea!pjuCGCCompleto) _
            OrElse Trim(dsethea!pjuCGCCompleto) = "" Then
                msgRet = fGravaOccor(1)
                If msgRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FIMTRAT
                End If
                GoTo C
            End If
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea!fihNroFilial) = "N" Then
                    GoTo C
                End If
            End If
            Sql = "SELECT grrCodSubGrupo,"
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql = Sql & " WHERE grrCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "' AND grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND finCodPessoa = " & dsethea!fihCodPessoa
            Sql = Sql & " AND finDataCompet = " & dsethea!fihDataCompet
            Sql = Sql & " AND finTipoFolha = '" & Replace(dsethea!fihTipoFolha & "", "'", "''") & "'"
            Sql = Sql & " AND finTipoFolhaSecund = '" & Replace(dsethea!fihTipoFolhaSecund & "", "'", "''") & "'"
            Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dsethea!fihDtInicVigencia, CR77LibLogin.HSIS.BDClasse)
            Sql = Sql & " AND finCaracFolha = " & dsethea!fihCaracFolha
            Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY grrCodSubGrupo"
            Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
            dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            For i = 1 To 13
                For nSeq2 = 1 To 20
                    vtDirf(i, nSeq2) = 0
                Next
            Next

            ' Unlike pass 1, only base subgroups 201 and 203 are kept, in columns 1 and 3 of the
            ' payment month; subgroups 101 to 106 and 3xx values are dropped, and ganN is not
            ' used.
            While dsetdet.EOF = False
                valor = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet!VLR)
                i = Month(dsethea!fihDataPagto)
                nSeq2 = VBA.Right(VBLibrary.VB6Methods.Format6(dsetdet!grrCodSubGrupo, "000", 0, 0), 2)
                vnSequencial6 = VBA.Left(VBLibrary.VB6Methods.Format6(dsetdet!grrCodSubGrupo, "000", 0, 0), 1)
                If vnSequencial6 = 2 Then 'base
                    If nSeq2 = 1 Or nSeq2 = 3 Then 'rend/prev
                        vtDirf(i, nSeq2) = valor
                    End If
                End If
                dsetdet.MoveNext()
            End While

            msgRet = fGrvDirfCol(0, 2)
            If msgRet = -1 Then
                CR_sResetProgresso()
                GoTo FIMTRAT
            End If
C:
            vnSequencial2 = vnSequencial2 + 1
            '25/01/2003 - altera o "fase":
            msgRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/5", vnSequencial2 * var)
            dsethea.MoveNext()
        End While

        msgRet = fGrvDirfCol(1, 2)
        If msgRet = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
' Pass 3 reads BENEF_EXT_HEADER rows of behTipoPessoa 1 for the company or unified list.
D: ''''''''beneficiários externos 04/08/2000 (1.dp)

        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            vRetorno = VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For i = 1 To vRetorno
                If i = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                End If
            Next
            Sql = Sql & ")"
        End If
        ' The year filter comes from the typed reference year, not from dtInicio and DtFinal as in
        ' passes 1 and 2.
        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 1"

        vnQtdLin = 0
        Msg = "SELECT Count(*) AS C" & Sql
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Msg, , 0)
        If Not dsethea.EOF Then
            vnQtdLin = 0 & dsethea.Fields("c").Value
        End If

        If vnQtdLin = 0 Then
            GoTo F
        End If

        var = 100 / vnQtdLin
        vnSequencial2 = 0
        Msg = "SELECT * "
        Msg = Msg & Sql
        Msg = Msg & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        Msg = Msg & " behCodBenefExt ASC"
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Msg, , 0)

        msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value = True Then 'filial
            filialAtu = dsethea!behNroFilial
        Else
            filialAtu = vtRegRec(dsethea!behNroFilial)
        End If
        filialAnt = filialAtu
        codRetAnt = dsethea!behCodRetencao
        codPesAnt = dsethea!behCodBenefExt
        nomeAnt = dsethea!behNomeBenef
        ' Beneficiaries have no external registration number here, so matrExtAnt takes the
        ' beneficiary code.
        matrExtAnt = codPesAnt
        If IsDBNull(dsethea!behCPF) _
        OrElse Trim(dsethea!behCPF) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea!behCPF
        End If
        identifAtu = identifAnt
        For i = 1 To 14 'inicialização do vetor... para TODAS filiais
            For nSeq2 = 1 To 20
                vtDirfGlo(i, nSeq2) = 0
            Next
        Next
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0
        While dsethea.EOF = False
            If IsDBNull(dsethea!behCPF) _
            OrElse Trim(dsethea!behCPF) = "" Then
                msgRet = fGravaOccor(2)
                If msgRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FIMTRAT
                End If
                GoTo E
            End If
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea!behNroFilial) = "N" Then
                    GoTo E
                End If
            End If
            ' The detail is grouped and ordered by bedMesRef as well as subgroup, so each
            ' beneficiary's values arrive one month at a time.
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql = Sql & " WHERE grrCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "' AND grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND bedCodEmpresa = '" & Replace(dsethea!behCodEmpresa & "", "'", "''") & "'"
            Sql = Sql & " AND bedAnoRef = " & dsethea!behAnoRef
            Sql = Sql & " AND bedNroFilial = " & dsethea!behNroFilial
            Sql = Sql & " AND bedCodRetencao = '" & Replace(dsethea!behCodRetencao & "", "'", "''") & "'"
            Sql = Sql & " AND bedCodBenefExt = " & dsethea!behCodBenefExt
            Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
            Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
            dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            For i = 1 To 13
                For nSeq2 = 1 To 20
                    vtDirf(i, nSeq2) = 0
                Next
            Next
            ganN = 0    'variavel ganho não tributável acumulado = zero R$
            nroPadrao = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0
            ' iMesBE tracks the month being collected; it starts at the first detail month, or 0
            ' when the beneficiary has no detail.
            If dsetdet.EOF = False Then
                iMesBE = dsetdet!bedMesRef
            Else
                iMesBE = 0
            End If
            While dsetdet.EOF = False
                ' When the month changes, fGrvDirfExt(0, 1) is called for the finished month
                ' before iMesBE moves on. vtDirf is not cleared between months, so earlier months
                ' of the same beneficiary stay in it until the next header row.
                If iMesBE <> dsetdet!bedMesRef Then
                    msgRet = fGrvDirfExt(0, 1)
                    If msgRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FIMTRAT
                    End If
                    iMesBE = dsetdet!bedMesRef
                End If
                ' nroPadrao holds the previous row's month, so ganN restarts at 0 on the first row
                ' of each month; it starts at 0, so the first row also resets ganN.
                If dsetdet!bedMesRef <> nroPadrao Then
                    ganN = 0
                End If
                i = dsetdet!bedMesRef
                nroPadrao = i
                valor = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet!VLR)
                ' Subgroups 102 and 103 fall to the last branch, where their first digit 1 stores
                ' nothing.
                If dsetdet!grrCodSubGrupo = 101 Then
                    ganN = valor
                ElseIf dsetdet!grrCodSubGrupo = 104 Then
                    RendSal = (If(valor > 0, valor, 0))
                ElseIf dsetdet!grrCodSubGrupo = 105 Then
                    RendFer = (If(valor > 0, valor, 0))
                ElseIf dsetdet!grrCodSubGrupo = 106 Then
                    RendPL = (If(valor > 0, valor, 0))
                Else  'outros ganhos
                    nSeq2 = VBA.Right(VBLibrary.VB6Methods.Format6(dsetdet!grrCodSubGrupo, "000", 0, 0), 2)
                    vnSequencial6 = VBA.Left(VBLibrary.VB6Methods.Format6(dsetdet!grrCodSubGrupo, "000", 0, 0), 1)
                    If vnSequencial6 = 2 Then 'base
                        vtDirf(i, nSeq2) = valor
                    ElseIf vnSequencial6 = 3 Then 'impto
                        vtDirf(13, nSeq2) = valor
                    End If
                End If
                ' Column 4 is refreshed after every detail row. Since 101 sorts before 201, month
                ' 3 with a 101 value of 200 and a base of 1000 gets vtDirf(3, 4) = 200 only on the
                ' 201 row, once column 1 is positive.
                If nroPadrao <> 0 Then
                    i = nroPadrao
                    If vtDirf(i, 1) > 0 Then
                        vtDirf(i, 4) = ganN
                    End If
                    If vtDirf(13, 1) > 0 Then
                        vtDirf(13, 4) = ganN
                    End If
                End If


                dsetdet.MoveNext()
            End While

            ' The last month collected is passed here; fGrvDirfExt(1, 1) follows once after all
            ' header rows.
            msgRet = fGrvDirfExt(0, 1)
            If msgRet = -1 Then
                CR_sResetProgresso()
                GoTo FIMTRAT
            End If
E:
            vnSequencial2 = vnSequencial2 + 1
            '25/01/2003 - altera o "fase":
            msgRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/5", vnSequencial2 * var)
            dsethea.MoveNext()
            VBLibrary.VB6Methods.DoEvents6()
        End While
        msgRet = fGrvDirfExt(1, 1)
        If msgRet = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
' Pass 4 repeats pass 3 for behTipoPessoa 2, keyed by behCGC; a missing CGC is logged with
' fGravaOccor(2) as in pass 3.
F: ''''''''beneficiários externos 04/08/2000 (2.dp)

        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            vRetorno = VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For i = 1 To vRetorno
                If i = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                End If
            Next
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 2"

        vnQtdLin = 0
        Msg = "SELECT Count(*) AS C" & Sql
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Msg, , 0)
        If Not dsethea.EOF Then
            vnQtdLin = 0 & dsethea.Fields("c").Value
        End If

        If vnQtdLin = 0 Then
            GoTo H
        End If

        var = 100 / vnQtdLin
        vnSequencial2 = 0
        Msg = "SELECT * "
        Msg = Msg & Sql
        Msg = Msg & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        Msg = Msg & " behCodBenefExt ASC"
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Msg, , 0)

        msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value = True Then 'filial
            filialAtu = dsethea!behNroFilial
        Else
            filialAtu = vtRegRec(dsethea!behNroFilial)
        End If
        filialAnt = filialAtu
        codRetAnt = dsethea!behCodRetencao
        codPesAnt = dsethea!behCodBenefExt
        nomeAnt = dsethea!behNomeBenef
        matrExtAnt = codPesAnt
        If IsDBNull(dsethea!behCGC) _
        OrElse Trim(dsethea!behCGC) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea!behCGC
        End If
        identifAtu = identifAnt
        For i = 1 To 14 'inicialização do vetor... para TODAS filiais
            For nSeq2 = 1 To 20
                vtDirfGlo(i, nSeq2) = 0
            Next
        Next
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
        While dsethea.EOF = False
            If IsDBNull(dsethea!behCGC) _
            OrElse Trim(dsethea!behCGC) = "" Then
                msgRet = fGravaOccor(2)
                If msgRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FIMTRAT
                End If
                GoTo G
            End If
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea!behNroFilial) = "N" Then
                    GoTo G
                End If
            End If
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql = Sql & " WHERE grrCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "' AND grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND bedCodEmpresa = '" & Replace(dsethea!behCodEmpresa & "", "'", "''") & "'"
            Sql = Sql & " AND bedAnoRef = " & dsethea!behAnoRef
            Sql = Sql & " AND bedNroFilial = " & dsethea!behNroFilial
            Sql = Sql & " AND bedCodRetencao = '" & Replace(dsethea!behCodRetencao & "", "'", "''") & "'"
            Sql = Sql & " AND bedCodBenefExt = " & dsethea!behCodBenefExt
            Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
            Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
            dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            For i = 1 To 13
                For nSeq2 = 1 To 20
                    vtDirf(i, nSeq2) = 0
                Next
            Next

            ' Only base subgroups 201 and 203 are kept, by bedMesRef; there are no month-break
            ' calls, so one fGrvDirfExt(0, 2) call covers all months of the beneficiary.
            While dsetdet.EOF = False
                valor = CR77Lib.oLib.CR_fFormataValor(0 & dsetdet!VLR)
                i = dsetdet!bedMesRef
                nSeq2 = VBA.Right(VBLibrary.VB6Methods.Format6(dsetdet!grrCodSubGrupo, "000", 0, 0), 2)
                vnSequencial6 = VBA.Left(VBLibrary.VB6Methods.Format6(dsetdet!grrCodSubGrupo, "000", 0, 0), 1)
                If vnSequencial6 = 2 Then 'base
                    If nSeq2 = 1 Then 'rend/prev
                        vtDirf(i, nSeq2) = valor
                    ElseIf nSeq2 = 3 Then 'rend/prev
                        vtDirf(i, nSeq2) = valor
                    End If
                End If
                dsetdet.MoveNext()
                VBLibrary.VB6Methods.DoEvents6()
            End While

            msgRet = fGrvDirfExt(0, 2)
            If msgRet = -1 Then
                CR_sResetProgresso()
                GoTo FIMTRAT
            End If
G:
            vnSequencial2 = vnSequencial2 + 1
            '25/01/2003 - altera o "fase":
            msgRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/5", vnSequencial2 * var)
            dsethea.MoveNext()
        End While

        msgRet = fGrvDirfExt(1, 2)
        If msgRet = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
H:
        If Not dsethea Is Nothing Then
            dsethea = Nothing
        End If
        If Not dsetdet Is Nothing Then
            dsetdet = Nothing
        End If

        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'análise do registro do responsável legal
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        cgcResp = fPesqCgcCompl(filial_resp)
        ' fPesqCgcCompl returns the text -1 on failure; here and at each branch lookup below that
        ' ends the run.
        If Trim(cgcResp) = "-1" Then
            GoTo FIMTRAT
        End If

        'geração propriamente dita

        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Single mode restarts the record counters and vrNrSeq for each company; a global run
            ' keeps them, so the companies continue one sequence in the same file.
            vrRegDisq = 0
            nUnidade = 0
            vrNrSeq = 0
        End If
        ' vtDirf is cleared again so no value from the last collection pass remains when the
        ' records are written.
        For i = 1 To 13
            For nSeq2 = 1 To 20
                vtDirf(i, nSeq2) = 0
            Next
        Next

        vr_Tp2_Tot = 0

        ' catalogando os registros do arquivo 1
        vnSequencial8 = 0
        ' Each pass, in global mode too, reads only the records of the company being processed.
        oDrf.CodEmpresa = sCodEmp
        oDrf.TotalSet = True 'com estatisticas abertas
        ' With no oDrf records a message is shown and FIMARQ moves on to the next company, or in
        ' single mode straight to GERAFIM.
        vnSequencial8 = oDrf.CalcNroRegs()
        If vnSequencial8 = 0 Then
            msgRetE = oErr.CR_Msg(289, 16, "Crítica")
            GoTo FIMARQ
        End If

        var = 100 / vnSequencial8
        vnSequencial7 = 0

        oDrf.MontaSet()
        msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        JaLeuReg = 0
        ' The fifth pass is a GoTo loop: label 7 tests oDrf.Retorno, and while it is 0 label 2
        ' handles the current record, label 4 calls fGeraReg2 and label 6 advances with LeProximo.
        GoTo 7
2:      If JaLeuReg = 0 Then
            'trata o primeiro registro do arquivo de assentamentos
            JaLeuReg = 1
            ' First record: the branch and retention code become the break keys, the branch CGC
            ' and fPesqFil are looked up and fGeraReg1 is written, then control goes straight to
            ' the detail at label 4 with no break test.
            filial_ant = oDrf.NroFilial
            cdret_ant = oDrf.CodRetencao
            cgcDecl = fPesqCgcCompl(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
            If Trim(cgcDecl) = "-1" Then GoTo FIMTRAT
            filialCGCCompleto = cgcDecl
            msgRet = fPesqFil(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
            If msgRet = -1 Then
                CR_sResetProgresso()
                GoTo FIMTRAT
            End If
            msgRet = fGeraReg1()
            If msgRet = -1 Then
                CR_sResetProgresso()
                GoTo FIMTRAT
            End If
            GoTo 4
        Else
            ' A branch change closes the previous branch with fGeraReg3. In per-CGC mode the file
            ' is also finished with fGeraReg9, vrNrSeq restarts and FIMMUDA opens the next file
            ' before label 8; otherwise label 3 starts the new branch in the same file.
            If oDrf.NroFilial <> filial_ant Then
                'quebra de filial
                msgRet = fGeraReg3()
                If msgRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FIMTRAT
                End If
                If opTpProc(1).Value Then   'por CGC
                    msgRet = fGeraReg9()
                    If msgRet = -1 Then
                        'erro na montagem do registro
                        CR_sResetProgresso()
                        GoTo FIMTRAT
                    End If
                    vrNrSeq = 0
                    pilhaRetorno.Push(1)
                    GoTo FIMMUDA
                End If
                GoTo 3
            Else
                '-------------------------------------------------------------
                'verifica quebra por código de retenção
                '-------------------------------------------------------------
                If oDrf.CodRetencao <> cdret_ant Then
                    ' Within the same branch a new retention code only closes the previous group
                    ' with fGeraReg3 and takes the new code as key; no new fGeraReg1 is written.
                    msgRet = fGeraReg3()
                    If msgRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FIMTRAT
                    End If
                    cdret_ant = oDrf.CodRetencao
                End If
            End If
            GoTo 4
        End If
8:      If nUnidade = -1 Then
            ' Cancelled diskette swap: the last file was already finished with fGeraReg9 and
            ' closed, so the run jumps to the report.
            GoTo 10
        End If
3:      'nova filial
        ' Label 3 starts a branch: its number and retention code become the break keys, its full
        ' CGC is kept in filialCGCCompleto, fPesqFil runs and fGeraReg1 is written before control
        ' falls into the detail.
        filial_ant = oDrf.NroFilial
        cdret_ant = oDrf.CodRetencao
        cgcDecl = fPesqCgcCompl(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
        If Trim(cgcDecl) = "-1" Then GoTo FIMTRAT
        filialCGCCompleto = cgcDecl
        msgRet = fPesqFil(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
        If msgRet = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
        msgRet = fGeraReg1()
        If msgRet = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
4:      'mantem a filial antiga e gera o detalhamento
        msgRet = fGeraReg2()
        If msgRet = -1 Then
            'erro na montagem do registro
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
        ' For any destination but 0, once vrRegDisq exceeds 1900 the file is finished with
        ' fGeraReg9 and FIMMUDA opens the next one, returning to label 9. This method does not
        ' increase vrRegDisq; it only resets it.
        If opMgDest(0).Value <> True Then
            If (vrRegDisq > 1900) Then
                'GERAR NOVO ARQUIVO
                msgRet = fGeraReg9()
                If msgRet = -1 Then
                    'erro na montagem do registro
                    CR_sResetProgresso()
                    GoTo FIMTRAT
                End If
                pilhaRetorno.Push(2)
                GoTo FIMMUDA
            End If
        End If
        GoTo 6
9:      If nUnidade = -1 Then
            GoTo 10
        End If
6:
        'próximo movimento
        vnSequencial7 = vnSequencial7 + 1
        ' Fifth-pass progress uses the oDrf record count, so it reaches 100 on the last record.
        msgRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/5", vnSequencial7 * var)
        oDrf.LeProximo()
7:      If oDrf.Retorno = 0 Then
            GoTo 2
        Else
            ' No more oDrf records: the last retention group of the last branch is closed.
            msgRet = fGeraReg3()
            If msgRet = -1 Then
                CR_sResetProgresso()
                GoTo FIMTRAT
            End If
        End If
FIMARQ:
        ' Global mode loops back for the next company, so fGeraReg9 runs at GERAFIM once after the
        ' list is exhausted, unless per-CGC or size breaks have split the output.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            GoTo PROXEMP
        End If
GERAFIM:
        msgRet = fGeraReg9()
        If msgRet = -1 Then
            'erro na montagem do registro
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
10:
        ' After the progress reset, the occurrence report is printed when lgOcorr is 1, and
        ' control then falls through into FIMTRAT. Global runs select every company; single runs
        ' filter DIRF_OCORR by sCodEmp.
        CR_sResetProgresso()
        Me.Refresh()
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, _
                    CR77Lib.CR_oRegConexao.UserID, _
                    CR77Lib.CR_oRegConexao.UserPWD)
            'Critérios de seleção
            If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = " & _
                              "'" & sCodEmp & "'"
            End If
            'passagem de parametros para formulas do crystal
            Report1.SetFormula("NomEmpr= '" & _
                Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrocdf", False, 0)
            ' Action(1) starts the report; a result other than True shows the report's error code
            ' and message.
            If Report1.Action(1) <> True Then
                'Chamada de impressao
                msgRet = oErr.CR_ExibeErros(Report1.CodErro, _
                                            Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If
' Common exit for success and failure; the file is closed only while JaAcessou says it is open, so
' a file FIMMUDA closed without reopening is not closed twice.
FIMTRAT:
        CR_sResetProgresso()
        Me.Refresh()

        If JaAcessou = -1 Then
            VBLibrary.VB6FileMethods.FileClose6(ArqMagto)
        End If
        MousePointer = 0
        Exit Sub
TratErro:
        ' 32755 comes from Cancel in the save dialog because CancelError is set; the run ends
        ' without a message.
        If Err.Number = 32755 Then
            MousePointer = 0
            Exit Sub
        End If
        ' Errors 71 and 76 after the first file stop the run; on the first file the file is closed
        ' and Resume INICIO asks for another path.
        If y1 > 1 Then
            If Err.Number = 71 Then
                VBLibrary.VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo FIMTRAT
            ElseIf Err.Number = 76 Then
                VBLibrary.VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo FIMTRAT
            End If
        Else
            If Err.Number = 71 Then
                VBLibrary.VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                If JaAcessou = -1 Then
                    VBLibrary.VB6FileMethods.FileClose6(ArqMagto)
                End If
                Resume INICIO
            ElseIf Err.Number = 76 Then
                VBLibrary.VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                If JaAcessou = -1 Then
                    VBLibrary.VB6FileMethods.FileClose6(ArqMagto)
                End If
                Resume INICIO
            End If
        End If
        ' Other errors go to CR_TrataErros: 4 retries the failing statement, 5 continues after it,
        ' and any other value ends through FIMTRAT.
        msgRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF")
        Select Case msgRet
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume FIMTRAT

' File switch reached by GoTo after a value is pushed on pilhaRetorno. It closes the current file,
' asks for a new diskette under destination 2 (Cancel sets nUnidade to -1 and skips opening),
' opens the next file and returns through the popped value.
FIMMUDA:
        If JaAcessou = -1 Then
            VBLibrary.VB6FileMethods.FileClose6(ArqMagto)
        End If
        JaAcessou = 0
        'SACO DISQUETE
        If opMgDest(2).Value = True Then
            msgRet = VBLibrary.VB6Methods.MsgBox6("Coloque outro disquete na unidade!", _
                    MsgBoxStyle.OkCancel, "Troca de Disquete")
            If msgRet = MsgBoxResult.Cancel Then
                nUnidade = -1
                GoTo 18
            End If
            nUnidade = 0
        Else
            nUnidade = 0
        End If

        'alteração para atender novo padrão de geração de arqs eletrônicos MF
        y1 = y1 + 1
        ' Numbered files replace the last three characters with the new y1, so 'DIRF.001' becomes
        ' 'DIRF.002' on the first switch; under other options the same path is opened again.
        If opMgDest(1).Value = True Or opTpProc(1).Value Then
            Arquivo = Mid(Arquivo, 1, VBLibrary.VB6Methods.Len6(Arquivo) - 3)
            Arquivo = Arquivo & VBLibrary.VB6Methods.Format6(y1, "000", 0, 0)
        End If
        ArqMagto = VBLibrary.VB6FileMethods.FreeFile6(0)
        VBLibrary.VB6FileMethods.FileOpen6(ArqMagto, Arquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        JaAcessou = -1
        ' vrRegDisq restarts so the 1900 limit applies to each file separately.
        vrRegDisq = 0

18:
        ' An empty stack raises error 3 and goes to TratErro; otherwise 1 resumes at label 8 and 2
        ' at label 9.
        If pilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case pilhaRetorno.Pop
            Case 1
                GoTo 8
            Case 2
                GoTo 9
        End Select

    End Sub

End Class
