' Collects the parameters for a MANAD file on a tabbed form: payroll types, picklist codes, date
' masks and a list of responsible persons. Responsible persons live in the vtResp array. NroResp
' counts the saved entries and LocResp is the slot being edited, so there is always one spare slot
' at index NroResp. Picklist buttons set up PL1 with a table, filter and columns per index, and
' PL1_Change sends the chosen values back into fields by that same index. Form_Load and
' Form_Unload raise and lower I_ProcGeracaoAtivo, and dset is a shared recordset that both
' sCarregaTpFol and Form_Unload close.
Option Strict Off
Option Explicit On
Imports VB = VBLibrary.VB6Methods
Imports VBLibrary
Imports VBLibrary.VB6StringMethods
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods
Imports CRLib80.CRBiblioteca
Imports CRCalcUniversal.CRCalMask

Partial Friend Class fManadArqMg1002
    Inherits VBLibrary.VB6Form

    '*****************************************************************
    '** DECLARAÇÕES
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : FORM UTILIZADO PARA ESPECIFICAR OS VALORES EXATOS DA LINHA E DETALHE DA MANAD
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '*****************************************************************
    '*** VARIÁVEIS
    '****

#Region "Windows Form Designer generated code "
#End Region

    '*** SUBROTINAS
    '****


    '******************************************************************************
    '** cmdInclResp_Click
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : CRITICA DADOS DO RESPONSAVEL E INCLUI SEUS DADOS NO VETOR
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub cmdInclResp_Click() Handles cmdInclResp.Click

        ' Holds the CPF value read back from txeCPF so its length and check digits can be tested.
        Dim MsgCt As String


        MsgCt = ""

        ' Checks run in a fixed order, so only the first failing field is reported; each failure
        ' shows a message, switches to tab 2, focuses the field and leaves before anything is
        ' written to vtResp.
        If Trim(txNomeResp.Text) = "" Then
            oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txNomeResp.SetFocus()
            Exit Sub
        End If

        If Trim(txCargo.Text) = "" Then
            oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txCargo.SetFocus()
            Exit Sub
        End If


        ' Validated through FormattedText, so the masked display value, not the raw digits, must
        ' parse as a date.
        If Not IsDate6(txeDtIniServ.FormattedText) Then
            oErr.CR_Msg(22, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txeDtIniServ.SetFocus()
            Exit Sub
        End If

        If Not IsDate6(txeDtFimServ.FormattedText) Then
            oErr.CR_Msg(22, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txeDtFimServ.SetFocus()
            Exit Sub
        End If

        ' A negative day difference means the end precedes the start, e.g. start 10/05 and end
        ' 01/05 gives -9 and is rejected; equal dates give 0 and pass.
        If DateDiff6("d", txeDtIniServ.FormattedText, txeDtFimServ.FormattedText) < 0 Then
            oErr.CR_Msg(238, vbCritical, "Crítica")
            SSTab1.Tab = 2
            txeDtIniServ.SetFocus()
            Exit Sub
        End If

        ' An empty CPF skips the check entirely; 11 characters get a check-digit test; any other
        ' length goes straight to the confirmation prompt, and only a Yes answer lets the entry be
        ' saved.
        If GetTextBoxValue(txeCPF) <> "" Then
            MsgCt = GetTextBoxValue(txeCPF)

            If Len6(MsgCt) = 11 Then
                ' The extra parentheses make MsgCt an expression, so the routine receives a copy
                ' and cannot change the variable.
                If oLib.CR_fCalcDgCPF((MsgCt)) = False Then
                    If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                        SSTab1.Tab = 2
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 2
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        End If

        ' Overwrites the slot at LocResp with the screen values; CGC and CPF are stored from Text,
        ' while the dates are stored from FormattedText.
        vtResp(LocResp).NomeResp = txNomeResp.Text
        vtResp(LocResp).Cargo = txCargo.Text
        vtResp(LocResp).DtIniServ = txeDtIniServ.FormattedText
        vtResp(LocResp).DtFimServ = txeDtFimServ.FormattedText
        vtResp(LocResp).CGC = txeCGC.Text
        vtResp(LocResp).CPF = txeCPF.Text
        vtResp(LocResp).Telefone = txTelefone.Text
        vtResp(LocResp).Fax = txFax.Text
        vtResp(LocResp).EmailResp = txEmailResp.Text

        ' Commits the slot and appends a new blank one. With NroResp=0 and LocResp=0, the data
        ' goes to slot 0, NroResp becomes 1, bounds become 0..1 with Preserve keeping slot 0,
        ' LocResp moves to the empty slot 1, and the display shows 2.
        sLimpaResp()
        NroResp += 1
        ' The counter shown to the user is one-based, while the array index is zero-based.
        txNroResp.Text = NroResp + 1
        ReDim Preserve vtResp(NroResp)
        LocResp = NroResp

    End Sub


    '******************************************************************************
    '** cmdInicResp_Click
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : LIMPA VARIAVEIS PARA GRAVACAO DE UM NOVO RESPONSAVEL
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub cmdInicResp_Click() Handles cmdInicResp.Click

        ' Starts the list over; all entries saved so far are dropped.
        sLimpaResp()
        NroResp = 0
        txNroResp.Text = NroResp + 1
        ' ReDim without Preserve discards every stored responsible person and leaves a single
        ' empty slot 0.
        ReDim vtResp(0)
        LocResp = NroResp


    End Sub


    '******************************************************************************
    '** cmdPLst_Click
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : Picklist do Form
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '**************************************************************
    Private Sub cmdPLst_Click(ByRef Index As Short)

        'VARIÁVEIS
        Dim wSql As String


        ' Index comes from the picklist button array and is passed on to PL1.Indice, so PL1_Change
        ' knows which field receives the result.
        wSql = ""

        ' The hourglass stays on until PL1_Change or PL1_TrapError restores the default cursor.
        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        'INICIALIZA CLASSE DE OBJETOS
        PL1.DBClasse = HSIS.BDClasse
        PL1.DBConexao = HSIS.BDConexao

        'TIPO PICK (S - SIMPLES; M - MÚLTIPLO)
        PL1.Tipo = CRPLst80.crEnumTipoPickList.ptPickListSimples

        'ÍNDICE DE CONTROLE
        PL1.Indice = Index

        ' PL1.Sql holds only the table name and WHERE part; Campo1 is the code column returned in
        ' Retorno1 and Campo2 the description returned in Retorno2.
        Select Case Index

            'CÓDIGOS RUBRICA
            Case 0, 1
                'TÍTULO DO FORM
                PL1.Titulo = "Rubricas"
                ' Indexes 0 and 1 build the same query; PL1_Change sends index 0 to txProv and
                ' index 1 to txDesc.
                PL1.Campo1 = "rubCodigoRubrica"
                PL1.Campo2 = "rubDenominacao"
                'MONTAGEM DA SQL
                wSql = "RUBRICA WHERE rubCodEmpresa='" & P_EmpRubrica & "'"
                'INICLUI O FILTRO A SQL PARA SELECIONAR RUBRICAS NÃO HABILITADAS
                wSql = wSql & " AND (rubHabilitada=0 or rubHabilitada is Null)"
                ' The company code is concatenated straight into the filter, and only rubrics
                ' whose rubHabilitada is 0 or null are listed.
                PL1.Sql = wSql
                ' Rubrics get both code and alphabetical ordering; cases 2 to 4 set only the code
                ' ordering.
                PL1.SqlOrdCod = "ORDER BY rubCodigoRubrica ASC"
                PL1.SqlOrdAlfa = "ORDER BY rubDenominacao ASC"

                'GRUPO DE RUBRICAS E PROVENTO
            Case 2
                'TÍTULO DO FORM
                PL1.Titulo = "Grupos de Rubricas"
                ' Indexes 2 and 3 use identical group queries and differ only in which variables
                ' PL1_Change fills.
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                'SQL COM A DELIMITAÇÃO DOS GrupoS CADASTRADOS
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & P_EmpRubrica & "'"
                'ORDENAÇÃO PARA OS BOTÕES DE ORDENAÇÃO
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"

                'GRUPO DE RUBRICAS E DESCONTO
            Case 3
                'TÍTULO DO FORM
                PL1.Titulo = "Grupos de Rubricas"
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                'SQL COM A DELIMITAÇÃO DOS GrupoS CADASTRADOS
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & P_EmpRubrica & "'"
                'ORDENAÇÃO PARA OS BOTÕES DE ORDENAÇÃO
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"

                'TIPO DE PLANO DE CONTAS
            Case 4
                'TÍTULO DO FORM
                PL1.Titulo = "Tipos de Plano de Contas"
                ' The filter keeps only plan types whose tplHabilitado is null or 0, scoped by
                ' P_EmpPlnContbl rather than P_EmpRubrica.
                PL1.Campo1 = "tplCodPlanoContas"
                PL1.Campo2 = "tplDenominacao"
                'MONTAGEM DA SQL
                PL1.Sql = "TIPO_PLANO WHERE tplCodEmpresa='" & P_EmpPlnContbl & "' AND (tplHabilitado Is Null or tplHabilitado = 0)"
                PL1.SqlOrdCod = "ORDER BY tplCodPlanoContas ASC"

                'GRUPO DO GRPS
            Case 5
                'TÍTULO DO FORM
                PL1.Titulo = "Grps"
                ' This case filters by HSIS.CodEmpresa instead of one of the P_Emp variables used
                ' by the other cases.
                PL1.Campo1 = "grpCodGRPS"
                PL1.Campo2 = "grpDenominacao"
                'SQL COM A DELIMITAÇÃO DOS GrupoS CADASTRADOS
                PL1.Sql = "GPRS WHERE grpCodEmpresa='" & HSIS.CodEmpresa & "'"
                'ORDENAÇÃO PARA OS BOTÕES DE ORDENAÇÃO
                PL1.SqlOrdCod = "ORDER BY grpCodGRPS ASC"
                PL1.SqlOrdAlfa = "ORDER BY grpDenominacao ASC"

        End Select

        ' Opens the picklist with the settings above; the choice comes back through PL1_Change.
        PL1.Ativa()

    End Sub


    '******************************************************************************
    '** CRTBAR1_Clicado
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : EVENTOS DE CLIQUE DOS BOTÕES DO CRTBAR1
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado

        ' Any error in the toolbar handling jumps to L0 to be reported.
        On Error GoTo L0

        ' Only the exit key is acted on; every other button key falls through to Exit Sub.
        Select Case button.Key

            'SAIR
            Case "SAI"
                ' Unloading raises Form_Unload, which closes dset and lowers I_ProcGeracaoAtivo.
                Unload6(Me)
                Exit Sub

        End Select

        Exit Sub

L0:
        Dim Errado As Short
        ' The value returned by the error display is stored but not used afterwards.
        Errado = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)

    End Sub


    '******************************************************************************
    '** cmdProximo_Click
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : CRITICA DADOS DO RESPONSAVEL E SALVA DADOS NO VETOR PARA APOS PODER NAVEGAR 
    '**             : ENTRE RESPONSAVEIS
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub cmdProximo_Click() Handles cmdProximo.Click

        ' Uses the same validation sequence as cmdInclResp_Click, so both buttons accept and
        ' reject the same input.
        Dim MsgCt As String


        MsgCt = ""

        If Trim(txNomeResp.Text) = "" Then
            oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txNomeResp.SetFocus()
            Exit Sub
        End If

        If Trim(txCargo.Text) = "" Then
            oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txCargo.SetFocus()
            Exit Sub
        End If

        If Not IsDate6(txeDtIniServ.FormattedText) Then
            oErr.CR_Msg(22, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txeDtIniServ.SetFocus()
            Exit Sub
        End If

        If Not IsDate6(txeDtFimServ.FormattedText) Then
            oErr.CR_Msg(22, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txeDtFimServ.SetFocus()
            Exit Sub
        End If

        If DateDiff6("d", txeDtIniServ.FormattedText, txeDtFimServ.FormattedText) < 0 Then
            oErr.CR_Msg(238, vbCritical, "Crítica")
            SSTab1.Tab = 2
            txeDtIniServ.SetFocus()
            Exit Sub
        End If

        If GetTextBoxValue(txeCPF) <> "" Then
            MsgCt = GetTextBoxValue(txeCPF)

            If Len6(MsgCt) = 11 Then
                If Not oLib.CR_fCalcDgCPF((MsgCt)) Then
                    If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                        SSTab1.Tab = 2
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 2
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        End If

        ' Saves the current slot in place without changing NroResp, so the entry can be edited
        ' before moving on.
        vtResp(LocResp).NomeResp = txNomeResp.Text
        vtResp(LocResp).Cargo = txCargo.Text
        vtResp(LocResp).DtIniServ = txeDtIniServ.FormattedText
        vtResp(LocResp).DtFimServ = txeDtFimServ.FormattedText
        vtResp(LocResp).CGC = txeCGC.Text
        vtResp(LocResp).CPF = txeCPF.Text
        vtResp(LocResp).Telefone = txTelefone.Text
        vtResp(LocResp).Fax = txFax.Text
        vtResp(LocResp).EmailResp = txEmailResp.Text

        ' Advances only while a later slot exists. With NroResp=2, slot 0 moves to 1 and slot 1
        ' moves to the blank slot 2; at slot 2 the fields stay as they are.
        If LocResp < NroResp Then
            LocResp += 1
            txNomeResp.Text = vtResp(LocResp).NomeResp
            txCargo.Text = vtResp(LocResp).Cargo
            ' Dates are restored through Text, and the stored strings are the formatted values
            ' saved earlier.
            txeDtIniServ.Text = vtResp(LocResp).DtIniServ
            txeDtFimServ.Text = vtResp(LocResp).DtFimServ
            txeCGC.Text = vtResp(LocResp).CGC
            txeCPF.Text = vtResp(LocResp).CPF
            txTelefone.Text = vtResp(LocResp).Telefone
            txFax.Text = vtResp(LocResp).Fax
            txEmailResp.Text = vtResp(LocResp).EmailResp
            ' Shows the new position one-based, e.g. LocResp 1 displays 2.
            txNroResp.Text = LocResp + 1
        End If

    End Sub


    '******************************************************************************
    '** cmdSelTodos_Click
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : ROTINA DE SELEÇÃO DE TODOS OS TIPOS DE FOLHA DISPONÍVEIS NA CLASSE
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub cmdSelTodos_Click() Handles cmdSelTodos.Click

        'VARIÁVEIS
        Dim X As Short

        ' Marks every row of lstTpFol as selected; an empty list does nothing.
        For X = 0 To lstTpFol.ListCount - 1
            lstTpFol.set_Selected(X, True)
        Next X

    End Sub


    '******************************************************************************
    '** Form_Load
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : Carrega objetos no Form
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub Form_Load() Handles MyBase.Load


        'VARIÁVEIS LOCAIS
        Dim Parm As String
        'POSICIONA O HELPCONTEXTID
        setaHelpContextID(Me)

        'SETA O ICONE DO APLICATIVO NO FORM
        Me.Icon = fMDI.Icon
        ' Fixed position relative to the parent window.
        Me.Top = 45
        Me.Left = 45

        'BARRA DE BOTÕES
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)

        'SETA AÇÃO NO TOOLBAR
        Parm = "0000000"
        ' The toolbar button state is set from this flag string.
        CRTBAR1.CR_SetBarra(Parm)

        'INICIALIZA CLASSE DE OBJETOS
        With oMan
            ' oMan and oEstCUs share the application connection and database type from HSIS.
            .BD = HSIS.BDConexao
            .BDEsquema = ""
            .TipoBanco = HSIS.BDClasse
        End With

        With oEstCUs
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        'CARREGA DADOS COMBOS
        sCarregaTpFol(lstTpFol)
        oModObj.CR_sCarregaFiliais(cbFilial, 0)

        'INICIALIZA VARIÁVEL DE DADOS DO RESPONSAVEL
        ReDim vtResp(0)
        NroResp = 0
        LocResp = 0
        txNroResp.Text = LocResp + 1

        'INCLUSAO DO PLANO ALTERNATIVO SOMENTE PARA DETERMINADO TIPO DE SOFTWARE.
        If HSIS.CustomID = "CST0003" Then
            chkAlternativa.Visible = True
            Frame14.Height = 2300
        End If

        '**********************************
        '** DEFINE MASCARAS PADRAO SISTEMA
        '*********************************
        If oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            oErr.CR_Msg(30, , "Crítica")
            cmdGeraArquivo.Enabled = False
            ' Every exit path raises the counter, so the decrement in Form_Unload always has a
            ' matching increment.
            I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1
            Exit Sub
        End If
        txeCGC.Mask = CGCMask

        ' Same failure handling as the CGC mask; on success CPFMask becomes the mask of txeCPF.
        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            oErr.CR_Msg(32, , "Crítica")
            cmdGeraArquivo.Enabled = False
            I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1
            Exit Sub
        End If
        txeCPF.Mask = CPFMask

        sCarregaTpPess(lstTpPes, 2)

        ' The normal path raises the counter once, just like the early exits.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

        'ALTERA O CURSOR DO MOUSE
        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Errors are ignored so that closing a dset that is Nothing or already closed cannot stop
        ' the unload or skip the decrement.
        On Error Resume Next

        ChDrive(HSIS.Drive)

        'FECHA OS OBJETOS CRIADOS
        dset.Close()
        ' dset is the shared recordset also used by sCarregaTpFol.
        dset = Nothing

        Sql = ""
        DoEvents6()

        'ALTERA O CURSOR DO MOUSE
        MousePointer = VBRUN.MousePointerConstants.vbDefault

        ' Balances the single increment made in Form_Load.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1

    End Sub


    '******************************************************************************
    '** sCarregaTpFol
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES  : ROTINA DE CARGA DO COMBO QUE LISTA OS TIPOS DE FOLHAS - ARQUIVO CCPX
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub sCarregaTpFol(ByRef pLstTpFol As VBLibrary.VB6ListBox)

        'VARIAVEIS
        Dim Comando As String
        ' Counts the rows loaded, then sizes vtTpFol and vtTpFolManad.
        Dim Indice As Short
        Indice = 0
        Comando = ""

        On Error GoTo L1

        'MONTA COMANDO SQL
        Comando = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa = '" & P_EmpTpFolha & "'"

        'CRIA E DEFINE RECORDSET
        dset = HSIS.BDConexao.Execute(Comando)
        ' An empty result adds nothing to the list and does not resize either array.
        If Not dset.EOF Then
            Indice = 0

            Do While Not dset.EOF

                ' The format "00\.00" treats the dot as a literal, so code 102 shows as "01.02".
                ' With option 2 selected, a non-null tflIdFolha3 adds a suffix, e.g. "01.02 - Name
                ' (Tp: 5)".
                If opCodFolManad(2).Value Then
                    pLstTpFol.AddItem(Format6(dset!tflCodFolha, "00\.00") & " - " & dset!tflDenominRotina & If(Not IsDBNull(dset!tflIdFolha3), " (Tp: " & dset!tflIdFolha3 & ")", ""), -1)
                Else
                    '** CARREGA LISTA DE TIPOS DE FOLHAS
                    pLstTpFol.AddItem(Format6(dset!tflCodFolha, "00\.00") & " - " & dset!tflDenominRotina, -1)
                End If

                Indice = Indice + 1
                dset.MoveNext()

            Loop

            ' The upper bound equals the row count, so three rows give indexes 0 to 3.
            ReDim vtTpFol(Indice)
            ReDim vtTpFolManad(Indice)

        End If

' Reached on success and through Resume L0 after errors, so the recordset is always released here.
L0:
        If dset IsNot Nothing Then dset.Close()
        dset = Nothing
        Comando = ""

        Exit Sub

L1:
        ' The error routine's answer chooses the recovery: 4 retries the failing statement, 5
        ' skips it, and any other value goes to cleanup.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Cód. Folhas")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume L0


    End Sub


    '*** FUNCTIONS

    '******************************************************************************
    '** lstTpFol_Click
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES  : ROTINA DE ATUALIZAÇÃO DO DESCRITOR DA LISTA QUANDO UMA DADA LINHA DO LISTBOX
    '**              : É SELECIONADA. ISTO VISA GRAVAR DADOS SOBRE O MESMO LOCALMENTE NO SISTEMA, PARA QUE
    '**              : INFORMAÇÕES DOS CÓDIGOS DE FOLHA MANAD E DESCRITORES DE TIPO DE FOLHA (NOSSOS TIPOS PESSOAIS)
    '**              : AS TORNEM CONHECIDAS PARA FUTURAS OPERAÇÕES (NOSSA).
    '******************************************************************************
    Private Sub lstTpFol_Click() Handles lstTpFol.Click


        'VARIÁVEIS
        Dim Pos As Short


        '** VERIFICA POSICAO
        Pos = InStr(lstTpFol.Text, "(Tp:")
        ' Strips a " (Tp: ...)" suffix. In "ab (Tp: 3)", Pos is 4, so Mid with length 2 returns
        ' "ab", dropping the space before the parenthesis.
        If (Pos > 0) Then
            txFolha.Text = Mid(lstTpFol.Text, 1, Pos - 2)
        Else
            txFolha.Text = lstTpFol.Text
        End If
        ' Lin records the row that txCodManad_KeyPress later rewrites; it is -1 when no row is
        ' selected.
        Lin = lstTpFol.ListIndex
        ' Cleared so a code typed earlier for another row is not applied to this one.
        txCodManad.Text = ""

    End Sub

    Private Sub opCodFolManad_Click(ByRef Index As Short)

        ' The list is cleared first, otherwise the reload would append duplicate rows.
        lstTpFol.Clear()
        sCarregaTpFol(lstTpFol)

    End Sub

    Private Sub opCrIdent_Click(ByRef Index As Short)

        ' Option 0 enables the opEnqFol choices with option 0 as the default; any other index
        ' clears and disables them and both payment checkboxes.
        If Index = 0 Then
            frEnqFol.Enabled = True
            opEnqFol.Item(0).Enabled = True
            opEnqFol.Item(1).Enabled = True
            opEnqFol.Item(0).Value = True
            chkPagtoAnterior.Enabled = True
            chkPagtoPosterior.Enabled = True
        Else
            opEnqFol.Item(0).Value = False
            opEnqFol.Item(1).Value = False
            opEnqFol.Item(0).Enabled = False
            opEnqFol.Item(1).Enabled = False

            chkPagtoAnterior.Value = VBRUN.CheckBoxConstants.vbUnchecked
            chkPagtoPosterior.Value = VBRUN.CheckBoxConstants.vbUnchecked

            chkPagtoAnterior.Enabled = False
            chkPagtoPosterior.Enabled = False
            frEnqFol.Enabled = False
        End If

    End Sub


    '******************************************************************************
    '** PL1_Change
    '** ----------------------------------------------------------------------------------------------------------------------------------------------
    '** OBSERVACOES : Retorno da Picklist do Form
    '** ----------------------------------------------------------------------------------------------------------------------------------------
    '**************************************************************
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

        'VERIFICA O STATUS DE RETORNO
        If Status = True Then

            ' Indice matches the index given in cmdPLst_Click. Cases 2 to 4 keep the code in a
            ' variable and show only the description.
            Select Case Indice

                'CÓDIGOS PROVENTOS E DESCONTOS
                Case 0
                    txProv.Text = PL1.Retorno1
                Case 1
                    txDesc.Text = PL1.Retorno1
                Case 2
                    vrCodGrupo = PL1.Retorno1
                    txDenomGrupo.Text = PL1.Retorno2
                Case 3
                    vrCodGrupoCtb = PL1.Retorno1
                    txGrpCtb.Text = PL1.Retorno2
                Case 4
                    txTpPlano.Text = PL1.Retorno2
                    vrTpPlano = PL1.Retorno1
                Case 5
                    ' Choosing a GRPS code also selects the third opAbrang option.
                    txCodGRPS.Text = PL1.Retorno1
                    opAbrang(2).Value = True
            End Select

        End If

        ' The cursor is restored whether or not a value was chosen.
        MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub

    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError

        ' Picklist errors are reported here and the hourglass set in cmdPLst_Click is cleared.
        oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub


    Private Sub txCodManad_KeyPress(ByRef KeyAscii As Short) Handles txCodManad.KeyPress

        'INDICE DO ITEM SELECIONADO
        If KeyAscii = 13 Then
            If Trim(txCodManad.Text) <> "" Then
                lstTpFol.set_List(Lin, txFolha.Text & " (Tp: " & txCodManad.Text & ")")
            Else
                lstTpFol.set_List(Lin, txFolha.Text)
            End If
        End If

    End Sub

    Private Sub txeDataFinal_GotFocus() Handles txeDataFinal.GotFocus

        ' The date mask is applied on entry to the field.
        txeDataFinal.Mask = "##/##/####"

    End Sub

    Private Sub txeDataInicio_GotFocus() Handles txeDataInicio.GotFocus

        txeDataInicio.Mask = "##/##/####"

    End Sub

    Private Sub SSTab1_TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSTab1_TabPage2.Click

    End Sub


End Class
