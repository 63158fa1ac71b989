' Generates the DIRF text file for the current company, or for every company in the user's
' restriction list when chkGlobal is checked, and then prints an occurrence report. The handler
' first checks the form, asks for the output path and opens the file. For each company it runs
' four reading phases: payroll headers of individuals, then of legal entities, then external
' beneficiaries of each kind. Each phase sums rubric values per subgroup into the vtDirf grid and
' passes them to fGrvDirfCol or fGrvDirfExt. It then walks oDrf and oDrfRRA to write the
' declaration records, and can add health-plan records. Helpers share state through variables
' declared outside this method, and labels drive the flow: L22 is the single exit that closes the
' file, L24 handles errors, and L27/L28 with pilhaRetorno start a new output file and jump back to
' the caller.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VBRUN.CheckBoxConstants
Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Dirf2015RRA
    Inherits VBLibrary.VB6Form

    Private Sub cmdGera_Click() Handles cmdGera.Click

        ' RetCodigo holds return codes from messages and helpers, and it is also the loop counter
        ' of every WHERE builder over tbEmpUnif. No value from it is expected to survive across
        ' those uses.
        Dim RetCodigo As Short

        Dim Caminho As String
        Dim vlConteudo As Double

        Dim iMesRef As Short
        Dim iPos As Short
        Dim vrDepIRRF As Double
        Dim vrDepIRRFFer As Double

        Dim GrupoRRA As String

        Dim tCodCPF As String

        Dim N_Arq As Short
        Dim N_Disc As Short
        Dim vr_CliProc As Short
        Dim vrCliProc As Short
        ' Return stack for the L27 file-change block. Each GoTo L27 pushes 1 (come back to L9) or
        ' 2 (come back to L14), and L28 pops that value to jump back.
        Dim pilhaRetorno As New Stack(Of Integer)

        Dim iResp As Short

        Dim vrCPF1 As String
        Dim vrDtNasc As Object

        Dim Nome As String

        Dim iGrupRub As Short
        Dim iMesAnt As Short
        Dim Unid_Disk As String
        Dim Ln_Proc As Short
        Dim tam As Integer
        Dim vrincrem As Single
        Dim vrReg As Integer
        Dim iPrimeiro As Short
        Dim vrIniExpr As Short
        Dim vrPos1 As Short
        Dim cnpjPrestAnt As String
        Dim cpfTitularAnt As String
        Dim x_record As Short
        Dim iIdade As Short
        Dim Flag As Boolean

        ' Every runtime error from here on goes to L24, which may retry the path dialog, stop at
        ' L22, or pass the error to oErr.CR_TrataErros.
        On Error GoTo L24
        Dim vSql As String

        ' Ln_Proc is a stage marker that is raised step by step through phase 1 and shown as
        ' "Ln.:" in the error text at L25. It stops changing after stage 27, so an error in any
        ' later phase reports the last value it reached.
        Ln_Proc = 0

        Dim regra_aux As String

        ' Val returns 0 for text that does not start with a number, so an empty or non-numeric
        ' year fails the lower bound and is rejected like a year before 2010.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            RetCodigo = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' With the second group option the group name must be filled in. With the first option
        ' vrCodGrupo is fixed at 7, and that value picks the rubric grouping used by every
        ' subgroup sum and subgroup lookup below.
        If opGrupo(1).Value = True Then
            If VB.Trim(txDenomGrupo.Text) = "" Then
                RetCodigo = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If
        If opGrupo(0).Value = True Then vrCodGrupo = 7

        If VB.Trim(txNomeResp.Text) = "" Then
            RetCodigo = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 3
            txNomeResp.SetFocus()
            Exit Sub
        End If


        ' A CPF of any length other than 11, or one whose check digits fail CR_fCalcDgCPF, does
        ' not block generation outright. The user is asked, and only an answer of 6 (the Visual
        ' Basic Yes result) lets processing go on.
        tCodCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        If Len6(tCodCPF) = 11 Then
            If oLib.CR_fCalcDgCPF(tCodCPF) = False Then
                iResp = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
                If iResp <> 6 Then
                    SSTab1.Tab = 3
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            iResp = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
            If iResp <> 6 Then
                SSTab1.Tab = 3
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        ' The phone must hold a hyphen with digits on both sides. For "11-55551234", iPos is 3,
        ' the area code becomes "11" and the number becomes "55551234". Mid with length Len6
        ' simply takes the rest of the text.
        iPos = InStr(txTel.Text, "-")
        If iPos = 0 Then
            RetCodigo = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        ' When the hyphen is the first character, iPos - 1 is 0, Mid returns an empty string, and
        ' IsNumeric6 of that empty part fails, so a missing area code is rejected here.
        If IsNumeric6(Mid(txTel.Text, 1, iPos - 1)) = False Then
            RetCodigo = oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        If IsNumeric6(Mid(txTel.Text, iPos + 1, Len6(txTel.Text))) = False Then
            RetCodigo = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        dddTelefResp = Mid(txTel.Text, 1, iPos - 1)
        nroTelefResp = Mid(txTel.Text, iPos + 1, Len6(txTel.Text))

        ' The extension is optional, but when given it must be numeric as a whole after trimming.
        If VB.Trim(txRamalResp.Text) <> "" Then
            If IsNumeric6(VB.Trim(txRamalResp.Text)) = False Then
                RetCodigo = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 3
                txRamalResp.SetFocus()
                Exit Sub
            End If
        End If

        ' The fax follows the same hyphen rule as the phone, but only the part after the hyphen is
        ' kept in nrofaxResp. An empty fax clears that value instead of being rejected.
        If VB.Trim(txFax.Text) = "" Then
            nrofaxResp = ""
        Else
            iPos = InStr(txFax.Text, "-")
            If iPos = 0 OrElse IsNumeric6(Mid(txFax.Text, 1, iPos - 1)) = False Then
                RetCodigo = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If IsNumeric6(Mid(txFax.Text, iPos + 1, Len6(txFax.Text))) = False Then
                RetCodigo = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            nrofaxResp = Mid(txFax.Text, iPos + 1, Len6(txFax.Text))
        End If

        ' An event date is required for every declaration situation except the first option.
        If opSitDecl(0).Value = False Then
            If IsDate6(txeDataEvento.FormattedText) = False Then
                RetCodigo = oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The second CPF field follows the same rule as the first one: it is always checked, and
        ' the user can still confirm an invalid value.
        tCodCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If Len6(tCodCPF) = 11 Then
            If oLib.CR_fCalcDgCPF(tCodCPF) = False Then
                iResp = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
                If iResp <> 6 Then
                    SSTab1.Tab = 4
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            iResp = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
            If iResp <> 6 Then
                SSTab1.Tab = 4
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If


        ' Both value fields must be numeric before anything is written. None of these checks opens
        ' the file, so an early Exit Sub here leaves nothing to clean up.
        If IsNumeric6(txVal.Text) = False Then
            RetCodigo = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If
        If IsNumeric6(txValAnualMinimo.Text) = False Then
            RetCodigo = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If
        ' The record-count field is only used by the monitoring message boxes of the health-plan
        ' phase. Non-numeric text is replaced by 0 there so that the later "> 0" comparisons
        ' convert cleanly under Option Strict Off.
        If IsNumeric6(txNRegistros.Text) = False Then
            txNRegistros.Text = 0
        End If

        Ln_Proc = 1

        ' When the abono option is ticked the user must confirm it. Any answer other than Yes
        ' returns to the tab holding that option without generating anything.
        If chkTratamAbono.Value = vbChecked Then
            regra_aux = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            regra_aux = regra_aux & " limites e exigências estabelecidos para declaração na DIRF."
            regra_aux = regra_aux & " Você confirma a escolha?"
            If MsgBox6(regra_aux, MsgBoxStyle.YesNo, "Abono Pecuniário") <> MsgBoxResult.Yes Then
                SSTab1.Tab = 1
                Exit Sub
            End If
        End If

        SSTab1.Tab = 0

        ' Generation stops unless subgroup 508 has a name in the chosen group. This only checks
        ' that the subgroup exists, not whether rubrics are linked to it.
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)
        If VB.Trim(sDenomOutrRend) = "" Then
            MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", MsgBoxStyle.Critical, "Geração DIRF")
            Exit Sub
        End If


        ' The name of subgroup 108 is kept in sExSG108. Later, a blank name turns off the fallback
        ' that computes the vacation dependent deduction from the dependent count.
        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)

        ' The restriction string gets a trailing comma so that the parser at L3 finds a comma
        ' after the last company code too.
        If chkGlobal.Value = vbChecked Then
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crRestricaoEmpresa)
            sListaEmp = sListaEmp & ","
        End If

        Ln_Proc = 2
' Target of Resume L2. When the first file cannot be opened because of a drive or path error, the
' handler sends the user back here to choose the path again.
L2:
        N_Arq = 0

        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = ""
        ' With CancelError set, pressing Cancel raises an error instead of returning an empty
        ' name. The handler at L24 recognises it and leaves quietly.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2
        DoEvents6()
        Me.Refresh()

        Caminho = oCmDialog.FileName
        Unid_Disk = VB.Left(Caminho, 1)
        ' The first letter of the path is taken as the drive. The first two destination options
        ' refuse drives A and B, while the third accepts only those drives. Under the third
        ' option, an empty path fails this check before it reaches the test below.
        If opMgDest(0).Value = True Or opMgDest(1).Value = True Then
            If Unid_Disk = "A" Or Unid_Disk = "B" Then
                RetCodigo = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If
        If opMgDest(2).Value = True Then
            If Unid_Disk <> "A" And Unid_Disk <> "B" Then
                RetCodigo = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        Ln_Proc = 3

        ' An empty path that survived the drive test ends the run silently.
        If Caminho = "" Then Exit Sub
        ' For split output the first file gets the suffix ".001". For example "C:\DIRF.TXT"
        ' becomes "C:\DIRF.TXT.001", and L27 later replaces the last three characters with the
        ' next file number.
        If opMgDest(1).Value = True Or opTpProc(1).Value = True Then
            Caminho = Caminho & ".001"
        End If

        ' N_Disc counts output files and tells the error handler whether the failure happened on
        ' the first file. N_Arq = -1 marks the file as open, so L22 and L27 close it only when
        ' that flag is set.
        N_Disc = 1
        ArqMagto = FreeFile6()
        FileOpen6(ArqMagto, Caminho, OpenMode.Output, , , 1000)
        N_Arq = -1

        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        Ln_Proc = 4

        ' fCargaDedDep runs once, before any company is processed. A return of -1 from it, or from
        ' fMontaProcUnif, jumps to L22, which closes the file just opened.
        vr_CliProc = fCargaDedDep()
        If vr_CliProc = -1 Then GoTo L22

        Ln_Proc = 5

        ' fMontaProcUnif is called only when unified processing is ticked, and every WHERE builder
        ' below reads tbEmpUnif only under the same condition.
        If chkProcUnif.Value = vbChecked Then
            vr_CliProc = fMontaProcUnif()
            If vr_CliProc = -1 Then GoTo L22
        End If

        Ln_Proc = 6

        ' In all-companies mode, the earlier rows of the three declaration objects are deleted
        ' once for everyone before the company loop. In single-company mode the deletion happens
        ' per company at stage 10.
        If chkGlobal.Value = vbChecked Then
            Dim tpDirf As oDirfOcorrencia = oDrfOcor
            tpDirf.ExcluiGeral()
            tpDirf = Nothing
            Dim tpDirf2015 As oDirf2011 = oDrf
            tpDirf2015.ExcluiGeral()
            tpDirf2015 = Nothing
            Dim tp2015OcorrRRA As o77DirfRRA = oDrfRRA
            tp2015OcorrRRA.ExcluiGeral()
            tp2015OcorrRRA = Nothing
        End If

        ' These counters are reset only once here. In all-companies mode, vrRegDisq, vrCliProc and
        ' vrNrSeq carry over from company to company, so the file-size split at stage L13 counts
        ' across companies. lgOcorr likewise carries over until the report check at the end.
        iIndEmp = 0
        iNrEmpProc = 0

        lgOcorr = 0
        vrRegDisq = 0
        vrCliProc = 0
        vrNrSeq = 0

        Ln_Proc = 7
' Start of the per-company pass. L18 jumps back here for the next company when chkGlobal is
' checked; otherwise the body runs once for HSIS.CodEmpresa.
L3:

        If chkGlobal.Value = vbChecked Then
            iIndEmp = iIndEmp + 1
            ' iIndEmp is left on the last comma found. For "001,002,": the first pass takes
            ' position 1, finds the comma at 4 and reads "001". The next pass starts at 5, finds
            ' the comma at 8 and reads "002". The third pass starts at 9, finds no comma, and goes
            ' to L19.
            iPos = InStr(iIndEmp, sListaEmp, ",")
            If iPos = 0 Then GoTo L19
            sCodEmp = Mid(sListaEmp, iIndEmp, iPos - iIndEmp)
            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = iPos
        Else
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = HSIS.CodEmpresa
        End If

        Ln_Proc = 8
        RetCodigo = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        ' Both company and branch parameter lookups must succeed before anything is deleted or
        ' read for this company. A -1 from either one clears the progress bar and stops the whole
        ' run.
        vr_CliProc = fPesqPrDirfEmp()
        If vr_CliProc = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If

        Ln_Proc = 9
        vr_CliProc = fPesqPrDirfFil()
        If vr_CliProc = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If

        Ln_Proc = 10
        ' In single-company mode only this company's rows are deleted. lgOcorr is cleared so that
        ' the report at the end reflects this run only.
        If chkGlobal.Value = vbUnchecked Then
            Dim tpDirf As oDirfOcorrencia = oDrfOcor
            tpDirf.CodEmpresa = sCodEmp
            tpDirf.Exclui()
            tpDirf = Nothing
            Dim tpDirf2015 As oDirf2011 = oDrf
            tpDirf2015.CodEmpresa = sCodEmp
            tpDirf2015.Exclui(0)
            tpDirf2015 = Nothing
            Dim tp2015OcorrRRA As o77DirfRRA = oDrfRRA
            tp2015OcorrRRA.CodEmpresa = sCodEmp
            tp2015OcorrRRA.Exclui(0)
            tp2015OcorrRRA = Nothing

            lgOcorr = 0
        End If

        Ln_Proc = 11
        ' The shared FROM/WHERE text is built once and used twice: for the row count and for the
        ' data query. That guarantees both see the same set of payroll headers.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
        If chkProcUnif.Value = vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            ' For tbEmpUnif holding "A" and "B" at indexes 1 and 2, this produces " WHERE
            ' (fihCodEmpresa = 'A' OR fihCodEmpresa = 'B')". At least one entry at index 1 is
            ' needed; otherwise no WHERE is written and the AND clauses that follow leave the
            ' statement invalid.
            For RetCodigo = 1 To UBound6(tbEmpUnif)
                If RetCodigo = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                End If
            Next RetCodigo
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
        Sql = Sql & " AND tflCodEmpresa = '" & P_EmpTpFolha & "'"
        Sql = Sql & " AND tppCodRetencao is Not Null"
        Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfiCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        ' Only people whose contract started by DtFinal, whose retention type has a code and is of
        ' kind 1, and whose payment date falls between dtInicio and DtFinal are selected. Both
        ' dates are read here but not assigned in this method.
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 1"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        ' For the customization identified as CST0071, the listed secondary payroll types are left
        ' out. The same exclusion is repeated in the legal-entity and health-plan queries.
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        tam = 0
        vSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(vSql)

        Ln_Proc = 12

        If Not (dsethea.EOF) Then
            ' Concatenating "0" in front of the count turns a Null count into "0", and a count
            ' such as 12 into "012", which still converts to 12.
            tam = 0 & dsethea.Fields("c").Value
        End If

        ' With no rows this phase is skipped entirely, including the closing fGrvDirfCol(1, 1)
        ' call after the loop.
        If tam = 0 Then GoTo L5

        Ln_Proc = 13

        ' Progress is reported as a percentage. With 400 headers each row adds 0.25, so after 200
        ' rows the bar shows 50.
        vrincrem = 100 / tam
        vrReg = 0

        vSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        vSql = vSql & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        vSql = vSql & " PESSOA_FISICA.pfiCPFNumeroDigito"
        vSql = vSql & Sql
        ' The ordering keeps all headers of one company, retention code and CPF together, and each
        ' person's headers follow in payment-date order.
        vSql = vSql & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        vSql = vSql & " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(vSql)

        Ln_Proc = 14
        RetCodigo = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        Ln_Proc = 15
        ' With the first option, the branch number of the header is used as it is. Otherwise it is
        ' mapped through vtRegRec, which is indexed by branch number.
        If opRegRec(0).Value = True Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If

        Ln_Proc = 16

        ' Because tam is above zero, the query returns at least one row, so the first row is read
        ' without an EOF test to seed the "previous" values (branch, retention code, person, name,
        ' external number, identifier).
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then
            identifAnt = ""
        Else
            If VB.Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If
        End If

        identifAtu = identifAnt

        ' vtDirfGlo is cleared once per phase, so nothing from the previous phase or company leaks
        ' into this one.
        For iMesRef = 1 To 14
            For iPos = 1 To 120
                vtDirfGlo(iMesRef, iPos) = 0
            Next iPos
        Next iMesRef

        ' The ten RRA slots, indexed by the last two digits of subgroups 800 to 809, are emptied
        ' before the first header.
        For iPos = 0 To 9
            vtDirfRRA(iPos).CodRetencao = ""
            vtDirfRRA(iPos).DeclPagador = ""
            vtDirfRRA(iPos).IdTpAdv = ""
            vtDirfRRA(iPos).InscrAdv = ""
            vtDirfRRA(iPos).NomeAdv = ""
            vtDirfRRA(iPos).NroProcesso = ""
            vtDirfRRA(iPos).Natureza = ""
        Next iPos

        For iMesRef = 1 To 12
            vtDedINSS(1, iMesRef) = 0
            vtDedINSS(2, iMesRef) = 0
        Next iMesRef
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

        Ln_Proc = 17
        Do While dsethea.EOF = False

            ' A person without a CPF is handed to fGravaOccor(1) and skipped. The row still counts
            ' toward progress at L4.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse VB.Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                vr_CliProc = fGravaOccor(1)
                If vr_CliProc = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                GoTo L4
            End If

            Ln_Proc = 18

            ' When the fourth branch-situation option is chosen, headers of branches marked "N" in
            ' vtSitEst are skipped.
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then GoTo L4
            End If

            Ln_Proc = 19

            ' The values of one header are summed per subgroup, each value multiplied by the
            ' grouping factor and divided by its divisor. For database class 4 the value is cast
            ' to double first. The detail rows are matched to the header on person, competence,
            ' payroll type, secondary type, validity start and payroll character.
            Sql = "SELECT grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
            Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
            Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
            Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
            Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
            Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY grrCodSubGrupo"
            Sql = Sql & " ORDER BY grrCodSubGrupo ASC"

            dsetdet = HSIS.BDConexao.Execute(Sql)

            ' vtDirf holds one header's values: rows 1 to 12 by payment month, row 13 for the
            ' values that go to row 13, and columns 1 to 120 for subgroup positions. It is cleared
            ' for every header, together with the deduction and income totals.
            For iMesRef = 1 To 13
                For iPos = 1 To 120
                    vtDirf(iMesRef, iPos) = 0
                Next iPos
            Next iMesRef
            vrDepIRRF = 0
            vrDepIRRFFer = 0
            DedTotINSS = 0
            DedParcINSS = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0

            Ln_Proc = 20
            Do While dsetdet.EOF = False
                ' Prefixing "0" turns a Null sum into "0" before formatting, so a subgroup with
                ' only Null values yields 0.
                vlConteudo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    vrDepIRRF = vlConteudo
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                    DedTotINSS = vlConteudo
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                    DedParcINSS = vlConteudo
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    ' Negative amounts in subgroups 104, 105 and 106 are stored as 0, so the
                    ' income totals are never below zero.
                    RendSal = If(vlConteudo > 0, vlConteudo, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(vlConteudo > 0, vlConteudo, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    ' From reference year 2013 onward, subgroup 106 is always taken as 0.
                    If Val(txeAnoRef.Text) < 2013 Then
                        RendPL = If(vlConteudo > 0, vlConteudo, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                    vrDepIRRFFer = vlConteudo
                Else
                    ' Any other subgroup is split into a leading digit (the group) and a two-digit
                    ' position. For example, 412 gives group 4 and position 12 and is stored in
                    ' column 42 of the payment month. 205 goes to column 5; 312 goes to row 13,
                    ' column 12; 512 goes to column 32; 803 goes to column 53. Other leading
                    ' digits are not stored.
                    iMesRef = Month(dsethea.Fields("fihDataPagto").Value)
                    iPos = VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                    iGrupRub = VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)
                    If iGrupRub = 2 Then
                        vtDirf(iMesRef, iPos) = vlConteudo
                    ElseIf iGrupRub = 3 Then
                        vtDirf(13, iPos) = vlConteudo
                    ElseIf iGrupRub = 4 Then
                        vtDirf(iMesRef, iPos + 30) = vlConteudo
                    ElseIf iGrupRub = 5 Then
                        vtDirf(iMesRef, iPos + 20) = vlConteudo
                    ElseIf iGrupRub = 8 Then
                        vtDirf(iMesRef, iPos + 50) = vlConteudo
                        If iPos < 10 Then
                            ' Subgroups 800 to 809 also load RRA slot iPos from the grouping
                            ' expression. The expression is cut at six "#" marks into retention
                            ' code, payer declaration, process number, lawyer ID type,
                            ' registration and name, and the rest becomes Natureza. For
                            ' "A#B#C#D#E#F#G", slot iPos gets A to F and Natureza gets "G". With
                            ' fewer marks InStr returns 0, Mid gets a negative length, and an
                            ' error goes to L24.
                            GrupoRRA = oModObj.CR_f77GetExprGrupamento("000", vrCodGrupo, dsetdet.Fields("grrCodSubGrupo").Value)
                            vrIniExpr = 1
                            vrPos1 = InStr(vrIniExpr, GrupoRRA, "#")
                            vtDirfRRA(iPos).CodRetencao = Mid(GrupoRRA, vrIniExpr, vrPos1 - vrIniExpr)
                            vrIniExpr = vrPos1 + 1
                            vrPos1 = InStr(vrIniExpr, GrupoRRA, "#")
                            vtDirfRRA(iPos).DeclPagador = Mid(GrupoRRA, vrIniExpr, vrPos1 - vrIniExpr)
                            vrIniExpr = vrPos1 + 1
                            vrPos1 = InStr(vrIniExpr, GrupoRRA, "#")
                            vtDirfRRA(iPos).NroProcesso = Mid(GrupoRRA, vrIniExpr, vrPos1 - vrIniExpr)
                            vrIniExpr = vrPos1 + 1
                            vrPos1 = InStr(vrIniExpr, GrupoRRA, "#")
                            vtDirfRRA(iPos).IdTpAdv = Mid(GrupoRRA, vrIniExpr, vrPos1 - vrIniExpr)
                            vrIniExpr = vrPos1 + 1
                            vrPos1 = InStr(vrIniExpr, GrupoRRA, "#")
                            vtDirfRRA(iPos).InscrAdv = Mid(GrupoRRA, vrIniExpr, vrPos1 - vrIniExpr)
                            vrIniExpr = vrPos1 + 1
                            vrPos1 = InStr(vrIniExpr, GrupoRRA, "#")
                            vtDirfRRA(iPos).NomeAdv = Mid(GrupoRRA, vrIniExpr, vrPos1 - vrIniExpr)
                            vrIniExpr = vrPos1 + 1
                            vtDirfRRA(iPos).Natureza = Mid(GrupoRRA, vrIniExpr)
                        End If
                    End If
                End If

                Ln_Proc = 21
                dsetdet.MoveNext()
            Loop

            Ln_Proc = 22
            iMesRef = Month(dsethea.Fields("fihDataPagto").Value)
            Ln_Proc = 23
            ' For payroll type 4, columns 1, 2, 3, 5, 6 and 7 of the payment month are added to
            ' row 13 and cleared in the month, and the three income totals are zeroed. For
            ' example, 5000 in column 1 of month 12 becomes +5000 in row 13, column 1. Column 4 is
            ' not moved; it is set for row 13 below.
            If dsethea.Fields("tflTipoFolha").Value = 4 Then
                vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(iMesRef, 1)
                vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(iMesRef, 2)
                vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(iMesRef, 3)
                vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(iMesRef, 5)
                vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(iMesRef, 6)
                vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(iMesRef, 7)
                vtDirf(iMesRef, 1) = 0
                vtDirf(iMesRef, 2) = 0
                vtDirf(iMesRef, 3) = 0
                vtDirf(iMesRef, 5) = 0
                vtDirf(iMesRef, 6) = 0
                vtDirf(iMesRef, 7) = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
            End If

            Ln_Proc = 24
            ' When subgroup 101 gave nothing but the header has dependents, the deduction is the
            ' dependent count times vtDedDep for the payment month. For example, 2 dependents and
            ' a monthly value of 189.59 give 379.18. The vacation deduction uses the same formula,
            ' but only when subgroup 108 exists in the group.
            If vrDepIRRF = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                vrDepIRRF = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            If vrDepIRRFFer = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And VB.Trim(sExSG108) <> "" Then
                vrDepIRRFFer = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            Ln_Proc = 25
            ' The dependent deduction goes to column 4 only where column 1 is positive, for the
            ' month and for row 13 separately. The vacation deduction goes to column 34 only where
            ' column 31 (subgroup 401) is positive.
            If vtDirf(iMesRef, 1) > 0 Then
                vtDirf(iMesRef, 4) = vrDepIRRF
            End If
            If vtDirf(13, 1) > 0 Then
                vtDirf(13, 4) = vrDepIRRF
            End If
            If vtDirf(iMesRef, 31) > 0 Then
                vtDirf(iMesRef, 34) = vrDepIRRFFer
            End If

            Ln_Proc = 26
            ' Each kept header is passed with first argument 0 and second argument 1 (individuals
            ' phase). A -1 stops the run.
            RetCodigo = fGrvDirfCol(0, 1)
            If RetCodigo = -1 Then
                Call CR_sResetProgresso()
                GoTo L22
            End If
' Reached by every header, including those skipped for a missing CPF or a branch situation, so
' vrReg reaches tam and the bar ends at 100.
L4:
            vrReg = vrReg + 1
            RetCodigo = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/7", vrReg * vrincrem)

            Ln_Proc = 27
            dsethea.MoveNext()
        Loop

        ' After the last header the same function is called once with first argument 1. This
        ' happens only when the phase had rows, since tam = 0 jumps past it to L5.
        RetCodigo = fGrvDirfCol(1, 1)
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If
L5:

        ' Phase 2 repeats the flow for legal entities (kind 2), identified by the full CNPJ from
        ' PESSOA_JURIDICA. The payroll-type table is not joined here and there is no dependent or
        ' income handling.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
        If chkProcUnif.Value = vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For RetCodigo = 1 To UBound6(tbEmpUnif)
                If RetCodigo = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                End If
            Next RetCodigo
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND tppCodRetencao is Not Null"
        Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pjuCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 2"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        tam = 0
        vSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(vSql)
        If Not (dsethea.EOF) Then
            tam = 0 & dsethea.Fields("c").Value
        End If

        If tam = 0 Then
            GoTo L7
        End If

        vrincrem = 100 / tam

        vrReg = 0

        vSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        vSql = vSql & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        vSql = vSql & " PESSOA_JURIDICA.pjuCGCCompleto"
        vSql = vSql & Sql
        vSql = vSql & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        vSql = vSql & " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(vSql)

        RetCodigo = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value = True Then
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
            If VB.Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pjuCGCCompleto").Value
            End If
        End If

        identifAtu = identifAnt

        For iMesRef = 1 To 14
            For iPos = 1 To 120
                vtDirfGlo(iMesRef, iPos) = 0
            Next iPos
        Next iMesRef

        For iPos = 0 To 9
            vtDirfRRA(iPos).CodRetencao = ""
            vtDirfRRA(iPos).DeclPagador = ""
            vtDirfRRA(iPos).IdTpAdv = ""
            vtDirfRRA(iPos).InscrAdv = ""
            vtDirfRRA(iPos).NomeAdv = ""
            vtDirfRRA(iPos).NroProcesso = ""
        Next iPos

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While dsethea.EOF = False

            ' A legal entity without a CNPJ is handed to fGravaOccor(1) and skipped, as for people
            ' without a CPF.
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse VB.Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                vr_CliProc = fGravaOccor(1)
                If vr_CliProc = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                GoTo L6
            End If

            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then GoTo L6
            End If

            Sql = "SELECT grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
            Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
            Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
            Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
            Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
            Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY grrCodSubGrupo"
            Sql = Sql & " ORDER BY grrCodSubGrupo ASC"

            dsetdet = HSIS.BDConexao.Execute(Sql)

            For iMesRef = 1 To 13
                For iPos = 1 To 120
                    vtDirf(iMesRef, iPos) = 0
                Next iPos
            Next iMesRef

            Do While dsetdet.EOF = False
                vlConteudo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                iMesRef = Month(dsethea.Fields("fihDataPagto").Value)
                ' For legal entities, group 2 stores only positions 1 and 3. Groups 4 and 5 use
                ' the same column offsets as phase 1 (+30 and +20); groups 3 and 8 and subgroups
                ' 101 to 108 store nothing here.
                iPos = VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                iGrupRub = VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)
                If iGrupRub = 2 Then
                    If iPos = 1 Then vtDirf(iMesRef, iPos) = vlConteudo
                    If iPos = 3 Then vtDirf(iMesRef, iPos) = vlConteudo
                ElseIf iGrupRub = 4 Then
                    vtDirf(iMesRef, iPos + 30) = vlConteudo
                ElseIf iGrupRub = 5 Then
                    vtDirf(iMesRef, iPos + 20) = vlConteudo
                End If

                dsetdet.MoveNext()
            Loop

            ' Each header is written with second argument 2 (legal-entity phase), and the closing
            ' call after the loop also uses 2.
            RetCodigo = fGrvDirfCol(0, 2)
            If RetCodigo = -1 Then
                Call CR_sResetProgresso()
                GoTo L22
            End If
L6:
            vrReg = vrReg + 1
            RetCodigo = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/7", vrReg * vrincrem)
            dsethea.MoveNext()

        Loop

        RetCodigo = fGrvDirfCol(1, 2)
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If
L7:

        ' Phase 3 reads external beneficiaries of kind 1 for the reference year typed on the form,
        ' rather than by payment date as in phases 1 and 2.
        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For RetCodigo = 1 To UBound6(tbEmpUnif)
                If RetCodigo = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                End If
            Next RetCodigo
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 1"
        tam = 0
        vSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(vSql)
        If Not (dsethea.EOF) Then
            tam = 0 & dsethea.Fields("c").Value
        End If

        If tam = 0 Then
            GoTo L11
        End If

        vrincrem = 100 / tam

        vrReg = 0
        vSql = "SELECT * "
        vSql = vSql & Sql
        ' Sorting by branch, retention code and CPF keeps each beneficiary's headers together in
        ' the same grouping used for payroll rows.
        vSql = vSql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        vSql = vSql & " behCodBenefExt ASC"
        dsethea = HSIS.BDConexao.Execute(vSql)

        RetCodigo = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value = True Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If

        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        ' External beneficiaries have no external number, so the beneficiary code is used in its
        ' place.
        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCPF").Value) Then
            identifAnt = ""
        Else
            If VB.Trim(dsethea.Fields("behCPF").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If
        End If

        identifAtu = identifAnt

        For iMesRef = 1 To 14
            For iPos = 1 To 120
                vtDirfGlo(iMesRef, iPos) = 0
            Next iPos
        Next iMesRef

        For iPos = 0 To 9
            vtDirfRRA(iPos).CodRetencao = ""
            vtDirfRRA(iPos).DeclPagador = ""
            vtDirfRRA(iPos).IdTpAdv = ""
            vtDirfRRA(iPos).InscrAdv = ""
            vtDirfRRA(iPos).NomeAdv = ""
            vtDirfRRA(iPos).NroProcesso = ""
        Next iPos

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

        Do While dsethea.EOF = False

            ' Beneficiaries without a CPF are handed to fGravaOccor(2), the external counterpart
            ' of the call used for payroll rows, and skipped.
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse VB.Trim(dsethea.Fields("behCPF").Value) = "" Then
                vr_CliProc = fGravaOccor(2)
                If vr_CliProc = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                GoTo L8
            End If

            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then GoTo L8
            End If

            ' Details are grouped by reference month and subgroup. The month therefore comes from
            ' bedMesRef instead of a payment date, and each beneficiary may produce several
            ' months.
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
            Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
            Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
            Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
            Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
            Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
            Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"

            dsetdet = HSIS.BDConexao.Execute(Sql)

            For iMesRef = 1 To 13
                For iPos = 1 To 120
                    vtDirf(iMesRef, iPos) = 0
                Next iPos
            Next iMesRef
            vrDepIRRF = 0
            vrDepIRRFFer = 0
            iMesAnt = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0

            ' iMesBE tracks the month whose rows are currently in vtDirf. It starts at the first
            ' detail month, or 0 when the beneficiary has no details, in which case only the call
            ' after this loop runs.
            If dsetdet.EOF = False Then
                iMesBE = dsetdet.Fields("bedMesRef").Value
            Else
                iMesBE = 0
            End If

            Do While dsetdet.EOF = False
                ' When the month changes, the grid built so far is passed to fGrvDirfExt(0, 1)
                ' before the new month's rows are read. vtDirf is not cleared between months. For
                ' detail months 1, 1, 2 the function runs when the first month-2 row arrives, and
                ' again after the loop.
                If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                    RetCodigo = fGrvDirfExt(0, 1)
                    If RetCodigo = -1 Then
                        Call CR_sResetProgresso()
                        GoTo L22
                    End If
                    iMesBE = dsetdet.Fields("bedMesRef").Value
                End If
                ' The dependent deductions reset at each new month, so a month without subgroup
                ' 101 or 108 does not keep the value of the month before. External beneficiaries get no
                ' fallback from a dependent count.
                If dsetdet.Fields("bedMesRef").Value <> iMesAnt Then
                    vrDepIRRF = 0
                    vrDepIRRFFer = 0
                End If
                iMesRef = dsetdet.Fields("bedMesRef").Value
                iMesAnt = iMesRef
                vlConteudo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    vrDepIRRF = vlConteudo
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = If(vlConteudo > 0, vlConteudo, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(vlConteudo > 0, vlConteudo, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    If Val(txeAnoRef.Text) < 2013 Then
                        RendPL = If(vlConteudo > 0, vlConteudo, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                    vrDepIRRFFer = vlConteudo
                Else
                    ' Subgroups 102 and 103 are not tested in this phase, so they reach this
                    ' branch, where their leading digit 1 matches no case and they are dropped.
                    ' Group 8 is not handled for external beneficiaries either.
                    iPos = VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                    iGrupRub = VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)
                    If iGrupRub = 2 Then
                        vtDirf(iMesRef, iPos) = vlConteudo
                    ElseIf iGrupRub = 3 Then
                        vtDirf(13, iPos) = vlConteudo
                    ElseIf iGrupRub = 4 Then
                        vtDirf(iMesRef, iPos + 30) = vlConteudo
                    ElseIf iGrupRub = 5 Then
                        vtDirf(iMesRef, iPos + 20) = vlConteudo
                    End If
                End If
                ' The deduction columns are set again after every detail row, so they reflect the
                ' latest vrDepIRRF and vrDepIRRFFer of the current month, whatever order the
                ' subgroups arrive in.
                If iMesAnt <> 0 Then
                    iMesRef = iMesAnt
                    If vtDirf(iMesRef, 1) > 0 Then
                        vtDirf(iMesRef, 4) = vrDepIRRF
                    End If
                    If vtDirf(13, 1) > 0 Then
                        vtDirf(13, 4) = vrDepIRRF
                    End If
                    If vtDirf(iMesRef, 31) > 0 Then
                        vtDirf(iMesRef, 34) = vrDepIRRFFer
                    End If
                End If
                dsetdet.MoveNext()
            Loop

            ' This call writes the last month of the beneficiary. It runs even when the
            ' beneficiary had no detail rows.
            RetCodigo = fGrvDirfExt(0, 1)
            If RetCodigo = -1 Then
                Call CR_sResetProgresso()
                GoTo L22
            End If
L8:
            vrReg = vrReg + 1
            RetCodigo = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/7", vrReg * vrincrem)
            dsethea.MoveNext()
            DoEvents6()
        Loop

        ' After the last beneficiary, the closing call of this phase uses first argument 1, as in
        ' phases 1 and 2.
        RetCodigo = fGrvDirfExt(1, 1)
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If
L11:

        ' Phase 4 is the external-beneficiary flow for kind 2, keyed by behCGC, with no dependent
        ' or income handling and the month taken from bedMesRef.
        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For RetCodigo = 1 To UBound6(tbEmpUnif)
                If RetCodigo = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                End If
            Next RetCodigo
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 2"

        tam = 0

        vSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(vSql)
        If Not (dsethea.EOF) Then
            tam = 0 & dsethea.Fields("c").Value
        End If

        If tam = 0 Then
            GoTo L12
        End If

        vrincrem = 100 / tam

        vrReg = 0
        vSql = "SELECT * "
        vSql = vSql & Sql
        vSql = vSql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        vSql = vSql & " behCodBenefExt ASC"
        dsethea = HSIS.BDConexao.Execute(vSql)

        RetCodigo = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value = True Then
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
            If VB.Trim(dsethea.Fields("behCGC").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If
        End If

        identifAtu = identifAnt

        For iMesRef = 1 To 14
            For iPos = 1 To 120
                vtDirfGlo(iMesRef, iPos) = 0
            Next iPos
        Next iMesRef

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While dsethea.EOF = False

            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse VB.Trim(dsethea.Fields("behCGC").Value) = "" Then
                vr_CliProc = fGravaOccor(2)
                If vr_CliProc = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                GoTo L10
            End If

            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then GoTo L10
            End If

            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
            Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
            Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
            Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
            Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
            Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
            Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"

            dsetdet = HSIS.BDConexao.Execute(Sql)

            For iMesRef = 1 To 13
                For iPos = 1 To 120
                    vtDirf(iMesRef, iPos) = 0
                Next iPos
            Next iMesRef

            Do While dsetdet.EOF = False
                vlConteudo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                iMesRef = dsetdet.Fields("bedMesRef").Value
                iPos = VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                iGrupRub = VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)
                If iGrupRub = 2 Then
                    If iPos = 1 Then vtDirf(iMesRef, iPos) = vlConteudo
                    If iPos = 3 Then vtDirf(iMesRef, iPos) = vlConteudo
                ElseIf iGrupRub = 4 Then
                    vtDirf(iMesRef, iPos + 30) = vlConteudo
                ElseIf iGrupRub = 5 Then
                    vtDirf(iMesRef, iPos + 20) = vlConteudo
                End If
                dsetdet.MoveNext()
                DoEvents6()
            Loop

            ' Unlike phase 3, each beneficiary is written once after all its months are loaded,
            ' with second argument 2.
            RetCodigo = fGrvDirfExt(0, 2)
            If RetCodigo = -1 Then
                Call CR_sResetProgresso()
                GoTo L22
            End If
L10:
            vrReg = vrReg + 1
            RetCodigo = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/7", vrReg * vrincrem)
            dsethea.MoveNext()
        Loop

        RetCodigo = fGrvDirfExt(1, 2)
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If
L12:

        ' Both recordsets are released before the file records are written, and the phase 5 loop
        ' does not use them.
        If Not dsethea Is Nothing Then
            dsethea = Nothing

        End If
        If Not dsetdet Is Nothing Then
            dsetdet = Nothing
        End If

        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)

        ' fPesqCgcCompl returns the text "-1" on failure, so the trimmed result is compared with
        ' that text rather than a number.
        cgcResp = fPesqCgcCompl(filial_resp)
        If VB.Trim(cgcResp) = "-1" Then GoTo L22

        ' In single-company mode the record and sequence counters restart for each company. In
        ' all-companies mode they keep running from the reset at stage 6.
        If chkGlobal.Value = vbUnchecked Then
            vrRegDisq = 0
            vrCliProc = 0
            vrNrSeq = 0
        End If

        For iMesRef = 1 To 13
            For iPos = 1 To 120
                vtDirf(iMesRef, iPos) = 0
            Next iPos
        Next iMesRef

        ' The grid is cleared once more so the record writers below start from zeros.
        vr_Tp2_Tot = 0
        tam = 0

        ' Each pass, in all-companies mode too, reads only the declaration rows of the company
        ' being processed.
        oDrf.CodEmpresa = sCodEmp

        oDrf.TotalSet = True
        ' A company with nothing to declare gets message 289 and moves on through L18 to the next
        ' company, or to L19 to close the file.
        tam = oDrf.CalcNroRegs()
        If tam = 0 Then
            RetCodigo = oErr.CR_Msg(289, 16, "Crítica")
            GoTo L18
        End If

        vrincrem = 100 / tam

        vrReg = 0

        oDrf.MontaSet()
        RetCodigo = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)
        iPrimeiro = 0

        ' The declaration rows are written with a control break on branch and retention code. A
        ' new branch writes a closing record (fGeraReg3), a branch header (fGeraReg1) and a code
        ' record. A new retention code writes a closing record and a code record. Every row then
        ' writes an fGeraReg2 record.
        Do While oDrf.Retorno = 0
            ' The first row opens the first branch header without a closing record, then jumps to
            ' L13 to write its own record.
            If iPrimeiro = 0 Then
                iPrimeiro = 1
                filial_ant = oDrf.NroFilial
                cdret_ant = oDrf.CodRetencao
                cgcDecl = fPesqCgcCompl(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                If Trim(cgcDecl) = "-1" Then GoTo L22
                filialCGCCompleto = cgcDecl
                RetCodigo = fPesqFil(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                RetCodigo = fGeraReg1()
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                RetCodigo = fGeraRegCodReceita(oDrf.CodRetencao)
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                GoTo L13
            End If
            If oDrf.NroFilial <> filial_ant Then
                RetCodigo = fGeraReg3()
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                ' With the second processing option, every branch goes to its own file. The
                ' current file is ended, the sequence number restarts, and L27 opens the next file
                ' and returns to L9 to write the new branch's headers.
                If opTpProc(1).Value = True Then
                    RetCodigo = fGeraRegFimDirf()
                    If RetCodigo = -1 Then
                        Call CR_sResetProgresso()
                        GoTo L22
                    End If
                    vrNrSeq = 0
                    pilhaRetorno.Push(1)
                    GoTo L27
                End If
' Return point 1 of the file-change block. If the user cancelled the disk prompt, vrCliProc is -1
' and the run skips to L20, without writing the final closing record at L19.
L9:
                If vrCliProc = -1 Then GoTo L20
                filial_ant = oDrf.NroFilial
                cdret_ant = oDrf.CodRetencao
                cgcDecl = fPesqCgcCompl(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                If Trim(cgcDecl) = "-1" Then GoTo L22
                filialCGCCompleto = cgcDecl
                RetCodigo = fPesqFil(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                RetCodigo = fGeraReg1()
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                RetCodigo = fGeraRegCodReceita(oDrf.CodRetencao)
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
            ElseIf oDrf.CodRetencao <> cdret_ant Then
                RetCodigo = fGeraReg3()
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                RetCodigo = fGeraRegCodReceita(oDrf.CodRetencao)
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                cdret_ant = oDrf.CodRetencao
            End If
L13:
            RetCodigo = fGeraReg2()
            If RetCodigo = -1 Then
                Call CR_sResetProgresso()
                GoTo L22
            End If

            ' For any destination but the first, a file is ended once vrRegDisq passes 1900. L27
            ' opens the next file and returns to L14, so the row just written stays in the earlier
            ' file.
            If opMgDest(0).Value = False Then
                If vrRegDisq > 1900 Then
                    RetCodigo = fGeraRegFimDirf()
                    If RetCodigo = -1 Then
                        Call CR_sResetProgresso()
                        GoTo L22
                    End If
                    pilhaRetorno.Push(2)
                    GoTo L27
                End If
            End If
' Return point 2 of the file-change block, with the same cancel check as L9 before moving to the
' next row.
L14:
            If vrCliProc = -1 Then GoTo L20
            vrReg = vrReg + 1
            RetCodigo = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/7", vrReg * vrincrem)
            oDrf.LeProximo()
        Loop

        ' Closes the last branch or retention group, which the loop itself never closes.
        RetCodigo = fGeraReg3()
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If

        tam = 0
        ' The RRA rows follow, in groups by NrRRA. Each group opens with an fGeraRegIndPagRRA
        ' record and a code record, each row writes an fGeraReg2RRA record, and a closing
        ' fGeraReg3 ends the group. No file split is checked in this loop.
        oDrfRRA.CodEmpresa = sCodEmp

        oDrfRRA.TotalSet = True
        tam = oDrfRRA.CalcNroRegs()
        If tam = 0 Then GoTo L21

        vrincrem = 100 / tam

        vrReg = 0
        oDrfRRA.MontaSet()
        RetCodigo = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrfRRA.CodEmpresa, "", 0)
        Dim nrRRA As Short
        iPrimeiro = 0
        Do While oDrfRRA.Retorno = 0
            If iPrimeiro = 0 Then
                iPrimeiro = 1
                nrRRA = oDrfRRA.NrRRA
                RetCodigo = fGeraRegIndPagRRA()
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                RetCodigo = fGeraRegCodReceita(oDrfRRA.CodRetencao)
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
            Else
                If oDrfRRA.NrRRA <> nrRRA Then
                    RetCodigo = fGeraReg3()
                    If RetCodigo = -1 Then
                        Call CR_sResetProgresso()
                        GoTo L22
                    End If
                    RetCodigo = fGeraRegIndPagRRA()
                    If RetCodigo = -1 Then
                        Call CR_sResetProgresso()
                        GoTo L22
                    End If
                    RetCodigo = fGeraRegCodReceita(oDrfRRA.CodRetencao)
                    If RetCodigo = -1 Then
                        Call CR_sResetProgresso()
                        GoTo L22
                    End If
                    nrRRA = oDrfRRA.NrRRA
                End If
            End If
            RetCodigo = fGeraReg2RRA()
            If RetCodigo = -1 Then
                Call CR_sResetProgresso()
                GoTo L22
            End If
            vrReg = vrReg + 1
            RetCodigo = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/7", vrReg * vrincrem)
            oDrfRRA.LeProximo()
        Loop

        RetCodigo = fGeraReg3()
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If
' When the RRA set is empty, only its records are skipped, and the health-plan part still runs
' when ticked.
L21:

        If chkIdPlanoPrivAssistSaude.Value = vbUnchecked Then
            GoTo L18
        End If

        ' The health-plan phase sums plan values under retention code 0561 per provider CNPJ,
        ' provider, holder CPF, beneficiary CPF, birth date, person and dependent number. The
        ' payment date and contract start use the same period as the payroll phases.
        Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR"
        Sql = Sql & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
        If HSIS.CustomID = "CST0004" Then Sql = Sql & " RUBRICA,"

        ' Unless the general option is ticked, the DIRF table is joined so that only holders
        ' already declared under 0561 for this company are reported.
        If chkDeclPlanoSaudeGeral.Value = vbUnchecked Then
            Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
        Else
            Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
        End If

        If chkProcUnif.Value = vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For RetCodigo = 1 To UBound6(tbEmpUnif)
                If RetCodigo = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(RetCodigo) & "'"
                End If
            Next RetCodigo
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND tppCodRetencao ='0561'"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND fihCodPessoa = finCodPessoa"
        Sql = Sql & " AND fihDataCompet = finDataCompet"
        Sql = Sql & " AND fihTipoFolha = finTipoFolha"
        Sql = Sql & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
        Sql = Sql & " AND fihDtInicVigencia = finDtInicVigencia"
        Sql = Sql & " AND fihCaracFolha = finCaracFolha"
        Sql = Sql & " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql = Sql & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND finCodFornecedor = prsCodPrestador"
        ' Providers are read from this company when P_EmpPrest is anything but "000", and from
        ' company "000" otherwise.
        If P_EmpPrest <> "000" Then
            Sql = Sql & " AND prsCodEmpresa = '" & sCodEmp & "'"
        Else
            Sql = Sql & " AND prsCodEmpresa = '" & P_EmpPrest & "'"
        End If
        If chkDeclPlanoSaudeGeral.Value = vbUnchecked Then
            Sql = Sql & " AND drfCodEmpresa = '" & sCodEmp & "'"
            Sql = Sql & " AND finBenefCPFTitular = drfIdentificacao"
            Sql = Sql & " AND drfCodRetencao = '0561'"
        End If
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If
        ' For the customization identified as CST0004, only rubrics of type "D" are summed.
        If HSIS.CustomID = "CST0004" Then
            Sql = Sql & " AND finCodigoRubrica = rubCodigoRubrica"
            Sql = Sql & " AND rubTipo = 'D'"
        End If
        Sql = Sql & " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"
        Sql = Sql & " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"

        dsethea = HSIS.BDConexao.Execute(Sql)
        If dsethea.EOF Then GoTo L18


        RetCodigo = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        ' The rows are counted by walking the recordset, and the query then runs again to get back
        ' to the first row. The earlier EOF test makes tam at least 1, so the division cannot be
        ' by zero.
        tam = 0
        Do While dsethea.EOF = False
            tam = tam + 1
            dsethea.MoveNext()
        Loop

        vrincrem = 100 / tam
        vrReg = 0

        dsethea = HSIS.BDConexao.Execute(Sql)
        ' One payer record and one provider record for the first row are written before the loop,
        ' and cnpjPrestAnt and cpfTitularAnt are seeded from that first row.
        RetCodigo = fGeraRegIndPagPlanoPrivAssMed()
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If
        RetCodigo = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If
        cnpjPrestAnt = dsethea.Fields("prsCGCCompleto").Value
        cpfTitularAnt = dsethea.Fields("finBenefCPFTitular").Value

        ' vtRegBenef collects one holder and their dependents: slot 1 is the holder and slots from
        ' 2 on are dependents. Redimensioning to 1 leaves two blank slots with Valor 0.
        ReDim vtRegBenef(0)
        ReDim vtRegBenef(1)

        ' x_record below 2 means no dependent slot exists yet for the current holder.
        x_record = 0

        Do While dsethea.EOF = False
            ' Monitoring aid: once vrReg reaches a positive count typed in txNRegistros, every
            ' branch shows a numbered "Display" box with the person, holder CPF and provider. For
            ' example, with 50, boxes appear from the 50th record on.
            If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                MsgBox6("Display 1 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
            End If
            ' Rows of the same holder and provider are added into vtRegBenef. Any change of either
            ' one flushes the collected group first, in the else branch.
            If dsethea.Fields("finBenefCPFTitular").Value = cpfTitularAnt And dsethea.Fields("prsCGCCompleto").Value = cnpjPrestAnt Then
                ' A row whose beneficiary CPF equals the holder CPF adds to slot 1, using the
                ' holder's name and an empty relationship.
                If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then
                    If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                        MsgBox6("Display 2 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                    End If
                    ' dependente é o próprio beneficiário do plano
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                    vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(1).RelDepend = ""
                    vtRegBenef(1).Proc = 0
                ElseIf IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) = False Then
                    If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                        MsgBox6("Display 3 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                    End If
                    ' quando o beneficiario do plano é um dependente, obtem a idade do dependente
                    iIdade = DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal)
                    If Format6(DateAdd6("yyyy", iIdade, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd") > Format6(DtFinal, "yyyy/mm/dd") Then
                        iIdade = iIdade - 1
                    End If
                    If iIdade < 0 Then iIdade = 0
                    ' Dependents under 16 always get their own slot, even without a CPF. Older
                    ' dependents get one only when they have a CPF; otherwise their value goes to
                    ' the holder.
                    If iIdade < 16 Then
                        ' The first dependent of a holder takes slot 2 without a search. Later
                        ' rows search slots 2 and up for the same CPF, birth date and name, and
                        ' reuse the match or append a new slot. For example, A then B then A uses
                        ' slots 2, 3 and again 2, so A's values add up.
                        If x_record < 2 Then
                            x_record = 2
                            ReDim Preserve vtRegBenef(x_record)
                        Else
                            Flag = False
                            For iPos = 2 To UBound6(vtRegBenef)
                                vrCPF1 = "" & dsethea.Fields("finBenefCPF").Value
                                vrDtNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                If vrCPF1 = vtRegBenef(iPos).CPF And vrDtNasc = vtRegBenef(iPos).DataNasc And Nome = vtRegBenef(iPos).Nome Then
                                    x_record = iPos
                                    Flag = True
                                    Exit For
                                End If
                            Next iPos
                            If Flag = False Then
                                x_record = UBound6(vtRegBenef) + 1
                                ReDim Preserve vtRegBenef(x_record)
                            End If
                        End If
                        vtRegBenef(x_record).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(x_record).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(x_record).Valor = vtRegBenef(x_record).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(x_record).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(x_record).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(x_record).Proc = 0
                        ' grava titularidade no registro de pagamentos
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    ElseIf IsDBNull(dsethea.Fields("finBenefCPF").Value) = False AndAlso VB.Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                        If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                            MsgBox6("Display 4 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                        End If
                        If x_record < 2 Then
                            x_record = 2
                            ReDim Preserve vtRegBenef(x_record)
                        Else
                            Flag = False
                            For iPos = 2 To UBound6(vtRegBenef)
                                vrCPF1 = "" & dsethea.Fields("finBenefCPF").Value
                                vrDtNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                If vrCPF1 = vtRegBenef(iPos).CPF And vrDtNasc = vtRegBenef(iPos).DataNasc And Nome = vtRegBenef(iPos).Nome Then
                                    x_record = iPos
                                    Flag = True
                                    Exit For
                                End If
                            Next iPos
                            If Flag = False Then
                                x_record = UBound6(vtRegBenef) + 1
                                ReDim Preserve vtRegBenef(x_record)
                            End If
                        End If
                        vtRegBenef(x_record).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(x_record).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(x_record).Valor = vtRegBenef(x_record).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(x_record).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(x_record).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(x_record).Proc = 0
                        ' grava titularidade no registro de pagamentos
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    Else
                        If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                            MsgBox6("Display 5 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                        End If
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    End If
                ElseIf IsDBNull(dsethea.Fields("finBenefCPF").Value) = False AndAlso VB.Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                    If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                        MsgBox6("Display 6 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                    End If
                    If x_record < 2 Then
                        x_record = 2
                        ReDim Preserve vtRegBenef(x_record)
                    Else
                        Flag = False
                        For iPos = 2 To UBound6(vtRegBenef)
                            vrCPF1 = "" & dsethea.Fields("finBenefCPF").Value
                            vrDtNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            If vrCPF1 = vtRegBenef(iPos).CPF And vrDtNasc = vtRegBenef(iPos).DataNasc And Nome = vtRegBenef(iPos).Nome Then
                                x_record = iPos
                                Flag = True
                                Exit For
                            End If
                        Next iPos
                        If Flag = False Then
                            x_record = UBound6(vtRegBenef) + 1
                            ReDim Preserve vtRegBenef(x_record)
                        End If
                    End If
                    vtRegBenef(x_record).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(x_record).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(x_record).Valor = vtRegBenef(x_record).Valor + dsethea.Fields("VLR").Value
                    vtRegBenef(x_record).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(x_record).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(x_record).Proc = 0
                    ' grava titularidade no registro de pagamentos
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                Else
                    If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                        MsgBox6("Display 7 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                    End If
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                End If
            Else
                If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                    MsgBox6("Display 8 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                End If
                RetCodigo = fGeraRegBenefAssMed()
                If RetCodigo = -1 Then
                    Call CR_sResetProgresso()
                    GoTo L22
                End If
                cpfTitularAnt = dsethea.Fields("finBenefCPFTitular").Value
                If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                    MsgBox6("Display 9 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                End If
                If dsethea.Fields("prsCGCCompleto").Value <> cnpjPrestAnt Then
                    If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                        MsgBox6("Display 10 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                    End If
                    If txNRegistros.Text > 0 And vrReg >= txNRegistros.Text Then
                        MsgBox6("Display 11 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpfTitularAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cnpjPrestAnt, vbCritical, "Monitoramento")
                    End If
                    RetCodigo = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                    If RetCodigo = -1 Then
                        Call CR_sResetProgresso()
                        GoTo L22
                    End If
                    cnpjPrestAnt = dsethea.Fields("prsCGCCompleto").Value
                End If
                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)
                x_record = 0
                ' The same row is not advanced, so the next pass treats it as the first row of the
                ' new group and adds it to the freshly emptied vtRegBenef. vrReg is not
                ' incremented for the flushing pass.
                Continue Do
            End If
            vrReg = vrReg + 1
            RetCodigo = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 7/7 Reg.: " & vrReg, vrReg * vrincrem)
            dsethea.MoveNext()
        Loop
        ' The last group is written after the loop, as no later row triggers its flush.
        RetCodigo = fGeraRegBenefAssMed()
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If
' In all-companies mode, control goes back to L3 for the next company. Otherwise it falls through
' to end the file.
L18:
        If chkGlobal.Value = vbChecked Then
            GoTo L3
        End If

' The closing record is written once per run, after the last company, including when the company
' list runs out at L3.
L19:
        RetCodigo = fGeraRegFimDirf()
        If RetCodigo = -1 Then
            Call CR_sResetProgresso()
            GoTo L22
        End If

' Normal end of the run, also reached when the user cancels the disk prompt. It falls through to
' L22 to close the file.
L20:
        Call CR_sResetProgresso()

        Me.Refresh()

        CR_s77SetRPreviewDim(Report1, "DIRF")
        ' The occurrence report is printed only when lgOcorr equals 1. In all-companies mode it
        ' has no filter; otherwise it is filtered on the current company.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
            If chkGlobal.Value = vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If
            ' The company name is placed inside a quoted formula string, so its single quotes are
            ' doubled to keep the formula valid.
            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)
            If Report1.Action(1) = False Then
                RetCodigo = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If

' Common exit for success and for every -1 return: the progress bar is cleared, the file is closed
' if still open, and the cursor is restored.
L22:

        Call CR_sResetProgresso()
        Me.Refresh()

        If N_Arq = -1 Then
            FileClose6(ArqMagto)
        End If
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

        Exit Sub

' Error 32755 is the cancel raised by the save dialog with CancelError set. It ends the run before
' any file is opened.
L24:
        If Err.Number = 32755 Then
            MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        ElseIf N_Disc > 1 Then
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo L22
            ElseIf Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo L22
            End If
        Else
            ' On the first file, those two errors close the file if open and resume at L2, so the
            ' user can choose another path and start again.
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                If N_Arq = -1 Then FileClose6(ArqMagto)
                Resume L2
            End If
            If Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                If N_Arq = -1 Then FileClose6(ArqMagto)
                Resume L2
            End If
        End If

' Any other error goes to the shared error routine with the stage marker. A result of 4 retries
' the failing statement, 5 continues after it, and anything else ends at L22.
L25:
        RetCodigo = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF Ln.: " & CStr(Ln_Proc))
        Select Case RetCodigo
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume L22
        Resume

' File-change block reached by GoTo after a push on pilhaRetorno. It closes the current file and
' clears the open flag before asking for the next one.
L27:
        If N_Arq = -1 Then
            FileClose6(ArqMagto)
        End If

        N_Arq = 0
        ' With the third destination the user must insert another disk. Cancel (2) sets vrCliProc
        ' to -1 and returns without opening a file, and the return points then send the run to
        ' L20.
        If opMgDest(2).Value = True Then
            RetCodigo = MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
            If RetCodigo = 2 Then
                vrCliProc = -1
                GoTo L28
            End If
            vrCliProc = 0
        Else
            vrCliProc = 0
        End If

        N_Disc = N_Disc + 1
        ' For split output the number after the last dot is replaced with the next file number:
        ' "C:\DIRF.TXT.001" becomes "C:\DIRF.TXT.002". Under the third destination without this
        ' option, the same name is opened again on the new disk.
        If opMgDest(1).Value = True Or opTpProc(1).Value = True Then
            Caminho = Mid(Caminho, 1, Len6(Caminho) - 3)
            Caminho = Caminho & Format6(N_Disc, "000")
        End If
        ArqMagto = FreeFile6()
        ' The new file is opened and marked open, and vrRegDisq restarts so that the 1900-record
        ' limit counts the new file only.
        FileOpen6(ArqMagto, Caminho, OpenMode.Output, , , 730)
        N_Arq = -1
        vrRegDisq = 0

L28:
        ' pilhaRetorno acts as a GoSub return stack. Every jump to L27 first pushes the place to come back
        ' to. With an empty stack the code raises error 3, the runtime's "Return without GoSub"
        ' error, which goes to the L24 handler.
        If pilhaRetorno.Count = 0 Then Err.Raise(3)


        ' Value 1 returns to the branch-change code at L9, and value 2 returns to the record loop
        ' at L14.
        Select Case pilhaRetorno.Pop()
            Case 1
                GoTo L9
            Case 2
                GoTo L14
        End Select

    End Sub

End Class
