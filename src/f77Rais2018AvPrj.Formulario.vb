Imports VBLibrary

Partial Class f77Rais2018AvPrj
    Inherits VB6Form

    ''' <summary>
    ''' Finds the contractual salary (salContr) and the CBO code (cboColab) for the current dsetrat
    ''' row as of pdtFimPesq. Returns 0, or -1 when the fallback lookup or the error handler fails.
    ''' </summary>
    Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short

        On Error GoTo cl_err_fGetSalContr
        Dim dset As ADODB.Recordset
        Dim sCodCargo As Object
        Dim sCodEmpresa As String
        sCodEmpresa = ""

        salContr = 0
        'verifica salário
        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value

        Sql = Sql & " AND DataAlteracao <= " & CR77Lib.oLib.CR_FormatData(pdtFimPesq, CR77LibLogin.HSIS.BDClasse)

        ' Descending order puts the latest change on or before pdtFimPesq first, and only that
        ' first row is read.
        Sql = Sql & " ORDER BY DataAlteracao DESC"

        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        If Not dset.EOF() Then
            'UPGRADE_WARNING: Use of Null/IsNull() detected. CLIQUE AQUI para mais: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            If Not IsDBNull(dset.Fields("ValorSalario").Value) Then
                ' The value was checked for null just above, so the "0" prefix keeps the text
                ' passed in from being empty.
                salContr = CR77Lib.oLib.CR_fFormataValor(0 & dset.Fields("ValorSalario").Value)
                ' A zero salary in the history row is replaced by salContrFF, taken after
                ' fGetSalFichaFinanc runs.
                If salContr = 0 Then
                    If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                        fGetSalContr = -1
                        GoTo cl_exit_fGetSalContr
                    End If
                    salContr = salContrFF
                End If
            Else
                If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                    fGetSalContr = -1
                    GoTo cl_exit_fGetSalContr
                End If
                salContr = salContrFF
            End If
        Else
            ' With no history row, salContrFF is tried first and pffValorSalario of the current
            ' row is used only if that is zero.
            If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                fGetSalContr = -1
                GoTo cl_exit_fGetSalContr
            End If
            salContr = salContrFF
            If salContr = 0 Then
                salContr = CR77Lib.oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value)
            End If
        End If

        ' Job code order is: the history row's CodCargo, then cargoFF when not empty, then
        ' pffCodCargo. A missing value at any step becomes "0".
        If Not dset.EOF() Then
            'UPGRADE_WARNING: Use of Null/IsNull() detected. CLIQUE AQUI para mais: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            sCodCargo = If(IsDBNull(dset.Fields("CodCargo").Value), "0", dset.Fields("CodCargo").Value)
            If sCodCargo = "0" Then
                If cargoFF <> "" Then
                    sCodCargo = cargoFF
                Else
                    'UPGRADE_WARNING: Use of Null/IsNull() detected. CLIQUE AQUI para mais: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    sCodCargo = "" & If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), "0", dsetrat.Fields("pffCodCargo").Value)
                End If
            End If
        Else
            'pega o cargo da Ficha Financeira 
            If cargoFF <> "" Then
                sCodCargo = cargoFF
            Else
                'UPGRADE_WARNING: Use of Null/IsNull() detected. CLIQUE AQUI para mais: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                sCodCargo = "" & If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), "0", dsetrat.Fields("pffCodCargo").Value)
            End If
        End If

        ' When P_EmpCargo is "000", jobs are always read under company "000". Otherwise the
        ' history row's company is used, falling back to the logged-in company.
        If CR77Lib.P_EmpCargo = "000" Then
            sCodEmpresa = "000"
        Else
            If Not dset.EOF() Then
                If Not IsDBNull(dset.Fields("CodEmpresa").Value) Then
                    sCodEmpresa = "" & dset.Fields("CodEmpresa").Value
                Else
                    sCodEmpresa = sCodEmp
                End If
            Else
                sCodEmpresa = sCodEmp
            End If
        End If

        'pega o descritor tipo 7 ponto 1 do cargo (instituição)      
        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & sCodCargo & "'"
        Sql = Sql & " AND CodEmpresa = '" & sCodEmpresa & "'"
        dset.Close()
        dset = Nothing
        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        ' No matching job row leaves the CBO code as "0".
        If Not dset.EOF() Then
            'UPGRADE_WARNING: Use of Null/IsNull() detected. CLIQUE AQUI para mais: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            cboColab = If(IsDBNull(dset.Fields("CodCBO").Value), "0", dset.Fields("CodCBO").Value)
        Else
            cboColab = "0"
        End If

        fGetSalContr = 0
cl_exit_fGetSalContr:
        ' dset points only to the last recordset opened here, so only that one is closed.
        If Not dset Is Nothing Then dset.Close()
        'UPGRADE_NOTE: Object dset may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        dset = Nothing
        Sql = ""
        Exit Function
cl_err_fGetSalContr:
        ' A handler result of 4 retries the failing statement and 5 skips it. Any other result
        ' returns -1 through the exit label.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)

            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetSalContr = -1
        Resume cl_exit_fGetSalContr
    End Function

    ''' <summary>
    ''' Writes one report record of type 0, 1, 2 or 9 from the matching RegNTx text. Any other
    ''' pTpReg writes nothing and still returns 0.
    ''' </summary>
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short
        ' Every record passes through a 584-character fixed buffer so all lines in the file share
        ' one length.
        Dim BufSaida As New VB6FixedString(584)
        On Error GoTo cl_err_fGravaRAIS
        Select Case pTpReg
            Case 0
                BufSaida.Value = Reg0Tx
                VB6FileMethods.FilePrintLine6(ArqMagto, BufSaida.Value) 'Registro Tipo 0
            Case 1
                BufSaida.Value = Reg1Tx
                VB6FileMethods.FilePrintLine6(ArqMagto, BufSaida.Value) 'Registro Tipo 1
                ' Only type 1 and type 2 records are counted.
                vr_Tp1_Tot = vr_Tp1_Tot + 1
            Case 2
                BufSaida.Value = Reg2Tx
                VB6FileMethods.FilePrintLine6(ArqMagto, BufSaida.Value) 'Registro Tipo 2
                vr_Tp2_Tot = vr_Tp2_Tot + 1
            Case 9
                BufSaida.Value = Reg9Tx
                VB6FileMethods.FilePrintLine6(ArqMagto, BufSaida.Value) 'Registro Tipo 9
        End Select
        fGravaRAIS = 0
cl_exit_fGravaRAIS:
        Exit Function
cl_err_fGravaRAIS:
        ' Same result codes as the other handlers: 4 retries, 5 skips, anything else returns -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação RAIS")

            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaRAIS = -1
        Resume cl_exit_fGravaRAIS
    End Function


    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click

        MousePointer = VBRUN.MousePointerConstants.vbHourglass
        f76RaisEspImp.Show(0, Nothing)
        Refresh()
        MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub

    Private Sub CRTBAR1_Clicado(ByVal Button As VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo cl_err_Barra

        Dim sTeclaBarra As String
        sTeclaBarra = Button.Key

        Select Case sTeclaBarra

            Case "SAI"
                VB6Methods.Unload6(Me)

        End Select
cl_exit_Barra:
        Exit Sub

cl_err_Barra:
        Dim lRet As Short
        lRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)

    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        setaHelpContextID(Me)
        '  *************************************************
        '  Finalidade.: Inicialização do formulário
        '  Parâmetros.:
        '  Retorno....:
        '
        '  *************************************************
        Icon = CR77LibView.FMDI.Icon
        Top = 50
        Left = 200
        CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")
        oEstCUs.BD = CR77LibLogin.HSIS.BDConexao
        oEstCUs.TipoBanco = CR77LibLogin.HSIS.BDClasse
        oRais = New oRais
        oRais.BD = CR77LibLogin.HSIS.BDConexao
        oRais.TipoBanco = CR77LibLogin.HSIS.BDClasse
        oRaisTrab = New oRaisTrab
        oRaisTrab.BD = CR77LibLogin.HSIS.BDConexao
        oRaisTrab.TipoBanco = CR77LibLogin.HSIS.BDClasse
        ' The global option is offered only when the user has no access restriction.
        If CR77Lib.oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If
        sCodEmp = CR77LibLogin.HSIS.CodEmpresa

        lblRacaCor.Caption = ""

        opTpPess(0).Value = True
        Call sCarregaTpPess(lstTpPes, 4)

        'verifica se a customização está ativada
        If CR77LibLogin.HSIS.CustomID = "CST0004" Then
            cmdRelEsp.Visible = True
        Else 'SE NAO
            cmdRelEsp.Visible = False
        End If

        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1


        'Formata o campo CGC de acordo com o valor e a mascara cadastrados no CDI
        If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            oErr.CR_Msg(30, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCGC.Mask = CGCMask

        'Formata o campo CEI de acordo com o valor e a mascara cadastrados no CDI
        If CR77Lib.oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat) > 0 Then
            oErr.CR_Msg(31, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCEI.Mask = CEImask

        'Formata o campo CPF de acordo com o valor e a mascara cadastrados no CDI
        If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            oErr.CR_Msg(32, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCPF.Mask = CPFMask
        ' The delivery-responsible CPF uses the same mask as the employee CPF.
        txeCpfRespEntrega.Mask = CPFMask

        'Formata o campo CAEPF de acordo com o valor e a mascara cadastrados no CDI
        If CR77Lib.oModObj.CR_fGetMascEdicao(20, "global", CAEPFMask, CAEPFFormat) > 0 Then
            ' A CAEPF mask failure shows the same message number as a CGC failure.
            oErr.CR_Msg(30, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCAEPF.Mask = CAEPFMask

        'Formata o campo CodMnIBGE de acordo com o valor e a mascara cadastrados no CDI
        If CR77Lib.oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat) > 0 Then
            oErr.CR_Msg(34, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCodMunIBGE.Mask = CodMnIBGEmask

        ' Audit is reached only when every mask loaded. The active-generation counter is
        ' incremented before the mask checks, and Form_Unload decrements it unconditionally.
        CR77Lib.oAudit.CR_Registra("RAIS")
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        '  *************************************************
        '  Finalidade.: Finalização do formulário
        '  Parâmetros.:
        '  Retorno....:
        '
        '  *************************************************

        MousePointer = VBRUN.MousePointerConstants.vbHourglass
        ' Errors are ignored from here on so every release and the counter decrement still run.
        On Error Resume Next
        ChDrive(CR77LibLogin.HSIS.Drive)
        'UPGRADE_NOTE: Object dset may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        dset = Nothing
        'UPGRADE_NOTE: Object dsetvt may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        dsetvt = Nothing
        'UPGRADE_NOTE: Object dsetrat may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        dsetrat = Nothing
        'UPGRADE_NOTE: Object dsetrai may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        dsetrai = Nothing

        'UPGRADE_NOTE: Object oRais may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        oRais = Nothing

        'UPGRADE_NOTE: Object oRaisTrab may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        oRaisTrab = Nothing

        oEstCUs = Nothing

        VB6Methods.DoEvents6()

        MousePointer = VBRUN.MousePointerConstants.vbDefault
        My.Forms.f77Rais2018AvPrj = Nothing
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
    End Sub

    ''' <summary>
    ''' Fills the branch address and phone fields for PNroFilial. The fields are reset first, so a
    ''' failed lookup leaves " " or "0" in them.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short
        '  *************************************************
        '  Finalidade.: Carrega dados da Filial
        '  Parâmetros.: Número da filial
        '  Retorno....: 0 OU -1
        '
        '  *************************************************

        On Error GoTo cl_err_fPesqFil

        Dim Sql As String
        Dim dset As ADODB.Recordset
        Dim vl_filTelefone As String
        Dim lRet As Short
        Dim x As Short
        Dim strCodUnif As String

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

        ' The first lookup uses the logged-in company. Later attempts take codes from tbEmpUnif.
        strCodUnif = sCodEmp

        x = 0
100:
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & strCodUnif & "'"
        Sql = Sql & " AND filNroFilial = " & PNroFilial
        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        ' Without unified processing, a missing branch is an immediate error.
        If dset.EOF() Then
            'exibe mensagem caso não tenha filial cadastrada

            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                lRet = oErr.CR_Msg(378, vbCritical, "Crítica")
                fPesqFil = -1
            Else
                'busca o próximo cód. da empresa
                For x = CShort(x + 1) To CShort(VB6ArrayMethods.UBound6(tbEmpUnif, 1))
                    strCodUnif = tbEmpUnif(x)
                    dset.Close()
                    dset = Nothing
                    GoTo 100
                Next x
                VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! RAIS - PesquisaFilial " & strCodUnif & "-" & PNroFilial, vbCritical, "Crítica")
                fPesqFil = -1

            End If
        Else
            rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dset.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & dset.Fields("filEndRua").Value
            numero = dset.Fields("filEndNumero").Value
            complem = dset.Fields("filEndComplem").Value
            bairro = dset.Fields("filEndBairro").Value
            cep = dset.Fields("filEndCEP").Value
            cdmunic = dset.Fields("filCodMunIBGE").Value
            cidade = dset.Fields("filEndCidade").Value
            estado = dset.Fields("filEndEstado").Value

            ' The phone must be "DDD-number" with both sides numeric. For example, "11-32145678"
            ' gives DDD "11" and number "32145678".
            vl_filTelefone = Trim(dset.Fields("filTelefone").Value)
            ' x is reused here for the dash position. The company loop above is finished by this
            ' point.
            x = InStr(vl_filTelefone, "-")
            ' A phone without a dash or with non-numeric parts returns -1, but the address fields
            ' read above stay filled.
            If x = 0 Then
                lRet = oErr.CR_Msg(374, vbCritical, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            ElseIf Not VB6Methods.IsNumeric6(Mid(vl_filTelefone, 1, x - 1)) Then
                lRet = oErr.CR_Msg(374, vbCritical, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            ElseIf Not VB6Methods.IsNumeric6(Mid(vl_filTelefone, x + 1, VB6Methods.Len6(vl_filTelefone))) Then
                lRet = oErr.CR_Msg(374, vbCritical, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            Else
                DDDTelefone = Mid(vl_filTelefone, 1, x - 1)
                NroTelefone = Mid(vl_filTelefone, x + 1, VB6Methods.Len6(vl_filTelefone))
                fPesqFil = 0
            End If
        End If

cl_exit_fPesqFil:
        If Not dset Is Nothing Then dset.Close()
        'UPGRADE_NOTE: Object dset may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        dset = Nothing
        Sql = ""
        Exit Function
cl_err_fPesqFil:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Filial: " & PNroFilial)

            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqFil = -1
        Resume cl_exit_fPesqFil
    End Function

End Class
