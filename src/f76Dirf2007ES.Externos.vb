' Builds per-beneficiary yearly totals for the DIRF generation and looks up branch identifiers. It
' also holds the form's load, activate, toolbar and unload handlers. fGrvDirfExt reads the current
' dsethea record and folds the monthly values in vtDirf into vtDirfGlo for as long as branch,
' withholding code and behCPF/behCGC stay the same. When that key changes, it cleans the
' accumulated months, totals them in row 14 and passes the group to fGravaRegDirf before opening a
' new group. The *Ant fields, vtDirfGlo, RendSal/RendFer/RendPL and the mesAnt*DD markers carry
' state between calls, so records must arrive grouped by that key, and a call with pPtGrv = 1
' closes the last open group.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Dirf2007ES
    Inherits VBLibrary.VB6Form


    ''' <summary>
    ''' Returns 0 when the record was merged or a group was handled, and -1 when fGravaRegDirf fails
    ''' or the error handler gives up. With pPtGrv = 0 the record is compared with the open group;
    ''' any other value skips the comparison and closes the group, and 1 also stops before opening a
    ''' new one.
    ''' </summary>
    Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short

        On Error GoTo errotrata
        Dim indice As Short
        Dim indice2 As Short
        Dim iCodErro As Short

        ' Only a regular call checks whether the current record continues the open group.
        If pPtGrv = 0 Then

            ' The branch is used as stored when opRegRec(0) is selected; otherwise it is mapped
            ' through vtRegRec, so grouping and the stored branch use the mapped number.
            If opRegRec(0).Value Then
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If


            ' pTpPess 1 keys by behCPF, any other value by behCGC; a null or blank identifier
            ' becomes "", so such records compare equal to each other.
            If pTpPess = 1 Then
                If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("behCPF").Value
                End If
            Else
                If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("behCGC").Value
                End If
            End If

            ' All three parts of the key must match the open group for the record to be merged
            ' instead of closing the group.
            If filialAtu = filialAnt Then
                If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
                    If identifAtu = identifAnt Then
                        ' Months 1 to 13 are summed column by column for columns 1 to 7.
                        For indice = 1 To 13
                            For indice2 = 1 To 7
                                vtDirfGlo(indice, indice2) = vtDirfGlo(indice, indice2) + vtDirf(indice, indice2)
                            Next indice2
                            ' Column 4 is added and then overwritten when the record's value is
                            ' positive, so the group keeps the latest positive value rather than a
                            ' sum. For example, a group at 300 plus a record of 200 ends at 200,
                            ' while a record of 0 leaves 300.
                            If vtDirf(indice, 4) > 0 Then
                                vtDirfGlo(indice, 4) = vtDirf(indice, 4)
                            End If
                            vtDirf(indice, 4) = 0

                            'INICIO 27/01/2008 - DD
                            'mudanca para 2007 - codigo 0561-09
                            '''ALTERACAO NAO SERA++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                            If (chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004) And pTpPess = 1 And codRetAnt = "0561" Then
                                ' The deduction runs only when chkSubDD is checked, txeAnoRef is
                                ' 2004, pTpPess is 1 and the group code is 0561, and only for
                                ' months 8 to 12.
                                If indice >= 8 And indice <= 12 Then
                                    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                                    If vtDirf(indice, 1) > 0 And RendSal > 0 Then
                                        ' Each amount is taken off column 1 at most once per
                                        ' iMesBE value, because mesAntSalDD remembers the last
                                        ' month deducted; a second record in the same iMesBE
                                        ' deducts nothing more.
                                        If iMesBE <> mesAntSalDD Then
                                            ' With chkLimDed checked, RendSal 60 deducts 60 and
                                            ' RendSal 250 deducts 100. With it unchecked the
                                            ' deduction is always 100, even when RendSal is 30.
                                            If RendSal < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendSal
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                                            mesAntSalDD = iMesBE
                                        End If
                                    End If
                                    ' Same rule for RendFer with its own month marker, also
                                    ' reducing column 1.
                                    If vtDirf(indice, 1) > 0 And RendFer > 0 Then
                                        If iMesBE <> mesAntFerDD Then
                                            If RendFer < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendFer
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                                            mesAntFerDD = iMesBE
                                        End If
                                    End If
                                    ' Same rule for RendPL with its own month marker, also
                                    ' reducing column 1.
                                    If vtDirf(indice, 1) > 0 And RendPL > 0 Then
                                        If iMesBE <> mesAntPLDD Then
                                            If RendPL < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendPL
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                                            mesAntPLDD = iMesBE
                                        End If
                                    End If
                                End If
                            End If
                            '''ALTERACAO NAO SERA-----------------------------------------------------------------------------------------------
                            'FIM 27/01/2008 - DD

                            vtDirf(indice, 1) = 0
                            vtDirf(indice, 2) = 0
                            vtDirf(indice, 3) = 0
                            vtDirf(indice, 4) = 0
                            vtDirf(indice, 5) = 0
                            vtDirf(indice, 6) = 0
                            vtDirf(indice, 7) = 0
                        Next indice

                        ' The per-record amounts are cleared after merging, like vtDirf above, so
                        ' the next record starts from zero.
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0

                        ' A merged record writes nothing; the group stays open for the next call.
                        fGrvDirfExt = 0
                        Exit Function
                    End If
                End If
            End If

        End If

        ' From here the open group is being closed, so the deduction markers restart for the group
        ' that follows.
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0

        ' For these two CustomID values, each negative cell in columns 1 to 7, 11, 14 and 16 is
        ' clamped to zero on its own.
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then

            For indice = 1 To 13
                If vtDirfGlo(indice, 1) < 0 Then
                    vtDirfGlo(indice, 1) = 0
                End If 'fer
                If vtDirfGlo(indice, 2) < 0 Then
                    vtDirfGlo(indice, 2) = 0
                End If 'ferprop
                If vtDirfGlo(indice, 3) < 0 Then
                    vtDirfGlo(indice, 3) = 0
                End If 'pl ferPROP
                If vtDirfGlo(indice, 4) < 0 Then
                    vtDirfGlo(indice, 4) = 0
                End If 'pla
                If vtDirfGlo(indice, 5) < 0 Then
                    vtDirfGlo(indice, 5) = 0
                End If 'ind rra
                If vtDirfGlo(indice, 6) < 0 Then
                    vtDirfGlo(indice, 6) = 0
                End If 'rend isentos
                If vtDirfGlo(indice, 7) < 0 Then
                    vtDirfGlo(indice, 7) = 0
                End If 'diversos
                If vtDirfGlo(indice, 11) < 0 Then
                    vtDirfGlo(indice, 11) = 0
                End If 'IRF
                If vtDirfGlo(indice, 14) < 0 Then
                    vtDirfGlo(indice, 14) = 0
                End If 'IRF  ferias proporcionais
                If vtDirfGlo(indice, 16) < 0 Then
                    vtDirfGlo(indice, 16) = 0
                End If 'IRF  plr
            Next indice

        Else

            ' Otherwise a month whose column 1 is zero or negative has columns 1 to 7 wiped.
            ' Columns 11, 14 and 16 are wiped only if column 11 is also not positive. For example,
            ' column 1 at -40 after deductions with column 11 at 15 zeroes columns 1 to 7 but
            ' keeps the tax columns.
            For indice = 1 To 13

                If vtDirfGlo(indice, 1) <= 0 Then 'fer


                    vtDirfGlo(indice, 1) = 0
                    vtDirfGlo(indice, 2) = 0
                    vtDirfGlo(indice, 3) = 0
                    vtDirfGlo(indice, 4) = 0
                    vtDirfGlo(indice, 5) = 0
                    vtDirfGlo(indice, 6) = 0
                    vtDirfGlo(indice, 7) = 0
                    If vtDirfGlo(indice, 11) <= 0 Then 'ird
                        vtDirfGlo(indice, 11) = 0
                        vtDirfGlo(indice, 14) = 0
                        vtDirfGlo(indice, 16) = 0
                    End If
                End If
            Next indice
        End If
        '''ir retido pode + ser negativo no total
        'Estorno de sal familia negativo--> 27/01/2004
        '0561 pode dar negativo porque a coluna 2 é diminuida pelo valor das deducoes

        For indice = 1 To 13
            ' Row 14 receives the yearly total of columns 1 to 7; the clearing loop that opens
            ' each group includes row 14, so this total covers only this group.
            For indice2 = 1 To 7
                vtDirfGlo(14, indice2) = vtDirfGlo(14, indice2) + vtDirfGlo(indice, indice2)
            Next indice2
        Next indice

        ' For other codes a group is written when total column 1 or column 3 is positive. For
        ' 0561, 0588 and 3208, column 1 must exceed the number in txVal; with txVal 1000, a total
        ' of 900 and column 3 at zero, nothing is written.
        If codRetAnt <> "0561" And codRetAnt <> "0588" And codRetAnt <> "3208" Then
            If Not (vtDirfGlo(14, 1) > 0 Or vtDirfGlo(14, 3) > 0) Then GoTo vaiGrava
        Else
            If Not (vtDirfGlo(14, 1) > CDbl(txVal.Text) Or vtDirfGlo(14, 3) > 0) Then GoTo vaiGrava
        End If

zeraAcum:
        ' A group with an empty identifier is never written; flow goes on to open the next group.
        If identifAnt = "" Then
        Else
            ' vtDirfAux is cleared over 14 rows and 20 columns before each write.
            For indice = 1 To 14
                For indice2 = 1 To 20
                    vtDirfAux(indice, indice2) = 0
                Next indice2
            Next indice
            ' On failure the method returns before the key is replaced, so the previous key and
            ' the current vtDirf values stay as they were.
            If fGravaRegDirf(pTpPess) = False Then
                fGrvDirfExt = -1
                Exit Function
            End If
            ' Lets the form process pending messages between group writes.
            VBLibrary.VB6Methods.DoEvents6()
        End If


vaiGrava:


        ' With pPtGrv = 1 the group has been written or skipped and no new group is opened; the
        ' function returns 0 because nothing was assigned on this path.
        If pPtGrv = 1 Then Exit Function


        ' The current record becomes the open group's key; behCodBenefExt is kept both as
        ' codPesAnt and as matrExtAnt, which the error message reports.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt
        If pTpPess = 1 Then
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If
        Else
            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If
        End If
        ' Keeps identifAtu in step with the new key, since only a regular call reloads identifAtu
        ' from the record.
        identifAtu = identifAnt

        ' The whole accumulator, including row 14 and columns 11, 14 and 16, which this method
        ' never adds to, is cleared before the new group is seeded.
        For indice = 1 To 14
            For indice2 = 1 To 20
                vtDirfGlo(indice, indice2) = 0
            Next indice2
        Next indice


        ' Seeds the new group from the current record as the merge branch does. Column 4 needs no
        ' overwrite because the row was just cleared. The deduction is repeated so that the
        ' group's first record is deducted too, with the markers already reset.
        For indice = 1 To 13
            For indice2 = 1 To 7
                vtDirfGlo(indice, indice2) = vtDirfGlo(indice, indice2) + vtDirf(indice, indice2)
            Next indice2

            'INICIO 27/01/2008 - DD
            'mudanca para 2007 - codigo 0561-09
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If (chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004) And pTpPess = 1 And codRetAnt = "0561" Then
                If indice >= 8 And indice <= 12 Then
                    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    If vtDirf(indice, 1) > 0 And RendSal > 0 Then
                        If iMesBE <> mesAntSalDD Then
                            If RendSal < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendSal
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                            mesAntSalDD = iMesBE
                        End If
                    End If
                    If vtDirf(indice, 1) > 0 And RendFer > 0 Then
                        If iMesBE <> mesAntFerDD Then
                            If RendFer < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendFer
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                            mesAntFerDD = iMesBE
                        End If
                    End If
                    If vtDirf(indice, 1) > 0 And RendPL > 0 Then
                        If iMesBE <> mesAntPLDD Then
                            If RendPL < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendPL
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                            mesAntPLDD = iMesBE
                        End If
                    End If
                End If
            End If
            '------------------------------------------------------------------------------------------------
            'FIM 27/01/2008 - DD

            vtDirf(indice, 1) = 0
            vtDirf(indice, 2) = 0
            vtDirf(indice, 3) = 0
            vtDirf(indice, 4) = 0
            vtDirf(indice, 5) = 0
            vtDirf(indice, 6) = 0
            vtDirf(indice, 7) = 0

        Next indice
        'zera DD empresa
        RendSal = 0
        RendFer = 0
        RendPL = 0

        ' The new group is open and nothing was written for it yet.
        fGrvDirfExt = 0
fimFuncao:
        Exit Function
        '*****************************************************************************
errotrata:
        '*****************************************************************************


        iCodErro = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
        ' CR_TrataErros decides the outcome: 4 retries the failing statement, 5 skips it, and
        ' anything else returns -1 through fimFuncao. The message carries the open group's branch
        ' and matrExtAnt.
        Select Case iCodErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGrvDirfExt = -1
        Resume fimFuncao
        '*****************************************************************************
    End Function

    '''****************************************************************************************
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado

        On Error GoTo errotrata

        ' Only the "SAI" key is handled, and it unloads the form.
        Select Case button.Key
            Case "SAI"
                VBLibrary.VB6Methods.Unload6(Me)

        End Select

        Exit Sub
errotrata:
        Dim Resp As Short
        Resp = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
        Exit Sub
    End Sub

    '''****************************************************************************************
    Private Sub Form_Activate() Handles Me.Activate

        ' The CPF edit mask is reloaded on every activation; a positive result shows message 32,
        ' but CPFFormat is applied to txeCPF either way.
        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            oErr.CR_Msg(32, 16, "Crítica")
        End If
        Me.txeCPF.Format = CPFFormat


    End Sub

    '''****************************************************************************************
    Private Sub Form_Load() Handles MyBase.Load

        setaHelpContextID(Me)  ' incluindo ajuda
        Me.Top = 45
        Me.Left = 45
        Me.Icon = FMDI.Icon
        CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

        ' chkGlobal is enabled only when CR_Restricao returns 0.
        If oSegMgr.CR_Restricao = 0 Then 'Item de Menu
            Me.chkGlobal.Enabled = True

        Else
            Me.chkGlobal.Enabled = False

        End If

        sCodEmp = CR77LibLogin.HSIS.CodEmpresa

        ' oDrf and oDrfOcor both use the login's connection and database class.
        With oDrf
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With

        With oDrfOcor
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With

        ' chkExigSusp is shown only for these two CustomID values.
        If CR77LibLogin.HSIS.CustomID = "CST0037" Or CR77LibLogin.HSIS.CustomID = "DMS0000" Then
            Me.chkExigSusp.Visible = True
        Else
            Me.chkExigSusp.Visible = False
        End If

        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        '''INICIO 21/08/2020
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")
        '''FIM 21/08/2020
        oAudit.CR_Registra("DIRF")

        ' This counter is incremented here and decremented in Form_Unload, so each load is matched
        ' by one unload.
        I_ProcGeracaoAtivo += 1

    End Sub

    '''****************************************************************************************
    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

        ' Resume Next lets each Close and the counter decrement run even if an earlier statement
        ' raises an error.
        On Error Resume Next
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ChDrive(CR77LibLogin.HSIS.Drive)

        Me.dsethea.Close()
        Me.dsethea = Nothing
        Me.dsetdet.Close()
        Me.dsetdet = Nothing
        Sql = ""

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        I_ProcGeracaoAtivo -= 1

    End Sub

    '''****************************************************************************************
    Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String

        On Error GoTo MsgTrataErro

        Dim RecFil As ADODB.Recordset
        Dim cmdFil As ADODB.Command
        Dim codFil, sSql As String
        Dim X As Short
        Dim sEmpresa As String


        ' tipoFilial holds "1" or "2" only when the lookup runs with opTpProc(0) not selected; on
        ' every other path it stays "".
        fPesqCgcCompl = ""
        tipoFilial = ""
        sEmpresa = sCodEmp
        X = 0
IniRet:
        ' Company and branch number are bound as ? parameters rather than joined into the SQL
        ' text.
        sSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = ? and  filNroFilial = ?"
        ' A new Command is built on each pass, so the parameters of the previous company are not
        ' appended a second time.
        cmdFil = New ADODB.Command
        cmdFil.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmdFil.CommandText = sSql
        cmdFil.Parameters.Append(cmdFil.CreateParameter("pEmpresa", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, sEmpresa & ""))
        cmdFil.Parameters.Append(cmdFil.CreateParameter("pFilial", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, PNroFilial))
        RecFil = cmdFil.Execute()

        If RecFil.EOF Then
            ' When chkProcUnif is checked, the lookup falls back through tbEmpUnif. X is
            ' incremented before use, so the order is sCodEmp, then tbEmpUnif(1) up to its upper
            ' bound; with an upper bound of 2 that is three tries before "-1".
            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmpresa & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            Else
                X = X + 1
                If X <= VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1) Then
                    sEmpresa = tbEmpUnif(X)
                    RecFil.Close()
                    RecFil = Nothing
                    GoTo IniRet
                Else
                    VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmpresa & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                    fPesqCgcCompl = "-1"
                End If
            End If
        Else
            ' With opTpProc(0) selected, sTpEmpresa "1" returns filCGCCompleto and any other value
            ' returns filCPFNumero, with no null check on either.
            If (opTpProc(0).Value = True) Then
                If Trim(sTpEmpresa) = "1" Then
                    fPesqCgcCompl = RecFil.Fields("filCGCCompleto").Value
                Else
                    fPesqCgcCompl = RecFil.Fields("filCPFNumero").Value
                End If
            Else
                ' Otherwise a non-null, non-blank filCGCCompleto wins with tipoFilial "1"; a null
                ' or blank one falls back to filCPFNumero with tipoFilial "2".
                If Not IsDBNull(RecFil.Fields("filCGCCompleto").Value) Then
                    'Inicio - 20062016 OS Nr: 2016 - DIRF - EMPRESAS CONTROLADORAS
                    If Trim(RecFil.Fields("filCGCCompleto").Value) <> "" Then
                        fPesqCgcCompl = RecFil.Fields("filCGCCompleto").Value
                        tipoFilial = "1" 'Filial do tipo CNPJ.
                    Else
                        fPesqCgcCompl = RecFil.Fields("filCPFNumero").Value
                        tipoFilial = "2" 'Filial do tipo CPF.
                    End If
                    'Final
                Else
                    fPesqCgcCompl = RecFil.Fields("filCPFNumero").Value
                    tipoFilial = "2" 'Filial do tipo CPF.
                End If


            End If
        End If
Saida:
        ' RecFil can still be Nothing when an error came before Execute returned, hence the check.
        If Not RecFil Is Nothing Then RecFil.Close()
        RecFil = Nothing
        sSql = ""
        Exit Function

MsgTrataErro:
        ' Same codes as in fGrvDirfExt: 4 retries, 5 skips the statement, and any other result
        ' returns "-1" through Saida.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqCgcCompl = "-1"
        Resume Saida
    End Function
End Class
