' Builds the RAIS output for a worker and branch: it finds the contractual salary, job and CBO
' code in force at a search date, loads branch address and phone data, and writes prepared
' fixed-width records to an open file. The methods pass results through form-level fields rather
' than return values; for example, salContr, cboColab and the address fields are set for later
' record building, and dsetrat must already sit on the current worker. Form_Load attaches the
' shared database connection to the helper objects and raises the active-generation counter, and
' Form_Unload releases them and lowers it. Lookups return 0 on success and -1 on failure. Their
' error handlers let CR_TrataErros choose: 4 retries the failing statement, 5 moves to the next
' one, and anything else returns -1.
Option Strict Off
Option Explicit On

Imports VBLibrary
Imports CRToolbar80
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Friend Class f77Rais2015AvPrj
	Inherits VB6Form

    '-------------------------------------------------------------------------------------
    '   Obtem Salario Contratual do Trabalhador
    '-------------------------------------------------------------------------------------
    Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short
        Dim dsetSal As ADODB.Recordset
        Dim vCodCargo As Object
        Dim vCodEmp As String
        vCodCargo = Nothing
        vCodEmp = ""
        On Error GoTo raisGetSalContr_Err
        ' Reset first so that any failure path leaves 0 rather than the previous worker's salary.
        salContr = 0
        ' The history holds only changes on or before the search date, newest first, so the first
        ' row is the salary in force then. For example, with changes in January and June and a
        ' search date in March, the January row comes first.
        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND DataAlteracao <= " & oLib.CR_FormatData(pdtFimPesq, HSIS.BDClasse)
        Sql = Sql & " ORDER BY DataAlteracao DESC"
        dsetSal = HSIS.BDConexao.Execute(Sql, , 0)
        '   Pega Salario Contratual Vigente na Data de Pesquisa
        If Not dsetSal.EOF Then
            If Not IsDbNull(dsetSal.Fields("ValorSalario").Value) Then
                salContr = CDbl(oLib.CR_fFormataValor(0 & dsetSal.Fields("ValorSalario").Value))
                ' A zero salary in the history falls back to the financial-record lookup, and a -1
                ' from that lookup aborts this function with -1.
                If salContr = 0 Then
                    If (fGetSalFichaFinanc(pdtFimPesq)) = -1 Then
                        fGetSalContr = -1
                        GoTo huExit
                    End If
                    salContr = salContrFF
                End If
            Else
                If (fGetSalFichaFinanc(pdtFimPesq)) = -1 Then
                    fGetSalContr = -1
                    GoTo huExit
                End If
                salContr = salContrFF
            End If
        Else
            ' With no history row at all, the financial-record value is used, and if that is still
            ' 0, the pffValorSalario of the current worker row is used; this last fallback exists
            ' only in this branch.
            If (fGetSalFichaFinanc(pdtFimPesq)) = -1 Then
                fGetSalContr = -1
                GoTo huExit
            End If
            salContr = salContrFF
            If salContr = 0 Then
                salContr = CDbl(oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value))
            End If
        End If
        '   Pega o Cargo Vigente na DataFim
        If Not dsetSal.EOF Then
            vCodCargo = IIf(IsDbNull(dsetSal.Fields("CodCargo").Value) = False, dsetSal.Fields("CodCargo").Value, 0)
            If vCodCargo = 0 Then
                If cargoFF <> "" Then
                    vCodCargo = cargoFF
                Else
                    vCodCargo = IIf(IsDbNull(dsetrat.Fields("pffCodCargo").Value) = False, dsetrat.Fields("pffCodCargo").Value, 0)
                End If
            End If
        Else
            If cargoFF <> "" Then
                vCodCargo = cargoFF
            Else
                vCodCargo = IIf(IsDbNull(dsetrat.Fields("pffCodCargo").Value) = False, dsetrat.Fields("pffCodCargo").Value, 0)
            End If
        End If
        '   Verifica se é para pegar Cargo da Filial Móvel
        If P_EmpCargo = "000" Then
            vCodEmp = "000"
        Else
            If Not dsetSal.EOF Then
                If Not IsDbNull(dsetSal.Fields("CodEmpresa").Value) Then
                    vCodEmp = "" & dsetSal.Fields("CodEmpresa").Value
                Else
                    vCodEmp = sCodEmp
                End If
            Else
                vCodEmp = sCodEmp
            End If
        End If
        ' Single quotes are doubled so that the values stay inside their SQL literals; CStr is
        ' needed because the job code may still be the numeric 0.
        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & Replace(CStr(vCodCargo), "'", "''") & "'"
        Sql = Sql & " AND CodEmpresa = '" & Replace(vCodEmp, "'", "''") & "'"
        ' The history recordset is closed before the variable is reused for the job query.
        dsetSal.Close()
        dsetSal = Nothing
        dsetSal = HSIS.BDConexao.Execute(Sql, , 0)
        If Not dsetSal.EOF Then
            ' cboColab becomes "0" both when no job row matches and when its CodCBO is null.
            cboColab = IIf((IsDbNull(dsetSal.Fields("CodCBO").Value)), "0", dsetSal.Fields("CodCBO").Value)
        Else
            cboColab = "0"
        End If
        fGetSalContr = 0
huExit:
        ' Both the success and the failure paths pass through here, so the recordset is closed and
        ' the shared Sql text is cleared either way.
        If Not dsetSal Is Nothing Then dsetSal.Close()
        dsetSal = Nothing
        Sql = ""
        Exit Function
raisGetSalContr_Err:
        ' The message names the person code and the external registration so that the failing
        ' worker can be identified.
        Select Case oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGetSalContr = -1
        Resume huExit
    End Function

    '-------------------------------------------------------------------------------------
    '   Grava arquivo RAIS
    '-------------------------------------------------------------------------------------
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short
        ' A fixed-length buffer pads shorter text with spaces and cuts longer text, so every line
        ' written is 551 characters wide.
        Dim Registro As New VB6FixedString(551)
        On Error GoTo GravaRAIS_Err
        ' pTpReg picks which prepared text (Reg0Tx, Reg1Tx, Reg2Tx, Reg9Tx) goes to ArqMagto,
        ' which must already be open. Only types 1 and 2 add to the running totals; any other
        ' value writes nothing and still returns 0.
        Select Case pTpReg
            Case 0 'Reg 00
                Registro.Value = Reg0Tx
                FilePrintLine6(ArqMagto, Registro.Value)
            Case 1 'Reg 01
                Registro.Value = Reg1Tx
                FilePrintLine6(ArqMagto, Registro.Value)
                vr_Tp1_Tot += 1
            Case 2 'Reg 02
                Registro.Value = Reg2Tx
                FilePrintLine6(ArqMagto, Registro.Value)
                vr_Tp2_Tot += 1
            Case 9 'Reg 99
                Registro.Value = Reg9Tx
                FilePrintLine6(ArqMagto, Registro.Value)
        End Select
        fGravaRAIS = 0
GravaRAIS_Exit:
        Exit Function
GravaRAIS_Err:
        Select Case oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Gravação RAIS")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGravaRAIS = -1
        Resume GravaRAIS_Exit

    End Function

    '-------------------------------------------------------------------------------------
    '   Click em Relatorio Espelho
    '-------------------------------------------------------------------------------------
    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click

        ' The hourglass covers the opening of the mirror report form, which is shown modeless;
        ' Refresh repaints before the pointer is restored.
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        f76RaisEspImp.Show(0, Nothing)
        Refresh()
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    '-------------------------------------------------------------------------------------
    '   Fechar Tela
    '-------------------------------------------------------------------------------------
    Private Sub CRTBAR1_Clicado(ByVal button As VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo CRTBAR1_Err
        ' Only the "SAI" key is handled, and unloading runs Form_Unload, which undoes the setup
        ' done in Form_Load.
        Select Case button.Key
            Case "SAI" : Unload6(Me)
        End Select
CRTBAR1_End:
        Exit Sub
CRTBAR1_Err:
        Dim x As Short
        ' Any error here is just shown to the user as critical; the sub then ends.
        x = oErr.CR_ExibeErros(VB.Err.Number, VB.Err.Description, vbCritical, "Operação", 0)
    End Sub

    '-------------------------------------------------------------------------------------
    '   Carrega Formulário
    '-------------------------------------------------------------------------------------
    Private Sub Form_Load() Handles MyBase.Load
        CR77Lib.setaHelpContextID(Me)
        '   Ativar ícone de controle da tela
        Icon = FMDI.Icon
        '   Posicionar tela na área visível
        Top = 50
        Left = 200
        '-------------------------------------------------------------
        '   Configurações da Barra de Toolbar
        '-------------------------------------------------------------
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")
        'Instancia o Objeto de Estrutura Extra Cadastro da 77Lib
        With oEstCUs
            ' All three helper objects get the same connection and database type, so their SQL
            ' matches the form's own queries.
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With
        oRais = New oRais
        With oRais
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With
        oRaisTrab = New oRaisTrab
        With oRaisTrab
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With
        'Não permite gerar o arquivo global caso o usuário tenha restrição
        If CR77Lib.oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If
        sCodEmp = HSIS.CodEmpresa
        lblRacaCor.Caption = ""
        opTpPess(0).Value = True
        ' The first person-type option is selected, and the list is preloaded with type 4.
        sCarregaTpPess(lstTpPes, 4) 'Empregados
        ' The mirror report button and its frame show only for this custom ID.
        If HSIS.CustomID = "CST0004" Then
            cmdRelEsp.Visible = True
            ShpEspelho.Visible = True
        Else
            cmdRelEsp.Visible = False
            ShpEspelho.Visible = False
        End If
        ' The increment comes before the mask checks, so even when a check below exits early, the
        ' decrement in Form_Unload still balances it.
        CR77Lib.I_ProcGeracaoAtivo += 1
        Dim resp As Short
        '   CGC
        resp = CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat)
        If resp > 0 Then
            Call CR77Lib.oErr.CR_Msg(30, vbOKOnly + vbInformation, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCGC.Mask = CGCMask
        End If
        '   CEI
        resp = CR77Lib.oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat)
        If resp > 0 Then
            Call CR77Lib.oErr.CR_Msg(31, vbOKOnly + vbInformation, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCEI.Mask = CEImask
        End If
        resp = CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat)
        If resp > 0 Then
            Call CR77Lib.oErr.CR_Msg(32, vbOKOnly + vbInformation, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCPF.Mask = CPFMask
            txeCpfRespEntrega.Mask = CPFMask
        End If
        '   Cod Municipio IBGE
        resp = CR77Lib.oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat)
        If resp > 0 Then
            Call CR77Lib.oErr.CR_Msg(34, vbOKOnly + vbInformation, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCodMunIBGE.Mask = CodMnIBGEmask
        End If
        'Auditoria Registra abertura
        CR77Lib.oAudit.CR_Registra("RAIS")
    End Sub

    '-------------------------------------------------------------------------------------
    '   Encerra Formulário
    '-------------------------------------------------------------------------------------
    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' Errors are ignored so that every release and the counter decrement still run if one step
        ' fails.
        On Error Resume Next
        ' Switches back to the drive stored in HSIS.Drive.
        ChDrive(HSIS.Drive)
        dset = Nothing
        dsetvt = Nothing
        dsetrat = Nothing
        dsetrai = Nothing
        oRais = Nothing
        oRaisTrab = Nothing
        oEstCUs = Nothing
        DoEvents6()
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        CR77Lib.I_ProcGeracaoAtivo -= 1
    End Sub

    '--------------------------------------------------------------------
    '   Pesquisa os dados da filial
    '--------------------------------------------------------------------
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short
        Dim Sql As String = ""
        Dim Result As Short
        Dim Posi As Short
        Dim nTel, Msg As String
        Dim ix As Short
        Dim dsetfil As ADODB.Recordset
        Dim CodEmp As String = ""

        On Error GoTo PesqFil_Err
        ' Text fields default to a single space and numeric ones to "0", so an early failure
        ' leaves placeholders rather than stale branch data.
        rua = " "
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cdmunic = "0"
        cidade = " "
        estado = " "
        DDDTelefone = "0"
        NroTelefone = "0"
        '   Monta Sql e abre dset
        ' Se não é para gerar o arquivo global, pega a filial correta
        CodEmp = sCodEmp
        ix = 0
PesqFil_RefazSql:
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(CodEmp, "'", "''") & "'"
        Sql = Sql & " AND filNroFilial = " & PNroFilial
        dsetfil = HSIS.BDConexao.Execute(Sql, , 0)
        ' Without unified processing, a missing branch shows message 378 and returns -1.
        If dsetfil.EOF Then
            If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                Result = oErr.CR_Msg(378, 16, "Crítica")
                fPesqFil = -1
                GoTo PesqFil_Exit
            Else
                ' Each retry takes the next company in tbEmpUnif and jumps back to the query. ix
                ' survives the jump, so the loop resumes at ix+1, starting from index 1. For
                ' example, with bound 3 it tries 1, 2 and 3, then skips the loop body and reports
                ' the missing branch.
                For ix = ix + 1 To UBound6(tbEmpUnif, 1)
                    CodEmp = tbEmpUnif(ix)
                    dsetfil.Close()
                    dsetfil = Nothing
                    GoTo PesqFil_RefazSql
                Next
                MsgBox6("Filial inexistente no Cadastro de Filiais! RAIS - PesquisaFilial " & CodEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
                GoTo PesqFil_Exit
            End If
        Else
            ' The street is prefixed with the description of the address type code, taken from the
            ' TPLOGRAD table.
            rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetfil.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & dsetfil.Fields("filEndRua").Value
            numero = dsetfil.Fields("filEndNumero").Value
            complem = dsetfil.Fields("filEndComplem").Value
            bairro = dsetfil.Fields("filEndBairro").Value
            cep = dsetfil.Fields("filEndCEP").Value
            cdmunic = dsetfil.Fields("filCodMunIBGE").Value
            cidade = dsetfil.Fields("filEndCidade").Value
            estado = dsetfil.Fields("filEndEstado").Value
            ' The phone must look like "area-number" with both parts numeric; for example,
            ' "11-5555" gives area "11" and number "5555". A missing hyphen or a non-numeric part
            ' shows message 374 and returns -1.
            nTel = Trim(dsetfil.Fields("filTelefone").Value)
            Posi = InStr(nTel, "-")
            If Posi = 0 Then
                Msg = "RAIS Filial: " & PNroFilial
                Result = oErr.CR_Msg(374, 16, Msg)
                fPesqFil = -1
                GoTo PesqFil_Exit
            ElseIf Not IsNumeric6(Mid(nTel, 1, Posi - 1)) Then
                Msg = "RAIS Filial: " & PNroFilial
                Result = oErr.CR_Msg(374, 16, Msg)
                fPesqFil = -1
                GoTo PesqFil_Exit
            ElseIf Not IsNumeric6(Mid(nTel, Posi + 1, Len6(nTel))) Then
                Msg = "RAIS Filial: " & PNroFilial
                Result = oErr.CR_Msg(374, 16, Msg)
                fPesqFil = -1
                GoTo PesqFil_Exit
            End If
            DDDTelefone = Mid(nTel, 1, Posi - 1)
            ' Mid with the full length takes everything after the hyphen.
            NroTelefone = Mid(nTel, Posi + 1, Len6(nTel))
            fPesqFil = 0
        End If
PesqFil_Exit:
        ' The branch recordset is closed on every exit, including the error paths.
        If Not dsetfil Is Nothing Then dsetfil.Close()
        dsetfil = Nothing
        Sql = ""
        Exit Function
PesqFil_Err:
        ' The branch number is included in the error text to identify which lookup failed.
        Result = oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "RAIS Filial: " & PNroFilial)
        Select Case Result
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqFil = -1
        Resume PesqFil_Exit

    End Function

End Class
