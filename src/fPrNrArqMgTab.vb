' Exports a company's payroll rubric codes to a fixed-width text file and records the run totals
' in INSTRNRTAB. Each line holds the generation date, a three digit code and an accent-free
' description, built from the RUBRICA table. The check boxes decide which rubric types are read
' and whether rubric 650 is expanded into two user-picked codes, which the picklist handlers fill
' in. The generation routine emulates subroutine calls with gotos and a stack of integer return
' points, so the output file, the line counters and the current record are form fields shared
' between its labels. Depending on the destination option, output goes to one file or is split
' into numbered files every 20000 lines.
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods

Imports CRSql80.CRSql
Imports CRResMgr80.CRResMgr
Imports CRToolBar80.CRToolBar
Imports CRLibFAD80.fProgresso
Imports CRLib80.CR_Texto
Imports CRLib80.CR_Padroes
Imports CRLib80.CR_Lib
Imports CRErro80.CRErro
Imports CRErro80.CRGerenciadorDeErros
Imports CRPLst80.PickList
Imports CRLib80.CR_RegInTb
Imports CRCnxMgr80.CRCnxMgr
Imports CRLgnMgr80.CRLgnMgr

''' <summary>
''' Form holding the generation options; its fields carry the open file, the counters and the last
''' built record between the labels of cmdGeraAMTab_Click.
''' </summary>
Friend Class fPrNrArqMgTab
    Inherits VBLibrary.VB6Form

    ' Gera Tabelas de Códigos INSS (...Art. 133)
    Private oCmDialog As New VBLibrary.VB6CommonDialog

    Private vtTpFol() As Object ' Tipos folhas
    ''' <summary>
    ''' Shared SQL text, rebuilt before each statement and cleared on unload.
    ''' </summary>
    Private Sql As String = ""
    ''' <summary>
    ''' Recordset reused first for the row count and then for the rubric rows; Form_Unload closes
    ''' it.
    ''' </summary>
    Private dset As Recordset
    ''' <summary>
    ''' Counts every line written in the run across all output files, including both lines produced
    ''' for rubric 650; it is stored as intNroReg of the 'D' row.
    ''' </summary>
    Private vrNrSeq As Integer ' nr registro gerados no Arquivo magnético
    ' ------------------------------------------------------------------------------------------------------------
    ' obs a definição: Nr Seq Reg define a qtidade de Registros físicos máximo na leitura para gerar no arquivo externo
    ' na seqiuencia de leituras realizadas
    ' Lei Ant ate 10000 regs. Na atual DJ de 02.10.09 pág 109 art 128 paragrafo 1 diz no máximo 20000 linhas
    ' ------------------------------------------------------------------------------------------------------------
    Private vrRegDisq As Integer ' Nr Reg Disquete (Novo disquete ao atingir 20000 registros)
    ''' <summary>
    ''' Handle of the currently open output file, replaced whenever the next numbered file is
    ''' opened.
    ''' </summary>
    Private ArqMagto As Short

    ' Reg.Nr. INSS
    Dim RegINTb As New TD_InNorTb(True)
    ' String Reg Nr inss
    Dim RegINTbx As String = ""

    ''' <summary>
    ''' Descriptions returned by the picklist for the earnings (sProv) and discount (sDesc) codes,
    ''' written as descriptions of the two lines produced for rubric 650.
    ''' </summary>
    Dim sProv As String = "", sDesc As String = ""

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        cmdPlst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPlst_001, cmdPlst_000})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_001, opMgDest_000})
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Apresenta e trabalha Desconto
    ''' </summary>
    ''' <remarks>Inclusão R. 112 novas emendas</remarks>
    Private Sub chkInclAux_Click() Handles chkInclAux.Click

        ' The rubric 650 frame is usable only when auxiliary types are excluded and rubric 650
        ' processing is checked; in every other state both picked codes are cleared so a stale
        ' code is not written.
        If chkInclAux.Value = 1 Then
            Me.txProv.Text = ""
            Me.txDesc.Text = ""
            Me.frRub650.Enabled = False
            Exit Sub
        End If

        If chkProcRub650.Value = 0 Then
            Me.txProv.Text = ""
            Me.txDesc.Text = ""
            Me.frRub650.Enabled = False
            Exit Sub
        End If

        Me.frRub650.Enabled = True
    End Sub

    ''' <summary>
    ''' Same rule as chkInclAux_Click with the two checks in the other order, so either box leaves
    ''' the frame in the same state.
    ''' </summary>
    Private Sub chkProcRub650_Click() Handles chkProcRub650.Click

        If chkProcRub650.Value = 0 Then
            Me.txProv.Text = ""
            Me.txDesc.Text = ""
            Me.frRub650.Enabled = False
            Exit Sub
        End If

        If chkInclAux.Value = 1 Then
            Me.txProv.Text = ""
            Me.txDesc.Text = ""
            Me.frRub650.Enabled = False
            Exit Sub
        End If

        Me.frRub650.Enabled = True
    End Sub
    ''' <summary>
    ''' Validates the inputs, asks for the file name, then walks the rubric rows writing one line
    ''' each; before jumping to a label used as a subroutine it pushes 1 or 2 on Pilha so return_
    ''' knows where to continue.
    ''' </summary>
    Private Sub cmdGeraAMTab_Click() Handles cmdGeraAMTab.Click

        ' Gera Codigos Tabelas Documento s/meio magnético
        ' Lei e art nro acima de 65535 em diante começa outro arquivo
        ' (pág 115 pag de 003 Manual Envio Eletrônico Cadastro Documentos

        Dim Pilha As New Stack(Of Integer)
        Dim Erro As Short
        Dim w_NroPar As Short
        Dim wFile As String = ""
        Dim Letra As String = ""
        Dim wArqAberto As Short
        Dim Perc As Single
        Dim nrSeq As Short
        Dim nrArq As Short
        Dim nrQtd As Integer
        Dim nrReg As Integer
        ' Each record is forced to the fixed width of 56 characters before it is printed.
        Dim sLinha As New VBLibrary.VB6FixedString(56)

        On Error GoTo Trata_Erros

        ' The date must be valid because every line embeds it as day, month and four digit year,
        ' e.g. 05/03/2024 becomes 05032024.
        If IsDate6(txeDtGeracao.Text) = False Then
            Erro = oErr.CR_Msg(22, vbInformation, "Crítica")
            txeDtGeracao.SetFocus()
            Exit Sub
        End If

        ' Both codes are required only in the state where the rubric 650 frame is enabled.
        If (chkInclAux.Value = 0 AndAlso chkProcRub650.Value = 1) Then

            If Trim(Me.txProv.Text) = "" Then
                Erro = oErr.CR_Msg(48, vbCritical, "Crítica")
                cmdPlst(0).SetFocus()
                Exit Sub
            End If

            If Trim(Me.txDesc.Text) = "" Then
                Erro = oErr.CR_Msg(48, vbCritical, "Crítica")
                cmdPlst(1).SetFocus()
                Exit Sub
            End If


        End If

        wArqAberto = 0
        oCmDialog.DialogTitle = "Salva arquivo Tabelas de Códigos como"
        oCmDialog.Filter = "TABCODIG"
        oCmDialog.FileName = "TABCODIG"
        oCmDialog.InitDir = ""
        ' Cancelling the dialog raises error 32755, which Trata_Erros turns into a silent exit.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2 ' show the save as dialog
        DoEvents6()
        Me.Refresh()
        wFile = oCmDialog.FileName

        ' With either destination option selected, a path whose first character is A or B is
        ' rejected with message 279.
        Letra = Strings.Left(wFile, 1)         'folha pagto INSS: Se <> A, <> B
        If opMgDest(0).Value = True Or opMgDest(1).Value = True Then
            If Letra = "A" Or Letra = "B" Then
                Erro = oErr.CR_Msg(279, vbInformation, "Crítica")
                Exit Sub
            End If
        End If

        If wFile = "" Then Exit Sub

        ' The disk destination starts with extension .001 so later files can replace the last
        ' three characters with the next number.
        If opMgDest(1).Value = True Then
            wFile = wFile & ".001"
        End If


        nrArq = 1
        'abre arquivos de planos quando 
        ArqMagto = FreeFile6(0)
        ' The first file is opened with record length 56, matching the line width.
        FileOpen6(ArqMagto, wFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 56)
        wArqAberto = -1

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' Earlier 'D' and 'E' summary rows of the company are removed so the inserts at the end
        ' replace them.
        Sql = "DELETE FROM INSTRNRTAB WHERE intCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
        Sql = Sql & " AND (intTipo='D' OR intTipo='E')"

        HSIS.BDConexao.Execute(Sql)

        nrQtd = 0 'pega o total possível 
        ' This count uses the same filter as the row query below; the two must match for the
        ' progress percentage to hold.
        Sql = "SELECT count(*) AS C FROM RUBRICA WHERE rubCodEmpresa = '" & Replace(P_EmpRubrica, "'", "''") & "'"
        If chkInclAux.Value = 0 Then
            If chkProcRub650.Value = 1 Then
                Sql = Sql & " AND (rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
            Else
                Sql = Sql & " AND (rubTipo = 'P' OR rubTipo = 'D')"
            End If
        Else
            Sql = Sql & " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D')"
        End If

        dset = HSIS.BDConexao.Execute(Sql, , 0)

        nrQtd = nrQtd + dset.Fields("c").Value

        vrNrSeq = 0
        vrRegDisq = 0

        nrSeq = 0

        ' An empty result is counted as 1 to avoid dividing by zero; with 400 rubrics each printed
        ' line adds 0.25 percent.
        If nrQtd = 0 Then nrQtd = 1
        Perc = 100 / nrQtd


        nrReg = 0 'sera usado para barra progresso

        'prepara barra de progresso
        Erro = CR_fSetProgresso("Portaria INSS/DIREP 42/2003...", 2, "Inicializando... ", "", 0)

        Sql = "SELECT * FROM RUBRICA WHERE rubCodEmpresa = '" & Replace(P_EmpRubrica, "'", "''") & "'"
        If chkInclAux.Value = 0 Then
            If chkProcRub650.Value = 1 Then
                Sql = Sql & " AND (rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
            Else
                Sql = Sql & " AND (rubTipo = 'P' OR rubTipo = 'D')"
            End If
        Else
            Sql = Sql & " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D')"
        End If

        Sql = Sql & " ORDER BY rubCodigoRubrica"
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        ' Jumps straight to the end test, so an empty recordset writes no lines and goes on to the
        ' summary rows.
        GoTo TestaFim

' Builds one record from the current row; for rubric 650 this label runs twice for the same row.
LeReg:
        vrNrSeq = vrNrSeq + 1

        ' dada emissao rubrica
        RegINTb.InNorTbDtAtualiz.Value = Format6(Microsoft.VisualBasic.DateAndTime.Day(CDate(Me.txeDtGeracao.Text)), "0#") & Format6(Microsoft.VisualBasic.DateAndTime.Month(CDate(Me.txeDtGeracao.Text)), "0#") & Format6(Microsoft.VisualBasic.DateAndTime.Year(CDate(Me.txeDtGeracao.Text)), "0#")
        ' remunerações principais ou derivadas
        If (dset.Fields("rubCodigoRubrica").Value = 650 And chkInclAux.Value = 0) Then

            ' RegINTb still holds the previous line's code here. On the first pass for rubric 650
            ' that code normally differs from the discount code, so the discount code is written;
            ' VoltaSql then sees that code and repeats LeReg without moving, and the second pass
            ' writes the earnings code. Example: txDesc 12 and txProv 7 give a line with 012, then
            ' one with 007.
            If Trim(RegINTb.InNorTbCodigo.Value) = Trim(Format6(Me.txDesc.Text, "000")) Then
                RegINTb.InNorTbCodigo.Value = Format6(Me.txProv.Text, "000")
                RegINTb.InNorTbDescr.Value = oLib.CR_fEliminaAcentos(sProv, True)
            Else
                RegINTb.InNorTbCodigo.Value = Format6(Me.txDesc.Text, "000")
                RegINTb.InNorTbDescr.Value = oLib.CR_fEliminaAcentos(sDesc, True)
            End If



        Else
            ' Codes are zero padded to three digits and accents are removed from the description.
            RegINTb.InNorTbCodigo.Value = Format6(dset.Fields("rubCodigoRubrica").Value, "000")
            RegINTb.InNorTbDescr.Value = oLib.CR_fEliminaAcentos("" & dset.Fields("rubDenominacao").Value, True)
        End If
        RegINTbx = RegINTb.InNorTbDtAtualiz.Value
        RegINTbx = RegINTbx & RegINTb.InNorTbCodigo.Value & RegINTb.InNorTbDescr.Value

        ' Single file mode never splits; otherwise a new file is started once the current one
        ' holds 20000 lines.
        If opMgDest(0).Value Then ' tudo em arquivo único
            GoTo grSql
        ElseIf vrRegDisq <> 20000 Then
            GoTo grSql
        End If
        ' Return point 1 brings control back to GrTab1 after the new file is open, so the pending
        ' line is written into the new file.
        Pilha.Push(1)
        GoTo gravaTab1

GrTab1:
        If nrSeq = -1 Then GoTo NaoSQL

' Return point 2 brings control to VoltaSql after the line is printed.
grSql:
        Pilha.Push(2)
        GoTo grSql1

VoltaSql:
        ' Skips MoveNext after the first rubric 650 line so the same row is processed again for
        ' the earnings code.
        If CBool(dset.Fields("rubCodigoRubrica").Value = 650 _
        And Trim(RegINTb.InNorTbCodigo.Value) = Trim(Format6(Me.txDesc.Text, "000"))) Then
            GoTo LeReg
        End If
        dset.MoveNext()

TestaFim:
        If dset.EOF = False Then GoTo LeReg

        ' One 'D' row stores the total line count and, as text, the number of files.
        Sql = "INSERT INTO INSTRNRTAB (intCodEmpresa,intTipo,intNroReg,intTexto) VALUES ("
        Sql = Sql & "'" & Replace(HSIS.CodEmpresa, "'", "''") & "','D'," & vrNrSeq & ",'" & nrArq & "')"
        HSIS.BDConexao.Execute(Sql)

        'somente ao fim do arquivo : grava seq.definitivos itens
grFimArq:

        ' One 'E' row per file, numbered 1 to nrArq, each carrying the total file count.
        For w_NroPar = 1 To nrArq
            Sql = "INSERT INTO INSTRNRTAB (intCodEmpresa,intTipo,intNroReg,intTexto) VALUES ("
            Sql = Sql & "'" & Replace(HSIS.CodEmpresa, "'", "''") & "','E'," & w_NroPar & ",'" & nrArq & "')"
            HSIS.BDConexao.Execute(Sql)

        Next

' Shared exit that closes the file; error handling also resumes here.
FimRot:
        'fecha arquivos de Instruções normativas 
        If wArqAberto = -1 Then
            FileClose6(ArqMagto)
        End If

NaoSQL:

        CR_sResetProgresso()
        Me.Refresh()

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        Exit Sub

Trata_Erros:

        ' 32755 is the dialog cancel error; no file is open yet, so only the pointer is reset.
        If Err.Number = 32755 Then
            Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        '' Inserir erros não catalogados acima
        Erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Portaria INSS/DIREP 42/2003")
        ' Retry repeats the failing statement and Ignore continues after it; any other answer
        ' closes the file through FimRot.
        Select Case Erro
            Case vbRetry : Resume
            Case vbIgnore : Resume Next
        End Select
        Resume FimRot
        Resume

' Closes the full file and opens the next one, e.g. TABCODIG.001 is followed by TABCODIG.002.
gravaTab1:
        ' Fecha arquivo antigo abre novo arquivo mesmo nome com .00x

        If wArqAberto = -1 Then
            FileClose6(ArqMagto)
        End If

        nrSeq = 0
        nrArq = nrArq + 1
        wArqAberto = 0
        If opMgDest(1).Value Then 'Disquete
            wFile = Mid(wFile, 1, Len6(wFile) - 3)
            wFile = wFile & Format6(nrArq, "000")
        End If

        'abre novo arquivo plano
        ArqMagto = FreeFile6(0)
        ' Later files are opened with record length 72, and the per-file line counter starts again
        ' from zero.
        FileOpen6(ArqMagto, wFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 72)

        wArqAberto = -1
        vrRegDisq = 0

        GoTo return_

grSql1:

        ' Prints the record built in LeReg and counts it for the split test and the progress bar.
        sLinha.Value = RegINTbx
        FilePrintLine6(ArqMagto, sLinha.Value)

        ' grava Location da Inconsistência
        vrRegDisq = vrRegDisq + 1

        nrReg = nrReg + 1 'para progresso

        ' Progress is the printed line count times Perc, converted to Short.
        Erro = CR_fSetProgresso("Portaria INSS/DIREP 42/2003...", 1, "Processando...", "", CShort(nrReg * Perc))

return_:

        'desvia conforme tabela selecionada..
        If Pilha.Count = 0 Then Err.Raise(3)
        ' Pops the return point pushed before the jump; an empty stack raises error 3, which goes
        ' to Trata_Erros.
        Select Case Pilha.Pop()

            Case 1
                GoTo GrTab1
            Case 2
                GoTo VoltaSql

        End Select

        Exit Sub

    End Sub
    ''' <summary>
    ''' Both buttons open the same rubric picklist; the index is passed to PL1 so PL1_Change knows
    ''' which field to fill.
    ''' </summary>
    Private Sub cmdPlst_Click(ByRef Index As Short)

        ' Componentes genéricos de Picklist

        Dim wsql As String = ""

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        '
        PL1.DBClasse = HSIS.BDClasse
        'campos genericos
        PL1.DBConexao = HSIS.BDConexao
        PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLst
        PL1.Indice = Index
        '
        Select Case Index
            Case 0, 1
                PL1.Titulo = "Rubricas"
                PL1.Campo1 = "rubCodigoRubrica"
                PL1.Campo2 = "rubDenominacao"
                ' Only rubrics of the payroll company with rubHabilitada 0 or null are offered;
                ' quotes in the company code are doubled so the literal stays intact.
                wsql = "RUBRICA WHERE rubCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
                wsql = wsql & " AND (rubHabilitada=0 or rubHabilitada is Null)"
                PL1.Sql = wsql
                PL1.SqlOrdCod = "ORDER BY rubCodigoRubrica ASC"
                PL1.SqlOrdAlfa = "ORDER BY rubDenominacao ASC"

        End Select

        ' The hourglass set above is restored by PL1_Change or PL1_TrapError.
        PL1.Ativa()

    End Sub
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        ' Tratar os clicks na área do ToolBar


        On Error GoTo Trata_Erro
        ' Cases serão Nomes dos Buttons

        Select Case button.Key
            ' Only the SAI key is handled; it unloads the form.
            Case "SAI"
                Unload6(Me)
        End Select
        Exit Sub

Trata_Erro:
        ' Exibir Erro no Stack
        Dim Erro As Short
        Erro = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)

    End Sub
    ''' <summary>
    ''' Places the form, sets up the toolbar and increments the global count of active generation
    ''' forms, which Form_Unload decrements.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load

        'define local da tela na área 
        Call setaHelpContextID(Me)
        '
        Me.Icon = FMDI.Icon
        Me.Top = 45
        Me.Left = 2000

        '
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        ' Se nao quiser que apareca o sub titulo da TBar e so passar a FALSE
        '
        CRTBAR1.CR_SetBarra("0000000")
        '
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1
        '
    End Sub
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        '
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        'Código para Fechar o Arquivo Aberto
        ' se falhar nao fecha o arquivo
        On Error Resume Next
        ' Errors are ignored from here on, e.g. closing dset when no generation was run.
        ChDrive(HSIS.Drive)

        dset.Close()
        dset = Nothing

        Sql = ""

        DoEvents6()
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1

    End Sub
    ''' <summary>
    ''' Index 0 fills the earnings code and its description and index 1 the discount code; a pick
    ''' with Status false changes nothing.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        If (Status = True) Then
            Select Case Indice
                Case 0
                    Me.txProv.Text = PL1.Retorno1
                    sProv = PL1.Retorno2
                Case 1
                    Me.txDesc.Text = PL1.Retorno1
                    sDesc = PL1.Retorno2
            End Select
        End If
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        ' Picklist errors are reported through the shared error manager.
        oErr.CR_TrataErros(CodErro, Descricao, CRErro80.CRGerenciadorDeErros.CRShowMsg, "Picklist")
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub
    Private Sub txeDtGeracao_GotFocus() Handles txeDtGeracao.GotFocus


        ' Masks the date entry as two, two and four digits.
        Me.txeDtGeracao.Mask = "##/##/####"


    End Sub
End Class
