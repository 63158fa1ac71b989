' Produces the RAIS output file for the current company. Form_Load attaches the database helpers
' and loads the edit masks. fPesqFil fills the branch address and phone fields, fGetSalContr fills
' each worker's contractual salary and CBO code, and fGravaRAIS writes fixed-width records to the
' open file ArqMagto. These routines pass data through form-level variables (rua, cep, salContr,
' cboColab, Reg0Tx and others) rather than parameters. Each function returns 0 on success and -1
' on failure, after CR_TrataErros has had the chance to retry or skip the failing statement.
Option Strict Off
Option Explicit On

Partial Friend Class f76Rais2009
    Inherits VBLibrary.VB6Form

    'Mascaras de CNPJ, CPF e CEI

    '===============================================================================================
    'Rotina que carrega o salario contratual vigente em 31/12 do pa a partir do historico salarial
    '===============================================================================================

    Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short

        ' Any runtime error jumps to L2, where CR_TrataErros decides the outcome: 4 retries the
        ' failing statement, 5 skips it, and anything else returns -1 after the recordset is
        ' closed.
        On Error GoTo L2
        Dim Tabhsc As ADODB.Recordset
        Dim pCodCargo As Object
        Dim pCodEmp As String = ""

        ' salContr is form-level, so clearing it first stops the previous worker's salary from
        ' surviving an early failure.
        salContr = 0
        ' Reads the worker's salary history up to the search end date, newest first, so the first
        ' row holds the salary in force on that date.
        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value

        Sql = Sql & " AND DataAlteracao <= " & CR77Lib.oLib.CR_FormatData(pdtFimPesq, CR77LibLogin.ZENTATRA.BDClasse)
        Sql = Sql & " ORDER BY DataAlteracao DESC"

        Tabhsc = CR77LibLogin.ZENTATRA.BDConexao.Execute(Sql, Type.Missing, 0)
        ' Salary precedence is the latest history value if it is non-null and non-zero, otherwise
        ' salContrFF after fGetSalFichaFinanc succeeds. Only with no history row at all does a
        ' zero fall back further to pffValorSalario. For example, no history, salContrFF 0 and
        ' pffValorSalario 1800 give 1800, while a history row of 0 with salContrFF 0 leaves 0.
        If Not Tabhsc.EOF Then
            If Not IsDBNull(Tabhsc.Fields("ValorSalario").Value) Then
                ' Prefixing 0 turns an empty value into "0" before formatting, while a value such
                ' as 2500.50 becomes "02500.50" and keeps its numeric meaning.
                salContr = CR77Lib.oLib.CR_fFormataValor(0 & Tabhsc.Fields("ValorSalario").Value)
                If salContr = 0 Then
                    If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                        fGetSalContr = -1
                        GoTo L1
                    End If
                    salContr = salContrFF
                End If
            Else
                If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                    fGetSalContr = -1
                    GoTo L1
                End If
                salContr = salContrFF
            End If
        Else
            If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                fGetSalContr = -1
                GoTo L1
            End If
            salContr = salContrFF
            If salContr = 0 Then
                salContr = CR77Lib.oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value)
            End If
        End If

        ' The job code follows a similar order: the history row's CodCargo when present and
        ' non-zero, then cargoFF when not empty, then pffCodCargo, with 0 standing in for a null.
        If Not Tabhsc.EOF Then
            pCodCargo = IIf(IsDBNull(Tabhsc.Fields("CodCargo").Value), 0, Tabhsc.Fields("CodCargo").Value)
            If pCodCargo = 0 Then
                If cargoFF <> "" Then
                    pCodCargo = cargoFF
                Else
                    pCodCargo = IIf(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
                End If
            End If
        Else
            If cargoFF <> "" Then
                pCodCargo = cargoFF
            Else
                pCodCargo = IIf(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
            End If
        End If

        ' With P_EmpCargo set to "000", jobs are looked up under company "000" for every worker.
        ' Otherwise the history row's company is used, falling back to the logged-in company
        ' sCodEmp.
        If CR77Lib.P_EmpCargo = "000" Then
            pCodEmp = "000"
        Else
            If Not Tabhsc.EOF Then
                If Not IsDBNull(Tabhsc.Fields("CodEmpresa").Value) Then
                    pCodEmp = "" & Tabhsc.Fields("CodEmpresa").Value
                Else
                    pCodEmp = sCodEmp
                End If
            Else
                pCodEmp = sCodEmp
            End If
        End If

        ' Single quotes are doubled so both codes can sit inside SQL string literals; Tabhsc is
        ' reused for this job lookup.
        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & Replace(CStr(pCodCargo), "'", "''") & "'"
        Sql = Sql & " AND CodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"

        Tabhsc = CR77LibLogin.ZENTATRA.BDConexao.Execute(Sql, Type.Missing, 0)
        ' cboColab falls back to "0" both when the job is not found and when it has no CBO code.
        If Not Tabhsc.EOF Then
            cboColab = IIf(IsDBNull(Tabhsc.Fields("CodCBO").Value), "0", Tabhsc.Fields("CodCBO").Value)
        Else
            cboColab = "0"
        End If
        fGetSalContr = 0
' L1 is the shared exit for success, fallback failure and the error handler. It closes whichever
' recordset Tabhsc holds at that moment and clears the form-level Sql.
L1:
        If Not Tabhsc Is Nothing Then Tabhsc.Close()
        Tabhsc = Nothing

        Sql = ""

        Exit Function
L2:
        ' The message carries the person code and external registration so the failing worker can
        ' be identified.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetSalContr = -1
        Resume L1
    End Function

    'Function que grava arquivo RAIS
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short
        ' Every record goes out through a string fixed at 550 characters, giving each line of the
        ' file the same width.
        Dim Linha As VBLibrary.VB6FixedString = New VBLibrary.VB6FixedString(550)
        On Error GoTo L1

        ' Only types 1 and 2 are counted, in vr_Tp1_Tot and vr_Tp2_Tot. Types 0 and 9 are written
        ' uncounted, and any other value writes nothing yet still returns 0.
        Select Case pTpReg
            Case 0
                Linha.Value = Reg0Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(CInt(ArqMagto), Linha.Value)
            Case 1
                Linha.Value = Reg1Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(CInt(ArqMagto), Linha.Value)
                vr_Tp1_Tot = vr_Tp1_Tot + 1
            Case 2
                Linha.Value = Reg2Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(CInt(ArqMagto), Linha.Value)
                vr_Tp2_Tot = vr_Tp2_Tot + 1
            Case 9
                Linha.Value = Reg9Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(CInt(ArqMagto), Linha.Value)
        End Select
        fGravaRAIS = 0
L0:
        Exit Function
L1:
        ' Same handling as elsewhere: 4 retries, 5 skips, and any other answer returns -1.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação RAIS")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaRAIS = -1
        Resume L0
    End Function

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        ' The hourglass covers the time taken to open the report form.
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        f76RaisEspImp.Show()
        Me.Refresh()
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub
    'sub que processa clique na barra de tarefas
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo L0
        ' Only the SAI key is acted on; every other button is ignored.
        Select Case button.Key
            '-------------------------------------------------------------------------------------
            'Comando de Saida
            '-------------------------------------------------------------------------------------
            Case "SAI"
                VBLibrary.VB6Methods.Unload6(Me)
        End Select
        Exit Sub
L0:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub
    'Sub que carrega Form
    Private Sub Form_Load() Handles MyBase.Load
        CR77Lib.setaHelpContextID(Me)
        Me.Icon = CR77LibView.FMDI.Icon
        Me.Top = 50
        Me.Left = 200
        CRTBAR1.CR_MostraTitulo(CR77LibLogin.ZENTATRA.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")
        ' The three helper objects share the login's connection and database type, so their
        ' queries run against the same database as this form's own SQL.
        With oEstCUs
            .BD = CR77LibLogin.ZENTATRA.BDConexao
            .TipoBanco = CR77LibLogin.ZENTATRA.BDClasse
        End With

        oRais = New oRais()
        With oRais
            .BD = CR77LibLogin.ZENTATRA.BDConexao
            .TipoBanco = CR77LibLogin.ZENTATRA.BDClasse
        End With

        oRaisTrab = New oRaisTrab
        With oRaisTrab
            .BD = CR77LibLogin.ZENTATRA.BDConexao
            .TipoBanco = CR77LibLogin.ZENTATRA.BDClasse
        End With

        ' The global option is available only when the security manager reports no restriction.
        If CR77Lib.oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        ' sCodEmp is the starting company for fPesqFil and the fallback company in fGetSalContr.
        sCodEmp = CR77LibLogin.ZENTATRA.CodEmpresa

        lblRacaCor.Caption = ""

        opTpPess.Item(0).Value = True
        Call sCarregaTpPess(lstTpPes, 4)

        If CR77LibLogin.ZENTATRA.CustomID = "CST0004" Then
            lblEspelho.Visible = True
            cmdRelEsp.Visible = True
            ShpEspelho.Visible = True
        Else
            lblEspelho.Visible = False
            cmdRelEsp.Visible = False
            ShpEspelho.Visible = False
        End If

        ' This increment is paired with the decrement in Form_Unload, so it comes before any
        ' early exit below.
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1

        'Mascaras de CNPJ, CPF e CEI
        If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            ' A non-zero return means the mask could not be obtained. Generation is then disabled
            ' and Load stops, so the remaining masks and the audit record are skipped.
            CR77Lib.oErr.CR_Msg(30, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCGC.Mask = CGCMask
        End If

        'Mascara CEI
        If CR77Lib.oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat) > 0 Then
            CR77Lib.oErr.CR_Msg(31, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCEI.Mask = CEImask
        End If

        ' One CPF mask serves both the CPF field and the delivery-responsible CPF field.
        If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            CR77Lib.oErr.CR_Msg(32, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCPF.Mask = CPFMask
            txeCpfRespEntrega.Mask = CPFMask
        End If
        'Mascara do codigo do municipio
        If CR77Lib.oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat) > 0 Then
            CR77Lib.oErr.CR_Msg(34, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCodMunIBGE.Mask = CodMnIBGEmask
        End If

        ' Reached only when all four masks loaded successfully.
        CR77Lib.oAudit.CR_Registra("RAIS")
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' Errors are ignored so every reference below is released and the counter is decremented,
        ' even if ChDrive fails.
        On Error Resume Next
        ChDrive(CR77LibLogin.ZENTATRA.Drive)
        dset = Nothing
        dsetvt = Nothing
        dsetrat = Nothing
        dsetrai = Nothing
        oRais = Nothing
        oRaisTrab = Nothing
        oEstCUs = Nothing
        VBLibrary.VB6Methods.DoEvents6()
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

        ' Clearing the default instance makes the next use of My.Forms.f76Rais2009 create a new
        ' form instead of returning this one.
        My.Forms.f76Rais2009 = Nothing

        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
    End Sub
    'Rotina que pesquisa os dados da filial e armazena variaveis para geração dos registros
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short
        ' Looks up branch PNroFilial under sCodEmp, and, when unified processing is checked, under
        ' each company in tbEmpUnif in turn until one has it. On success it fills the shared
        ' address fields, splits the phone and returns 0; otherwise it shows a message and returns
        ' -1.
        On Error GoTo L3
        Dim Sql As String = ""
        Dim Resp As Short
        Dim asteriscos As String = ""
        Dim posFil As Short
        Dim AuxEmpFil As String = ""
        Dim tbFil As ADODB.Recordset

        'NA EMPRESA MAIOR FILIAL = 1, MAS NÃO EXISTIA A FILIAL DE NUMERO 1 CADASTRADA NO CADASTRO DE FILIAIS.
        rua = " "
        ' Defaults are set first so a missing branch leaves blanks and zeros rather than the
        ' previous branch's data.
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cdmunic = "0"
        cidade = " "
        estado = " "
        DDDTelefone = "0"
        NroTelefone = "0"

        AuxEmpFil = sCodEmp
        posFil = 0
L0:
        ' L0 is re-entered once for each alternative company, and posFil carries the index of the
        ' last company tried.
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(AuxEmpFil, "'", "''") & "'"
        Sql = Sql & " AND filNroFilial = " & PNroFilial
        tbFil = CR77LibLogin.ZENTATRA.BDConexao.Execute(Sql, Type.Missing, 0)
        If tbFil.EOF Then
            If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                Resp = CR77Lib.oErr.CR_Msg(378, 16, "Crítica")
                fPesqFil = -1
            Else
                ' The For statement both advances posFil and tests it against the bound, and GoTo
                ' L0 leaves the loop at once, so each pass tries exactly one more company starting
                ' at index 1. When posFil + 1 exceeds the upper bound the body does not run and
                ' the not-found message follows.
                For posFil = posFil + 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    AuxEmpFil = tbEmpUnif(posFil)
                    GoTo L0
                Next
                Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! RAIS - PesquisaFilial " & AuxEmpFil & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            End If
        Else

            rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & tbFil.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & tbFil.Fields("filEndRua").Value
            numero = tbFil.Fields("filEndNumero").Value
            complem = tbFil.Fields("filEndComplem").Value
            bairro = tbFil.Fields("filEndBairro").Value
            cep = tbFil.Fields("filEndCEP").Value
            cdmunic = tbFil.Fields("filCodMunIBGE").Value
            cidade = tbFil.Fields("filEndCidade").Value
            estado = tbFil.Fields("filEndEstado").Value
            ' The phone must be DDD, a dash, then the number, with both parts numeric. For
            ' example, "11-55551234" gives DDDTelefone "11" and NroTelefone "55551234", while a
            ' missing dash or a non-numeric part raises message 374.
            asteriscos = Trim(tbFil.Fields("filTelefone").Value)
            ' posFil is reused here as the position of the dash.
            posFil = InStr(asteriscos, "-")
            If posFil = 0 Then
                Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(asteriscos, 1, posFil - 1)) Then
                Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(asteriscos, posFil + 1, VBLibrary.VB6Methods.Len6(asteriscos))) Then
                Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            Else
                DDDTelefone = Mid(asteriscos, 1, posFil - 1)
                NroTelefone = Mid(asteriscos, posFil + 1, VBLibrary.VB6Methods.Len6(asteriscos))
                fPesqFil = 0
            End If

        End If
' Shared exit that closes the branch recordset on success, on failure and after the error handler.
L2:
        If tbFil Is Nothing = False Then tbFil.Close()
        tbFil = Nothing
        Sql = ""
        Exit Function
L3:
        ' A 4 retries the statement and a 5 skips it; any other answer returns -1 through L2.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Filial: " & PNroFilial)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqFil = -1
        Resume L2
    End Function

End Class
