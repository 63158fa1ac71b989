' Gathers the data for the RAIS file and writes its fixed-width lines. For the current worker in
' dsetrat it finds the contractual salary and CBO code, and for a branch it finds the address and
' phone. It writes records of types 0, 1, 2 and 9 to the open file ArqMagto. Results pass through
' form-level fields such as salContr, cboColab, rua, cep and DDDTelefone, not through return
' values, which only report 0 for success or -1 for failure. Form_Load connects oEstCUs, oRais and
' oRaisTrab to the session database and loads the edit masks, and Form_Unload releases them and
' undoes Form_Load's increment of I_ProcGeracaoAtivo.
Partial Class f77Rais2011

    Inherits VBLibrary.VB6Form
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents lblEspelho As VBLibrary.VB6Label
    Public WithEvents ShpEspelho As VBLibrary.VB6Shape
    ''' <summary>
    ''' Sets salContr and cboColab for the worker on the current dsetrat row and returns 0, or -1 if
    ''' the salary-sheet lookup or the error handler fails. Salary comes from the newest history row
    ''' dated on or before pdtFimPesq. If that row is missing or null, or its value is 0, it comes
    ''' from fGetSalFichaFinanc through salContrFF. Only when there is no history row at all does a
    ''' zero there fall back to pffValorSalario.
    ''' </summary>
    Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short
        Dim rc As Short
        Dim vVlValor As Object
        Dim vCodEmpresa As String
        Dim dset As ADODB.Recordset

        On Error GoTo Trata_Erro

        ' Reset first so a failed lookup does not leave the previous worker's salary in the shared
        ' field.
        salContr = 0

        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value

        Sql = Sql & " AND DataAlteracao <= " & CR77Lib.oLib.CR_FormatData(pdtFimPesq, CR77LibLogin.HSIS.BDClasse)

        ' Descending order puts the latest change not after the cut-off date in the first row,
        ' which is the only row read.
        Sql = Sql & " ORDER BY DataAlteracao DESC"

        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        If Not dset.EOF Then
            If Not IsDBNull(dset.Fields("ValorSalario").Value) Then
                salContr = CR77Lib.oLib.CR_fFormataValor(0 & dset.Fields("ValorSalario").Value)
                ' caso o valor seja 0, pega da ficha financeira
                If salContr = 0 Then
                    rc = fGetSalFichaFinanc(pdtFimPesq)
                    If rc = -1 Then
                        fGetSalContr = -1
                        GoTo Fim_Func
                    Else
                        salContr = salContrFF
                    End If
                End If
            Else
                rc = fGetSalFichaFinanc(pdtFimPesq)
                If rc = -1 Then
                    fGetSalContr = -1
                    GoTo Fim_Func
                Else
                    salContr = salContrFF
                End If
            End If
        Else
            rc = fGetSalFichaFinanc(pdtFimPesq)
            If rc = -1 Then
                fGetSalContr = -1
                GoTo Fim_Func
            Else
                salContr = salContrFF

                If salContr = 0 Then
                    salContr = CR77Lib.oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value)
                End If

            End If
        End If

        ' The cargo code is taken from the history row, then from cargoFF, then from pffCodCargo
        ' on dsetrat. A null at any step becomes 0, and a 0 from history moves on to the next
        ' source.
        If Not dset.EOF Then
            vVlValor = IIf(IsDBNull(dset.Fields("CodCargo").Value), 0, dset.Fields("CodCargo").Value)
            If vVlValor = 0 Then
                '   Pesquisa código do cargo na ficha financeita
                If cargoFF <> "" Then
                    vVlValor = cargoFF
                Else
                    vVlValor = IIf(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
                End If
            End If
        Else
            '   Pesquisa código do cargo na ficha financeita
            If cargoFF <> "" Then
                vVlValor = cargoFF
            Else
                vVlValor = IIf(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
            End If
        End If

        '   Verifica se é consolidação para pesquisar o Cod.Empresa
        If CR77Lib.P_EmpCargo = "000" Then
            vCodEmpresa = "000"
        Else
            ' Unless the company is "000", it comes from the history row, or from sCodEmp (set in
            ' Form_Load) when that row is missing or null.
            If Not dset.EOF Then
                If Not IsDBNull(dset.Fields("CodEmpresa").Value) Then
                    vCodEmpresa = "" & dset.Fields("CodEmpresa").Value
                Else
                    vCodEmpresa = sCodEmp
                End If
            Else
                vCodEmpresa = sCodEmp
            End If
        End If

        ' Doubling apostrophes keeps a code such as O'X as the literal 'O''X' inside the SQL text.
        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & Replace(CStr(vVlValor), "'", "''") & "'"

        Sql = Sql & " AND CodEmpresa = '" & Replace(vCodEmpresa, "'", "''") & "'"

        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        If Not dset.EOF Then
            ' cboColab becomes "0" when no cargo matches the code and company, or when its CBO is
            ' null.
            cboColab = IIf(IsDBNull(dset.Fields("CodCBO").Value), "0", dset.Fields("CodCBO").Value)
        Else
            cboColab = "0"
        End If

        fGetSalContr = 0

' Success and failure both end here, so the last recordset opened is closed and Sql is cleared on
' every path.
Fim_Func:
        If Not dset Is Nothing Then
            dset.Close()
        End If

        dset = Nothing

        Sql = ""

        Exit Function

' CR_TrataErros decides the outcome: 4 retries the failing statement, 5 skips it, and any other
' code makes the function return -1.
Trata_Erro:
        rc = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case rc
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetSalContr = -1
        
        Resume Fim_Func

    End Function

    ''' <summary>
    ''' Writes the prepared text of the chosen record type as one line of ArqMagto and returns 0, or
    ''' -1 on an error the handler does not resume. The text passes through a 551-character
    ''' VB6FixedString. A type code other than 0, 1, 2 or 9 writes nothing and still returns 0.
    ''' </summary>
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short
        Dim rc As Short
        Dim mLinha As New VBLibrary.VB6FixedString(551)

        On Error GoTo Trata_Erro

        Select Case pTpReg
            Case 0
                mLinha.Value = Reg0Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, mLinha.Value)
            Case 1
                mLinha.Value = Reg1Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, mLinha.Value)
                ' Only type 1 and type 2 lines are counted, in vr_Tp1_Tot and vr_Tp2_Tot.
                vr_Tp1_Tot += 1
            Case 2
                mLinha.Value = Reg2Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, mLinha.Value)
                vr_Tp2_Tot += 1
            Case 9
                mLinha.Value = Reg9Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, mLinha.Value)
        End Select

        fGravaRAIS = 0
Fim_Func:
        Exit Function
Trata_Erro:
        rc = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação RAIS")

        Select Case rc
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaRAIS = -1
        Resume Fim_Func
    End Function

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' Opens the mirror report form modeless; it is reachable only when Form_Load made the
        ' button visible.
        f76RaisEspImp.Show(0, Nothing)

        Me.Refresh()

        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        Dim rc As Short
        On Error GoTo Trata_Erro
        ' "SAI" is the only button key handled; it unloads the form.
        Select Case button.Key
            Case "SAI"
                VBLibrary.VB6Methods.Unload6(Me)
        End Select
        Exit Sub
Trata_Erro:
        rc = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        Dim rc As Short, rc2 As Short

        CR77Lib.setaHelpContextID(Me) ' CR - Context ID
        Me.Icon = CR77LibView.FMDI.Icon
        Me.Top = 50
        Me.Left = 200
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

        ' Global processing can be chosen only when the security manager reports no restriction
        ' (0).
        If CR77Lib.oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        ' sCodEmp is the default company used later by fGetSalContr and fPesqFil.
        sCodEmp = CR77LibLogin.HSIS.CodEmpresa

        lblRacaCor.Caption = ""

        opTpPess(0).Value = True

        Call sCarregaTpPess(lstTpPes, 4)

        ' ID do Cliente
        If CR77LibLogin.HSIS.CustomID = "CST0004" Then
            lblEspelho.Visible = True
            cmdRelEsp.Visible = True
            ShpEspelho.Visible = True
        Else
            lblEspelho.Visible = False
            cmdRelEsp.Visible = False
            ShpEspelho.Visible = False
        End If

        ' Form_Unload decrements this counter, so it is counted before any early exit below.
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1

        ' Each mask failure disables report generation and stops the rest of the load. The later
        ' masks and the audit entry are then skipped.
        rc = CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat)
        If rc > 0 Then
            rc2 = CR77Lib.oErr.CR_Msg(30, vbInformation, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If

        ' Each mask is applied only after it has loaded without error.
        txeCGC.Mask = CGCMask

        rc = CR77Lib.oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat)
        If rc > 0 Then
            rc2 = CR77Lib.oErr.CR_Msg(31, vbInformation, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If

        txeCEI.Mask = CEImask

        rc = CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat)
        If rc > 0 Then
            rc2 = CR77Lib.oErr.CR_Msg(32, vbInformation, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If

        txeCPF.Mask = CPFMask
        ' The employee CPF field and the delivery-responsible CPF field share the same mask.
        txeCpfRespEntrega.Mask = CPFMask

        rc = CR77Lib.oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat)
        If rc > 0 Then
            rc2 = CR77Lib.oErr.CR_Msg(34, vbInformation, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If

        txeCodMunIBGE.Mask = CodMnIBGEmask

        CR77Lib.oAudit.CR_Registra("RAIS")
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' Errors are ignored so every release step and the counter decrement still run.
        On Error Resume Next
        ' Switches back to the drive stored in the session.
        ChDrive(CR77LibLogin.HSIS.Drive)
        dset = Nothing
        dsetvt = Nothing
        dsetrat = Nothing
        dsetrai = Nothing
        oRais = Nothing
        oRaisTrab = Nothing
        oEstCUs = Nothing
        VBLibrary.VB6Methods.DoEvents6()
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
    End Sub

    ''' <summary>
    ''' Fills the branch address and phone fields for PNroFilial and returns 0, or -1 after showing
    ''' a message. The fields are first set to " " or "0" so they hold placeholders when no branch
    ''' is found.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short
        Dim rc As Short
        Dim dset As ADODB.Recordset
        Dim Sql As String
        Dim vNroTel As String
        Dim Cont As Short
        Dim vCodEmpresa As String
        Dim i As Short

        dset = Nothing
        Sql = ""
        vNroTel = ""

        On Error GoTo Trata_Erro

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

        vCodEmpresa = sCodEmp

        ' i indexes tbEmpUnif. The first search always uses sCodEmp, so the loop below starts at
        ' element 1.
        i = 0
Le_Fil:
        'Monta instrução SQL com parametros de pesquisa
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(vCodEmpresa, "'", "''") & "'"
        Sql = Sql & " AND filNroFilial = " & PNroFilial

        'Executa Query
        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        'Caso não tenha valor
        If dset.EOF Then
            If chkProcUnif.Value = 0 Then
                Cont = CR77Lib.oErr.CR_Msg(378, vbCritical, "Crítica")
                fPesqFil = -1
            Else

                ' With unified processing, each miss tries the next company in tbEmpUnif. The For
                ' assigns i+1 and jumps back at once, so i keeps its place. For example, with
                ' UBound 2, misses try elements 1 and 2. A third miss skips the loop and shows the
                ' not-found message.
                For i = i + 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    vCodEmpresa = tbEmpUnif(i)
                    GoTo Le_Fil
                Next

                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! RAIS - PesquisaFilial " & vCodEmpresa & "-" & PNroFilial, vbCritical, "Crítica")

                fPesqFil = -1
            End If
        Else
            ' The street is the description of the street-type code followed by a space and the
            ' street name.
            rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dset.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua + " " & dset.Fields("filEndRua").Value
            numero = dset.Fields("filEndNumero").Value
            complem = dset.Fields("filEndComplem").Value
            bairro = dset.Fields("filEndBairro").Value
            cep = dset.Fields("filEndCEP").Value
            cdmunic = dset.Fields("filCodMunIBGE").Value
            cidade = dset.Fields("filEndCidade").Value
            estado = dset.Fields("filEndEstado").Value
            ' The phone must look like "DDD-number" with both parts numeric. For example,
            ' "11-5555" gives DDD "11" and number "5555". A value with no dash, or with letters on
            ' either side of it, gives message 374 and -1.
            vNroTel = Trim(dset.Fields("filTelefone").Value)
            Cont = InStr(vNroTel, "-")
            If Cont = 0 Then
                Cont = CR77Lib.oErr.CR_Msg(374, vbCritical, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
                GoTo Fim_Func
            End If
            If Not VBLibrary.VB6Methods.IsNumeric6(Mid(vNroTel, 1, Cont - 1)) Then
                Cont = CR77Lib.oErr.CR_Msg(374, vbCritical, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
                GoTo Fim_Func
            End If
            If Not VBLibrary.VB6Methods.IsNumeric6(Mid(vNroTel, Cont + 1, VBLibrary.VB6Methods.Len6(vNroTel))) Then
                Cont = CR77Lib.oErr.CR_Msg(374, vbCritical, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
                GoTo Fim_Func
            End If
            DDDTelefone = Mid(vNroTel, 1, Cont - 1)
            ' Passing the whole string length as the Mid length takes everything after the dash.
            NroTelefone = Mid(vNroTel, Cont + 1, VBLibrary.VB6Methods.Len6(vNroTel))
            fPesqFil = 0
        End If

Fim_Func:
        If Not dset Is Nothing Then
            dset.Close()
        End If
        dset = Nothing
        Sql = ""
        Exit Function

Trata_Erro:
        ' The same handler pattern as the other functions applies: 4 retries, 5 skips the
        ' statement, and any other code returns -1.
        rc = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Filial: " & PNroFilial)

        Select Case rc
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqFil = -1
        Resume Fim_Func
    End Function

End Class
