' Part of a form that builds a fixed-width record file. It looks up a person's contractual salary,
' job code and CBO code from salary history, falling back to financial-sheet values. It also loads
' branch address and phone data and writes record lines of types 0, 1, 2 and 9 to the open output
' file. Results pass through shared form-level variables such as salContr, cboColab, rua and
' DDDTelefone, and each function returns 0 on success or -1 on failure. Form_Load increments a
' shared active-generation counter, and Form_Unload decrements it only when this instance's guard
' flag is set.
Imports ADODB
Imports VB6 = VBLibrary

Partial Friend Class f77Rais2012
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' True only once Form_Load has reached the increment of I_ProcGeracaoAtivo, so unload
    ''' decrements once and never after an early exit from Load.
    ''' </summary>
    Private bGeracaoContada As Boolean

    'variáveis exclusivas desta função
    'Conexão ao BD

    '=====================================
    ' Busca o Salário Contratual do Colab
    '=====================================
    Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short

        Dim dsetSal As Recordset
        Dim codcargo As Object = Nothing
        Dim sCodEmpresa As String = ""

        On Error GoTo TrataErro

        ' Reset first so a previous person's salary never carries over into this lookup.
        salContr = 0

        '    Pesquisa na Historico Salário pela data de fim do mês pesquisado,
        '    para obter o salario contratual
        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        ' Only changes up to the end date are read, newest first, so the first row is the salary
        ' in effect then; with changes on 1 Mar and 1 Sep and an end date of 31 Dec, the Sep row
        ' comes first.
        Sql = Sql & " AND DataAlteracao <= " & oLib.CR_FormatData(CStr(pdtFimPesq), HSIS.BDClasse)
        Sql = Sql & " ORDER BY DataAlteracao DESC"
        dsetSal = HSIS.BDConexao.Execute(Sql, , 0)
        ' Fallback order: a nonzero history value, then salContrFF from fGetSalFichaFinanc. Only
        ' when no history row exists and salContrFF is 0 is pffValorSalario from dsetrat used, so
        ' a history row with a 0 or null value can end with salContr = 0.
        If Not dsetSal.EOF Then
            If Not IsDBNull(dsetSal.Fields("ValorSalario").Value) Then
                ' Prefixing "0" keeps the text numeric when the field holds an empty string.
                salContr = CDbl(oLib.CR_fFormataValor(0 & dsetSal.Fields("ValorSalario").Value))
                If salContr = 0 Then
                    ' A -1 from the financial-sheet lookup aborts the whole function with -1,
                    ' leaving cboColab as it was.
                    If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                        fGetSalContr = -1
                        GoTo FIM
                    End If
                    salContr = salContrFF
                End If
            Else
                If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                    fGetSalContr = -1
                    GoTo FIM
                End If
                salContr = salContrFF
            End If
        Else
            If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                fGetSalContr = -1
                GoTo FIM
            End If
            salContr = salContrFF
            If salContr = 0 Then
                salContr = CDbl(oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value))
            End If

        End If

        '------ atualizar o cargo da rotina de anual------------------- 
        If Not dsetSal.EOF Then
            ' Job code comes from history. A null or 0 there falls back to cargoFF when set, then
            ' to pffCodCargo, and to 0 when that is null too; without a history row the chain
            ' starts at cargoFF.
            codcargo = If(IsDBNull(dsetSal.Fields("CodCargo").Value), 0, dsetSal.Fields("CodCargo").Value)
            If codcargo = 0 Then
                If cargoFF <> "" Then  'tp1
                    codcargo = cargoFF
                Else
                    codcargo = If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
                End If
            End If
        Else
            If cargoFF <> "" Then   'tp3
                codcargo = cargoFF
            Else
                codcargo = If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
            End If
        End If
        'Se está unificando, implica então que o cargo das filiais é único
        If CR77Lib.P_EmpCargo = "000" Then
            ' With P_EmpCargo "000", every branch's job is looked up under company "000".
            ' Otherwise the history row's CodEmpresa is used, or sCodEmp when it is null or there
            ' is no row.
            sCodEmpresa = "000"
        Else
            If Not dsetSal.EOF Then
                If Not IsDBNull(dsetSal.Fields("CodEmpresa").Value) Then
                    sCodEmpresa = "" & dsetSal.Fields("CodEmpresa").Value
                Else
                    sCodEmpresa = sCodEmp
                End If
            Else
                sCodEmpresa = sCodEmp
            End If
        End If

        ' Single quotes are doubled so the codes can sit inside SQL string literals.
        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & Replace(CStr(codcargo), "'", "''") & "'"
        Sql = Sql & " AND CodEmpresa = '" & Replace(sCodEmpresa, "'", "''") & "'"
        ' The history recordset is closed and the variable reused for the job query; FIM then
        ' closes whichever recordset it holds.
        dsetSal.Close()
        dsetSal = Nothing
        dsetSal = HSIS.BDConexao.Execute(Sql, , 0)
        If Not dsetSal.EOF Then
            ' The CBO code is "0" when no job row matches or CodCBO is null.
            cboColab = If(IsDBNull(dsetSal.Fields("CodCBO").Value), "0", dsetSal.Fields("CodCBO").Value)
        Else
            cboColab = "0"
        End If

        fGetSalContr = 0

FIM:
        If dsetSal IsNot Nothing Then dsetSal.Close()
        dsetSal = Nothing
        Sql = ""

        Exit Function


TrataErro:
        ' Retry re-runs the failing line, Ignore continues at the next one, and any other answer
        ' returns -1 through FIM; the message names the person code and external registration.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fGetSalContr = -1
        Resume FIM


    End Function

    '====================================
    '>> Grava RAIS
    '====================================
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short

        ' The record text is held in a 551-character fixed-length string before it is printed.
        Dim Reg As VB6.VB6FixedString
        Reg = New VB6.VB6FixedString(550 + 1)

        On Error GoTo TrataErro

        ' pTpReg picks which prepared text is written; types 1 and 2 also count their lines in
        ' vr_Tp1_Tot and vr_Tp2_Tot. Any other value writes nothing and still returns 0.
        Select Case pTpReg
            Case 0
                Reg.Value = Reg0Tx
                VB6.VB6FileMethods.FilePrintLine6(ArqMagto, Reg.Value)
            Case 1
                Reg.Value = Reg1Tx
                VB6.VB6FileMethods.FilePrintLine6(ArqMagto, Reg.Value)
                vr_Tp1_Tot += 1
            Case 2
                Reg.Value = Reg2Tx
                VB6.VB6FileMethods.FilePrintLine6(ArqMagto, Reg.Value)
                vr_Tp2_Tot += 1
            Case 9
                Reg.Value = Reg9Tx
                VB6.VB6FileMethods.FilePrintLine6(ArqMagto, Reg.Value)
        End Select

        fGravaRAIS = 0

FIM:
        Exit Function

TrataErro:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação RAIS")
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fGravaRAIS = -1
        Resume FIM
    End Function


    ''' <summary>
    ''' Opens the report form with an hourglass cursor while it loads.
    ''' </summary>
    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        Me.MousePointer = VB6.VBRUN.MousePointerConstants.vbHourglass
        f76RaisEspImp.Show()
        Refresh()
        Me.MousePointer = VB6.VBRUN.MousePointerConstants.vbDefault
    End Sub

    ''' <summary>
    ''' Only the "SAI" button is handled, and it unloads the form.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado

        On Error GoTo TrataErro

        Select Case button.Key
            Case "SAI"
                VB6.VB6Methods.Unload6(Me)
        End Select
        Exit Sub
TrataErro:

        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub

#Region " Form "

    Private Sub Form_Load() Handles MyBase.Load

        setaHelpContextID(Me)

        Icon = FMDI.Icon

        Top = 50
        Left = 200

        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

        ' The helper objects all share the application's connection and database type.
        oEstCUs.BD = HSIS.BDConexao
        oEstCUs.TipoBanco = HSIS.BDClasse

        oRais = New oRais
        oRais.BD = HSIS.BDConexao
        oRais.TipoBanco = HSIS.BDClasse

        oRaisTrab = New oRaisTrab
        oRaisTrab.BD = HSIS.BDConexao
        oRaisTrab.TipoBanco = HSIS.BDClasse

        ' The global option is enabled only when CR_Restricao returns 0.
        If oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        sCodEmp = HSIS.CodEmpresa

        lblRacaCor.Caption = ""


        opTpPess(0).Value = True
        sCarregaTpPess(lstTpPes, 4)

        ' The mirror-report label, button and shape appear only for the custom ID "CST0004".
        If HSIS.CustomID = "CST0004" Then
            lblEspelho.Visible = True
            cmdRelEsp.Visible = True
            ShpEspelho.Visible = True
        Else
            lblEspelho.Visible = False
            cmdRelEsp.Visible = False
            ShpEspelho.Visible = False
        End If

        ' Each of the four masks (CGC, CEI, CPF, municipality) must load. A positive result shows
        ' a message, disables generation and leaves Load before the counter increment.
        If oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            oErr.CR_Msg(30, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCGC.Mask = CGCMask
        End If

        If oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat) > 0 Then
            oErr.CR_Msg(31, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCEI.Mask = CEImask
        End If

        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            oErr.CR_Msg(32, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCPF.Mask = CPFMask
            txeCpfRespEntrega.Mask = CPFMask
        End If


        If oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat) > 0 Then
            oErr.CR_Msg(34, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCodMunIBGE.Mask = CodMnIBGEmask
        End If


        oAudit.CR_Registra("RAIS")

        ' Counts this form as an active generation; the flag tells Unload that a decrement is due.
        I_ProcGeracaoAtivo += 1
        bGeracaoContada = True

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        Me.MousePointer = VB6.VBRUN.MousePointerConstants.vbHourglass
        ' Errors are ignored so every reference is released and the counter is still adjusted.
        On Error Resume Next
        ChDrive((HSIS.Drive))
        dset = Nothing
        dsetvt = Nothing
        dsetrat = Nothing
        dsetrai = Nothing
        oRais = Nothing
        oRaisTrab = Nothing
        oEstCUs = Nothing
        VB6.VB6Methods.DoEvents6()
        Me.MousePointer = VB6.VBRUN.MousePointerConstants.vbDefault

        ' Guarded by the flag so the counter is decremented at most once and never without a
        ' matching increment.
        If bGeracaoContada Then I_ProcGeracaoAtivo -= 1
        bGeracaoContada = False
    End Sub

#End Region

    '====================================
    '>> Pesquisa dados da Filial
    '====================================
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short

        Dim sSql As String = ""
        Dim iRet As Short
        Dim i As Short
        Dim sTelefone As String = ""
        Dim sCodEmpPesq As String = ""
        Dim rsFil As Recordset

        On Error GoTo TrataErro

        ' Defaults of " " and "0" leave every address field non-empty even when the branch is not
        ' found.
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

        ' The search starts with the current company; i indexes tbEmpUnif when unification is on.
        sCodEmpPesq = sCodEmp
        i = 0

Pesquisa:
        sSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmpPesq, "'", "''") & "'"
        sSql = sSql & " AND filNroFilial = " & PNroFilial
        rsFil = HSIS.BDConexao.Execute(sSql, , 0)
        ' Without unification a missing branch gives message 378 and -1. With it, each pass of the
        ' For body takes the next company and jumps back to Pesquisa. For an upper bound of 3
        ' starting at i = 0, entries 1, 2 and 3 are tried; then For 4 To 3 is skipped and the
        ' final message is shown.
        If rsFil.EOF Then
            If chkProcUnif.Value = VB6.VBRUN.CheckBoxConstants.vbUnchecked Then
                iRet = oErr.CR_Msg(378, 16, "Crítica")
                fPesqFil = -1
            Else
                For i = i + 1 To VB6.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    sCodEmpPesq = tbEmpUnif(i)
                    rsFil.Close()
                    rsFil = Nothing
                    GoTo Pesquisa
                Next
                VB6.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! RAIS - PesquisaFilial " & sCodEmpPesq & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            End If
        Else
            ' The street text is the logradouro-type description from CR_fGetCodPteCarac followed
            ' by the street name.
            rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rsFil.Fields("filCodTipoLogradouro").Value, 0)
            rua &= " " & rsFil.Fields("filEndRua").Value
            numero = rsFil.Fields("filEndNumero").Value
            complem = rsFil.Fields("filEndComplem").Value
            bairro = rsFil.Fields("filEndBairro").Value
            cep = rsFil.Fields("filEndCEP").Value
            cdmunic = rsFil.Fields("filCodMunIBGE").Value
            cidade = rsFil.Fields("filEndCidade").Value
            estado = rsFil.Fields("filEndEstado").Value
            sTelefone = Trim(rsFil.Fields("filTelefone").Value)
            ' The phone must be "DDD-number" with both parts numeric. For "11-3456789", i = 3
            ' gives DDD "11" and number "3456789". A missing hyphen or a non-numeric part gives
            ' message 374 and -1, leaving both at "0".
            i = InStr(sTelefone, "-")
            If i = 0 Then
                iRet = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            ElseIf Not VB6.VB6Methods.IsNumeric6(Mid(sTelefone, 1, i - 1)) Then
                iRet = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            ElseIf Not VB6.VB6Methods.IsNumeric6(Mid(sTelefone, i + 1, VB6.VB6Methods.Len6(sTelefone))) Then
                iRet = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            Else
                DDDTelefone = Mid(sTelefone, 1, i - 1)
                NroTelefone = Mid(sTelefone, i + 1, VB6.VB6Methods.Len6(sTelefone))
                fPesqFil = 0
            End If
        End If

FIM:
        ' Runs on every exit path, so the branch recordset is closed whether it was found or not.
        If rsFil IsNot Nothing Then rsFil.Close()
        rsFil = Nothing
        sSql = ""

        Exit Function

TrataErro:
        ' Retry repeats the failing line, Ignore resumes after it, and anything else returns -1
        ' through FIM.
        iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Filial: " & PNroFilial)
        Select Case iRet
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqFil = -1
        Resume FIM
    End Function

End Class
