' Builds a fixed-width register file of a company's people over a date range from
' FICHAFINANC_HEADER rows joined to person data. The Click handler checks the dates and asks for a
' save path. It then clears the company's D/E rows in INSTRNRCAD, counts the matching rows and
' reads them ordered by person and date. It writes one 141-character line for each person's first
' row, and another whenever that person's termination date or category code changes. With the
' split option, output moves to a new numbered file every 9000 lines, and the totals are stored
' back in INSTRNRCAD. Load and Unload raise and lower the shared I_ProcGeracaoAtivo counter.
Imports VBLibrary
Imports CRLib80
Imports CRSql80
Imports CRBar80
Imports CRToolBar80
Imports CRRotAnu80
Imports CRModObj80

Imports ADODB

Partial Class fPrNrArqMgCad

    Dim oCmDialog As New VB6CommonDialog
    ''' <summary>
    ''' Kept at form level so Form_Unload can close whatever recordset the generation left open.
    ''' </summary>
    Dim dset As Recordset
    Dim vtTpFol() As Object
    Dim Sql As String = ""
    Dim Sqln As String = ""

    ''' <summary>
    ''' Counts the lines generated across all files; it is saved as incNroReg of the 'D' row.
    ''' </summary>
    Dim vrNrSeq As Integer
    ''' <summary>
    ''' Counts the lines in the current file only; it is reset to 0 when a new file is opened.
    ''' </summary>
    Dim vrRegDisq As Integer
    Dim ArqMagto As Short

    ''' <summary>
    ''' Line buffer that sInicializaCampos resets before each line is filled.
    ''' </summary>
    Dim RegPRCd As New TD_PrNorCd(True)
    Dim RegPRCdx As String = ""

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        ObjectIsInitializing = True
        InitializeComponent()
        opRegEmp = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opRegEmp_000, opRegEmp_001})
        opCrIdent = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opCrIdent_001, opCrIdent_000})
        opAbrang = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opAbrang_001, opAbrang_000})
        opMgDest = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opMgDest_000, opMgDest_001})
        ObjectIsInitializing = False
    End Sub

    Private Sub cmdGeraAMCad_Click() Handles cmdGeraAMCad.Click

        Dim Conjunto As New Stack(Of Integer)
        Dim rc As Short
        Dim nomArqMagto As String = ""
        Dim Letra As String = ""
        Dim i_Grav As Integer
        Dim NovoReg As Short
        Dim NrArq As Short
        Dim i_Reg As Integer
        Dim vrContRegDisq As Short
        Dim Nrc As Integer
        Dim i_d As Short
        Dim Ocupac As Integer
        Dim vlFator As Double
        Dim dtRescisao As Object = Nothing
        Dim dtRescPrev As Object = Nothing
        Dim Status_Empr As Short
        Dim vrCamp As New VB6FixedString(141)
        Dim vrStInicial As String = ""
        Dim vrStAnterior As String = ""
        Dim Sql1 As String = ""
        Dim Sql2 As String = ""

        On Error GoTo Erro

        If Not VB6Methods.IsDate6(txeDataInicio.Text) Then
            rc = oErr.CR_Msg(22, vbInformation + vbOKOnly, "Crítica")
            txeDataInicio.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsDate6(txeDataFinal.Text) Then
            rc = oErr.CR_Msg(22, vbInformation + vbOKOnly, "Crítica")
            txeDataFinal.SetFocus()
            Exit Sub
        End If

        ' A negative day count means the final date comes before the start date.
        If VB6VariantMethods.DateDiff6("d", txeDataInicio.Text, txeDataFinal.Text, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
            rc = oErr.CR_Msg(238, vbCritical + vbOKOnly, "Crítica")
            txeDataInicio.SetFocus()
            Exit Sub
        End If

        NovoReg = 0
        oCmDialog.DialogTitle = "Salva arquivo Cadastro de Colaboradores como"
        oCmDialog.Filter = "CADCOLAB"
        oCmDialog.FileName = "CADCOLAB"
        oCmDialog.InitDir = ""
        ' Cancelling the dialog raises error 32755, which the Erro handler turns into a silent
        ' exit.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2
        VB6Methods.DoEvents6()
        Me.Refresh()

        nomArqMagto = oCmDialog.FileName

        Letra = Strings.Left(nomArqMagto, 1)

        ' Rejects a path starting with A or B when a destination option is set.
        If opMgDest(0).Value Or opMgDest(1).Value Then
            If Letra = "A" Or Letra = "B" Then
                rc = oErr.CR_Msg(279, vbOKOnly + vbInformation, "Crítica")
                Exit Sub
            End If
        End If

        If nomArqMagto = "" Then Exit Sub

        ' The numeric extension is later rewritten in place when the output rolls over to the next
        ' file.
        If opMgDest(1).Value Then nomArqMagto = nomArqMagto & ".001"

        NrArq = 1

        ArqMagto = VB6FileMethods.FreeFile6(0)
        ' Record length 141 matches the width of one output line.
        VB6FileMethods.FileOpen6(ArqMagto, nomArqMagto, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 141)

        ' -1 flags an open file, so FimProc and Mudanca_Arq know to close it.
        NovoReg = -1

        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Removes the previous run's summary rows before a new one is written.
        Sql = "DELETE FROM INSTRNRCAD WHERE incCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
        Sql = Sql & " AND (incTipo='D' OR incTipo='E')"
        HSIS.BDConexao.Execute(Sql)

        i_Grav = 0

        ' The FROM/WHERE text, with its @, $[...] and % markers, is shared by the count and the
        ' data query. Only CR_SQLGerado from oSQL.CR_Traduz is executed.
        Sql = " FROM ((((FICHAFINANC_HEADER FH INNER JOIN  PESSOA_PESS PES ON FH.fihCodPessoa = PES.pesCodPessoa)"
        Sql = Sql & " LEFT  JOIN  PESSOA_FIS_FUNC  PFF ON PES.pesCodPessoa = PFF.pffCodPessoa@)"
        Sql = Sql & " LEFT  JOIN  PESSOA_FISICA PFI ON PES.pesCodPessoa  = PFI.pfiCodPessoa@)"
        Sql = Sql & " LEFT  JOIN  PESSOA_FUNC PFU ON PES.pesCodPessoa  = PFU.pfuCodPessoa@)"

        Sql = Sql & " WHERE FH.fihCodEmpresa =$[" & HSIS.CodEmpresa & "]"

        If opAbrang(1).Value Then
            Sql = Sql & " AND FH.fihNroFilial =%" & cbFilial.Text
        End If

        ' Chooses whether the range applies to the validity start date or to the payment date.
        If opCrIdent(0).Value Then
            Sql = Sql & " AND  FH.fihDtInicVigencia BETWEEN @" & txeDataInicio.Text
            Sql = Sql & " AND @" & txeDataFinal.Text
        Else
            Sql = Sql & " AND  FH.fihDataPagto BETWEEN @" & txeDataInicio.Text
            Sql = Sql & " AND @" & txeDataFinal.Text
        End If

        Sql1 = "SELECT COUNT(*) AS C " & Sql
        With oSQL
            If .CR_Traduz(Sql1, False) Then
                dset = HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)

            Else
                rc = oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, 16, "Portaria INSS/DIREP 42/2003", 0)
                GoTo FimProc
            End If
        End With

        i_Grav = dset.Fields!c.Value
        dset.Close()

        ' With no matching rows the file stays empty, and FimProc closes it.
        If i_Grav = 0 Then
            rc = oErr.CR_Msg(289, vbCritical + vbOKOnly, "Crítica")
            GoTo FimProc
        End If

        ' Percent per row for the progress bar; for 250 rows each row adds 0.4, reaching 100 at
        ' the last row.
        vlFator = 100 / i_Grav

        Ocupac = 0

        Sql1 = "SELECT"
        Sql1 = Sql1 & " FH.*,"
        Sql1 = Sql1 & " PES.*,"
        Sql1 = Sql1 & " PFI.pfiDataNascim,"
        Sql1 = Sql1 & " PFI.pfiPISNumeroDigito,"
        Sql1 = Sql1 & " PFI.pfiCPFNUmeroDigito,"
        Sql1 = Sql1 & " PFU.pfuDtInicioContrato,"
        Sql1 = Sql1 & " PFU.pfuCategTrab,"
        Sql1 = Sql1 & " PFF.pffDtRescisao"

        ' Sorting by person first keeps each person's rows together, which the change detection in
        ' the loop depends on.
        Sql2 = " ORDER BY FH.fihCodPessoa ASC, FH.fihDtInicVigencia ASC, FH.fihDataPagto ASC"

        With oSQL
            If .CR_Traduz(Sql1 & Sql & Sql2, False) Then
                dset = HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)

            Else
                rc = oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, 16, "Portaria INSS/DIREP 42/2003", 0)
                GoTo FimProc
            End If
        End With


        'vrNrSeq               'Numero da Sequencia de geracao, conta as sequências
        'vrRegDisq             'Conta registro por arquivo

        rc = CR_fSetProgresso("Portaria INSS/DIREP 42/2003...", 2, "Inicializando... ", "", 0)

        vrNrSeq = 0
        vrRegDisq = 0
        vrContRegDisq = 0

        i_Reg = 0


        Do While Not dset.EOF

            ' A new person code always produces a line and sets the baseline termination date and
            ' category for the rows that follow.
            If dset.Fields!fihCodPessoa.Value <> i_Reg Then

                If IsDBNull(dset!pffDtRescisao.Value) Then
                    dtRescPrev = ""
                Else
                    ' Both dates are formatted yyyy/mm/dd, so string order equals date order. A
                    ' termination after this period's start is treated as none yet.
                    If VB6Methods.Format6(dset!pffDtRescisao.Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(dset!fihDtInicVigencia.Value, "yyyy/mm/dd", 0, 0) Then
                        dtRescPrev = ""
                    Else
                        dtRescPrev = dset!pffDtRescisao.Value
                    End If
                End If

                dtRescisao = dtRescPrev

                ' If the occurrence code left in vrStInicial is blank, the person's work category
                ' is used instead.
                rc = oModObj.CR_fGetCodOcorrGFIP(dset!fihCodPessoa.Value, dset!fihDtInicVigencia.Value, dset!fihDtFimVigencia.Value, vrStInicial, 1)
                If Trim(vrStInicial) = "" Then vrStInicial = If(IsDBNull(dset!pfuCategTrab.Value), "", dset!pfuCategTrab.Value)

                vrStAnterior = vrStInicial

                i_Reg = dset.Fields!fihCodPessoa.Value

            Else

                ' Later rows of the same person produce a line only if Status_Empr becomes 1.
                Status_Empr = 0

                If IsDBNull(dset!pffDtRescisao.Value) Then
                    dtRescisao = ""
                Else
                    If VB6Methods.Format6(dset!pffDtRescisao.Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(dset!fihDtInicVigencia.Value, "yyyy/mm/dd", 0, 0) Then
                        dtRescisao = ""
                    Else
                        dtRescisao = dset!pffDtRescisao.Value
                    End If
                End If

                ' A change in the effective termination date from the last written line forces a
                ' new line.
                If dtRescisao.ToString <> dtRescPrev.ToString Then
                    Status_Empr = 1
                    dtRescPrev = dtRescisao
                End If

                rc = oModObj.CR_fGetCodOcorrGFIP(dset!fihCodPessoa.Value, dset!fihDtInicVigencia.Value, dset!fihDtFimVigencia.Value, vrStInicial, 1)
                If Trim(vrStInicial) = "" Then vrStInicial = If(IsDBNull(dset!pfuCategTrab.Value), "", dset!pfuCategTrab.Value)

                ' A change of category or occurrence code also forces a new line.
                If vrStInicial.ToString <> vrStAnterior.ToString Then
                    Status_Empr = 1
                    vrStAnterior = vrStInicial

                End If


                If Status_Empr = 0 Then
                    GoTo Passo1
                End If


            End If

            ' sInicializaCampos clears the previous person's values. Without it, an empty
            ' termination date would carry over from the last line.
            vrNrSeq += 1
            sInicializaCampos()

            ' Gives ddmmyyyy: 5 March 2003 becomes 0503 followed by 2003, because "0#" pads to two
            ' digits but leaves four-digit years whole.
            RegPRCd.PrNorCdDtAtualiz.Value = VB6Methods.Format6(Day(dset.Fields!fihDtInicVigencia.Value), "0#", 0, 0) & _
                     VB6Methods.Format6(Month(dset.Fields!fihDtInicVigencia.Value), "0#", 0, 0) & _
                     VB6Methods.Format6(Year(dset.Fields!fihDtInicVigencia.Value), "0#", 0, 0)
            ' The option chooses between the internal person code and the external registration
            ' number.
            If opRegEmp(0).Value Then
                RegPRCd.PrNorCdCodPessoa.Value = dset.Fields!fihCodPessoa.Value
            Else
                RegPRCd.PrNorCdCodPessoa.Value = dset.Fields!fihNroMatrExterno.Value
            End If

            RegPRCd.PrNorCdCPF.Value = Space(3) & VB6Methods.Format6(dset.Fields!pfiCPFNumeroDigito.Value, "00000000000", 0, 0)
            RegPRCd.PrNorCdPIS.Value = VB6Methods.Format6(dset.Fields!pfiPISNumeroDigito.Value, "00000000000", 0, 0)
            RegPRCd.PrNorCdCateg.Value = VB6Methods.Format6(vrStInicial, "00", 0, 0)

            RegPRCd.PrNorCdNome.Value = oLib.CR_fEliminaAcentos(dset.Fields!pesNomeExtenso.Value, False)
            RegPRCd.PrNorCdDtNasc.Value = VB6Methods.Format6(Day(dset.Fields!pfiDataNascim.Value), "0#", 0, 0) & _
                    VB6Methods.Format6(Month(dset.Fields!pfiDataNascim.Value), "0#", 0, 0) & _
                    VB6Methods.Format6(Year(dset.Fields!pfiDataNascim.Value), "0#", 0, 0)

            RegPRCd.PrNorCdDtAdmissao.Value = VB6Methods.Format6(Day(dset.Fields!pfuDtInicioContrato.Value), "0#", 0, 0) & _
                    VB6Methods.Format6(Month(dset.Fields!pfuDtInicioContrato.Value), "0#", 0, 0) & _
                      VB6Methods.Format6(Year(dset.Fields!pfuDtInicioContrato.Value), "0#", 0, 0)

            ' Left at the 00000000 default when there is no effective termination.
            If dtRescisao.ToString <> "" Then
                RegPRCd.PrNorCdDtDemissao.Value = VB6Methods.Format6(Day(VB6Methods.Format6(dtRescisao, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & _
                    VB6Methods.Format6(Month(VB6Methods.Format6(dtRescisao, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & _
                       VB6Methods.Format6(Year(VB6Methods.Format6(dtRescisao, "dd/mm/yyyy", 0, 0)), "0#", 0, 0)
            End If


            ' The default widths 8+12+14+11+2+70+8+8+8 add up to the 141 characters of a line.
            RegPRCdx = RegPRCd.PrNorCdDtAtualiz.Value & RegPRCd.PrNorCdCodPessoa.Value
            RegPRCdx &= RegPRCd.PrNorCdCPF.Value & RegPRCd.PrNorCdPIS.Value & _
                        RegPRCd.PrNorCdCateg.Value & RegPRCd.PrNorCdNome.Value
            RegPRCdx &= RegPRCd.PrNorCdDtNasc.Value
            RegPRCdx &= RegPRCd.PrNorCdDtAdmissao.Value & RegPRCd.PrNorCdDtDemissao.Value

            'Grava Registro
            If Not opMgDest(0).Value Then
                ' Works like a GoSub: pushing 1 records the return point before jumping to
                ' Mudanca_Arq, which pops it and comes back to Grava_Arq.
                If vrRegDisq = 9000 Then
                    Conjunto.Push(1)
                    GoTo Mudanca_Arq
Grava_Arq:
                    ' vrContRegDisq is only ever set to 0 here, so control goes on to write the
                    ' pending line.
                    If vrContRegDisq = -1 Then GoTo Saida
                End If
            End If

            ' The fixed-length string pads or cuts the line to exactly 141 characters.
            vrCamp.Value = RegPRCdx

            VB6FileMethods.FilePrintLine6(ArqMagto, vrCamp.Value)

            vrRegDisq += 1

' Rows skipped for having no change still advance the progress bar.
Passo1:
            Ocupac += 1

            rc = CR_fSetProgresso("Portaria INSS/DIREP 42/2003...", 1, "Processando...", "", vlFator * Ocupac)

            dset.MoveNext()
        Loop

        ' The 'D' row stores the total line count and the number of files. The 'E' rows below
        ' store one entry per file, numbered 1 to NrArq.
        Sql = "INSERT INTO INSTRNRCAD (incCodEmpresa,incTipo,incNroReg,incTexto1) VALUES ("
        Sql = Sql & "'" & Replace(HSIS.CodEmpresa, "'", "''") & "','D'," & vrNrSeq & ",'" & NrArq & "')"
        HSIS.BDConexao.Execute(Sql)
        For i_d = 1 To NrArq
            Sql = "INSERT INTO INSTRNRCAD (incCodEmpresa,incTipo,incNroReg,incTexto1) VALUES ("
            Sql = Sql & "'" & Replace(HSIS.CodEmpresa, "'", "''") & "','E'," & i_d & ",'" & NrArq & "')"
            HSIS.BDConexao.Execute(Sql)
        Next

' Reached at the normal end and after errors, so an open file is closed before the progress bar is
' reset.
FimProc:
        If NovoReg = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If

Saida:
        CR_sResetProgresso()
        Me.Refresh()
        MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub


Erro:
        ' 32755 is the common dialog's cancel error; no file is open yet at that point.
        If Err.Number = 32755 Then
            MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        Else
            rc = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Portaria INSS/DIREP 42/2003")
            ' Retry runs the failing statement again and Ignore skips it. Any other answer falls
            ' through to FimProc.
            Select Case rc
                Case vbRetry
                    Resume

                Case vbIgnore
                    Resume Next
            End Select
        End If
        Resume FimProc


' Closes the full file and opens the next one, then returns to the point stored in Conjunto.
Mudanca_Arq:
        If NovoReg = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If

        vrContRegDisq = 0

        NrArq = NrArq + 1
        NovoReg = 0

        If opMgDest(1).Value Then
            ' Replaces the last three characters with the file number, for example CADCOLAB.001
            ' becomes CADCOLAB.002.
            nomArqMagto = Mid(nomArqMagto, 1, VB6Methods.Len6(nomArqMagto) - 3)
            nomArqMagto = nomArqMagto & VB6Methods.Format6(NrArq, "000", 0, 0)
        End If

        ArqMagto = VB6FileMethods.FreeFile6(0)
        VB6FileMethods.FileOpen6(ArqMagto, nomArqMagto, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 72)

        NovoReg = -1
        vrRegDisq = 0

        ' An empty stack means this label was reached without a push; error 3 matches VB's Return
        ' without GoSub.
        If Conjunto.Count = 0 Then
            Microsoft.VisualBasic.Err.Raise(3)
        End If

        Nrc = Conjunto.Pop

        ' 1 is the only value ever pushed, so control goes back to write the pending line in the
        ' new file.
        If Nrc = 1 Then GoTo Grava_Arq

    End Sub

    Private Sub cmdOK_Click()
        VB6Methods.Unload6(Me)
    End Sub

    ''' <summary>
    ''' Only the "SAI" button is handled; it closes the form.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo Trata_Erro

        Select Case button.Key
            Case "SAI"
                VB6Methods.Unload6(Me)
        End Select

        Exit Sub

Trata_Erro:
        Dim rc As Short
        rc = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)


    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        setaHelpContextID(Me)
        Me.Icon = FMDI.Icon
        Me.Top = 45
        Me.Left = 45

        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

        oModObj.CR_sCarregaFiliais(cbFilial, 0)

        ' Paired with the decrement in Form_Unload.
        I_ProcGeracaoAtivo += 1

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Errors are ignored so a recordset that is Nothing or already closed does not stop the
        ' counter decrement below.
        On Error Resume Next 'caso de refresh no drive que desconectava

        ChDrive(HSIS.Drive)

        dset.Close()  '*** Fecha RecordSet
        dset = Nothing

        Sql = ""

        VB6Methods.DoEvents6()

        MousePointer = VBRUN.MousePointerConstants.vbDefault

        I_ProcGeracaoAtivo -= 1

    End Sub


    ''' <summary>
    ''' Sets every field of the line buffer to its default width: zeros for dates and numbers,
    ''' spaces for the code and the name.
    ''' </summary>
    Private Sub sInicializaCampos()

        RegPRCd.PrNorCdDtAtualiz.Value = VB6Methods.String6(8, "0")
        RegPRCd.PrNorCdCodPessoa.Value = Space(12)
        RegPRCd.PrNorCdCPF.Value = Space(3) & VB6Methods.String6(11, "0")
        RegPRCd.PrNorCdPIS.Value = VB6Methods.String6(11, "0")                  '* Nro do PIS
        RegPRCd.PrNorCdCateg.Value = VB6Methods.String6(2, "0")                 '* Código da categoria
        RegPRCd.PrNorCdNome.Value = Space(70)                                   '* Nome
        RegPRCd.PrNorCdDtNasc.Value = VB6Methods.String6(8, "0")                '* Data de Nascimento
        RegPRCd.PrNorCdDtAdmissao.Value = VB6Methods.String6(8, "0")            '* Data de Admissão
        RegPRCd.PrNorCdDtDemissao.Value = VB6Methods.String6(8, "0")            '* Data de Demissao
    End Sub

    ''' <summary>
    ''' The mask is applied when the field gets focus, so dates are typed as dd/mm/yyyy for the
    ''' IsDate6 checks.
    ''' </summary>
    Private Sub txeDataFinal_GotFocus() Handles txeDataFinal.GotFocus
        txeDataFinal.Mask = "##/##/####"
    End Sub

    Private Sub txeDataInicio_GotFocus() Handles txeDataInicio.GotFocus
        txeDataInicio.Mask = "##/##/####"
    End Sub

End Class
