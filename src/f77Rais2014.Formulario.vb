' Gathers employee and branch data from the database and writes fixed-width RAIS record lines to
' an output text file. fGetSalContr finds an employee's contractual salary and CBO code from
' salary history, falling back to fGetSalFichaFinanc and the current dsetrat row. fPesqFil loads a
' branch's address and phone into shared variables. fGravaRAIS writes the prepared record text for
' the requested type. Before these run, dsetrat must sit on the current employee row and ArqMagto
' must hold an open file number. Form_Load links the business objects to the connection and sets
' the input masks, and Form_Unload undoes its counter increment.
Imports VBLibrary

Partial Friend Class f77Rais2014

    Inherits VB6Form

    ''------------------------------------------------------------------------------------------------------------------------------
    '' 
    ''   Variaveis Globais
    '' 
    ''------------------------------------------------------------------------------------------------------------------------------
    Private oRais As oRais
    Private oRaisTrab As oRaisTrab

    ''' <summary>
    ''' dsetrat is the current employee row; fGetSalContr reads ratCodPessoa, pffValorSalario,
    ''' pffCodCargo and pesMatrExterna from it.
    ''' </summary>
    Private dset As ADODB.Recordset
    Private dsetvt As ADODB.Recordset
    Private dsetrat As ADODB.Recordset
    Private dsetrai As ADODB.Recordset

    ''' <summary>
    ''' Record counters incremented by fGravaRAIS, one for each type 1 record and one for each type
    ''' 2 record written.
    ''' </summary>
    Private vr_Tp1_Tot As Integer
    Private vr_Tp2_Tot As Integer

    Private salContr As Double

    ''' <summary>
    ''' File number handed to FilePrintLine6 for every record line.
    ''' </summary>
    Private ArqMagto As Short

    ''' <summary>
    ''' Extra company codes that fPesqFil searches in turn when unified processing is checked; its
    ''' loop starts at index 1.
    ''' </summary>
    Private tbEmpUnif() As String

    ''' <summary>
    ''' Read by fGetSalContr right after fGetSalFichaFinanc returns 0.
    ''' </summary>
    Private salContrFF As Double    ''Salario contratual da ficha financeira matriz


    Public WithEvents txeCodMunIBGE As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCGC As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCEI As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCpfRespEntrega As VBLibrary.VB6MaskEdBox
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents lblEspelho As VBLibrary.VB6Label
    Public WithEvents ShpEspelho As VBLibrary.VB6Shape

    ''' <summary>
    ''' Returns 0 on success or -1 on failure, and sets salContr and cboColab as side effects.
    ''' pdtFimPesq is the cutoff date, so only salary changes on or before it count.
    ''' </summary>
    Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short

        Dim vSalCon As Object
        Dim vEmpCargo As String

        On Error GoTo TrataErro
        salContr = 0

        ' The descending order puts the latest change not after the cutoff first, and only that
        ' first row is read.
        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND DataAlteracao <= " & oLib.CR_FormatData(pdtFimPesq, HSIS.BDClasse)
        Sql = Sql & " ORDER BY DataAlteracao DESC"

        Dim dsetsal As ADODB.Recordset

        dsetsal = HSIS.BDConexao.Execute(Sql)

        ''Caso Matricula Unificada
        If Not dsetsal.EOF Then
            ' A history row with a null or zero salary falls back to the ficha financeira value.
            ' For example, a row with ValorSalario 0 and salContrFF 1500 gives salContr 1500.
            If Not IsDBNull(dsetsal.Fields("ValorSalario").Value) Then
                ' The "0 &" prefix only adds a leading zero, so "1500.5" becomes "01500.5" with
                ' the same numeric value.
                salContr = CDbl(oLib.CR_fFormataValor(0 & dsetsal.Fields("ValorSalario").Value))

                ''Caso o ultimo salario seja zero, buscar da ficha financeira
                If salContr = 0 Then
                    Dim rc As Short
                    ' A -1 here ends the function with -1 through Final, which still closes
                    ' dsetsal.
                    rc = fGetSalFichaFinanc(pdtFimPesq)
                    If rc = -1 Then
                        fGetSalContr = -1
                        GoTo Final
                    End If
                    salContr = salContrFF
                End If
            Else
                Dim rc As Short
                rc = fGetSalFichaFinanc(pdtFimPesq)
                If rc = -1 Then
                    fGetSalContr = -1
                    GoTo Final
                End If
                salContr = salContrFF
            End If
        Else
            Dim rc As Short
            rc = fGetSalFichaFinanc(pdtFimPesq)
            If rc = -1 Then
                fGetSalContr = -1
                GoTo Final
            End If
            salContr = salContrFF

            ''caso matricula filial sem histórico salarial,
            ''buscar salario contratual da ficha financeira (RATD050301)
            If salContr = 0 Then
                ' This extra fallback to pffValorSalario applies only when no history row exists.
                ' A history row followed by a zero ficha value keeps zero.
                salContr = CDbl(oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value))
            End If
        End If

        ''Caso exista historico salarial... (para matr unificada e filial)
        If Not dsetsal.EOF Then
            ' Job code priority is history CodCargo, then cargoFF when it is non-empty, then
            ' pffCodCargo, with 0 when that is null. A null or zero history code drops to the next
            ' choice.
            vSalCon = If(IsDBNull(dsetsal.Fields("CodCargo").Value), 0, dsetsal.Fields("CodCargo").Value)

            ''caso o cargo do historico seja zero, pega o cargo da ficha
            ''financeira para buscar no cadastro de cargos da gestao de pessoal
            If vSalCon = 0 Then

                ''se for folha filial, utiliza o cargo da filial
                ''para pesquisar o cargo no cadastro de cargos da gestao de pessoal
                If cargoFF <> "" Then  ''folha filial com ficha EMPRESA?
                    vSalCon = cargoFF
                Else
                    vSalCon = If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
                End If
            End If
        Else
            If cargoFF <> "" Then ''folha filial com ficha EMPRESA?
                vSalCon = cargoFF
            Else
                vSalCon = If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
            End If
        End If

        ' The company code for the job lookup is "000" when P_EmpCargo is "000". Otherwise it is
        ' the history row's CodEmpresa, or sCodEmp when there is no row or the value is null.
        If P_EmpCargo = "000" Then
            vEmpCargo = "000"
        Else
            If Not dsetsal.EOF Then
                If Not IsDBNull(dsetsal.Fields("CodEmpresa").Value) Then
                    vEmpCargo = "" & dsetsal.Fields("CodEmpresa").Value
                Else
                    vEmpCargo = sCodEmp
                End If
            Else
                vEmpCargo = sCodEmp
            End If
        End If

        ''----------------------------------------------------------
        ''Obtém o CBO - Código Ocupacional - do Colaborador
        ''----------------------------------------------------------
        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & Replace(CStr(vSalCon), "'", "''") & "'"
        Sql = Sql & " AND CodEmpresa = '" & Replace(vEmpCargo, "'", "''") & "'"

        ' The history recordset is closed before the variable is reused for the job query.
        dsetsal.Close()
        dsetsal = Nothing
        dsetsal = HSIS.BDConexao.Execute(Sql)
        If Not dsetsal.EOF Then
            ' cboColab falls back to "0" when no job row matches or its CodCBO is null.
            cboColab = If(IsDBNull(dsetsal.Fields("CodCBO").Value), "0", dsetsal.Fields("CodCBO").Value)
        Else
            cboColab = "0"
        End If

        fGetSalContr = 0

Final:
        ' Both success and error exits pass through here, so the recordset is released either way.
        If Not (dsetsal Is Nothing) Then dsetsal.Close()
        dsetsal = Nothing
        Sql = ""
        Exit Function

TrataErro:
        ' A return of 5 resumes at the next statement and 4 retries the failing one. Any other
        ' value returns -1 through Final.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 5
                Resume Next
            Case 4
                Resume
        End Select
        fGetSalContr = -1
        Resume Final
    End Function
    ''' <summary>
    ''' pTpReg chooses which prepared text (Reg0Tx, Reg1Tx, Reg2Tx or Reg9Tx) is written, passed
    ''' through a 551-character fixed string. Any other type writes nothing and still returns 0.
    ''' </summary>
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short

        Dim strNewLinha As New VB6FixedString(551)
        On Error GoTo Trata_Erro

        '' FilePrintLine6() Grava o Registro no Arquivo Texto do Magnetico

        Select Case pTpReg
            Case 0
                strNewLinha.Value = Reg0Tx
                FilePrintLine6(CInt(ArqMagto), strNewLinha.Value)
            Case 1
                strNewLinha.Value = Reg1Tx
                FilePrintLine6(CInt(ArqMagto), strNewLinha.Value)
                ' Only types 1 and 2 are counted; types 0 and 9 are written without touching a
                ' counter.
                vr_Tp1_Tot = vr_Tp1_Tot + 1
            Case 2
                strNewLinha.Value = Reg2Tx
                FilePrintLine6(CInt(ArqMagto), strNewLinha.Value)
                vr_Tp2_Tot = vr_Tp2_Tot + 1
            Case 9
                strNewLinha.Value = Reg9Tx
                FilePrintLine6(CInt(ArqMagto), strNewLinha.Value)
        End Select

        fGravaRAIS = 0

Final:
        Exit Function

Trata_Erro:
        ' Same result codes as the other handlers: 5 resumes next, 4 retries, anything else
        ' returns -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação RAIS")
            Case 5
                Resume Next
            Case 4
                Resume
        End Select
        fGravaRAIS = -1
        Resume Final
    End Function


    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        ' Show with 0 opens the report form modeless, so the hourglass is restored as soon as it
        ' appears.
        f76RaisEspImp.Show(0, Nothing)
        Me.Refresh()
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub
    ''' <summary>
    ''' The only toolbar key handled is "SAI", which unloads the form. Errors are just displayed.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado

        On Error GoTo TrataErro

        Select Case button.Key
            Case "SAI"
                Unload6(Me)
        End Select

        Exit Sub

TrataErro:
        Dim vCR As Short
        vCR = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub
    Private Sub Form_Load() Handles MyBase.Load

        setaHelpContextID(Me)
        Me.Icon = FMDI.Icon
        Top = 50
        Left = 200
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

        With oEstCUs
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

        ' chkGlobal is enabled only when CR_Restricao returns 0.
        If oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        sCodEmp = HSIS.CodEmpresa

        Me.lblRacaCor.Caption = ""

        opTpPess(0).Value = True
        sCarregaTpPess(lstTpPes, 4)

        ' lblEspelho, cmdRelEsp and ShpEspelho are visible only when CustomID is "CST0004".
        If HSIS.CustomID = "CST0004" Then
            Me.lblEspelho.Visible = True
            Me.cmdRelEsp.Visible = True
            Me.ShpEspelho.Visible = True
        Else
            Me.lblEspelho.Visible = False
            Me.cmdRelEsp.Visible = False
            Me.ShpEspelho.Visible = False
        End If

        ' The increment comes before the mask checks, so an early Exit Sub still leaves it raised.
        ' Form_Unload lowers it again.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1

        ''Obter Máscara e formato cadastrado para o CNPJ
        If oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            With oErr
                Call .CR_Msg(30, 64, "Crítica")
            End With
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCGC.Mask = CGCMask
        End If

        ''Obter Máscara e formato cadastrado para o CEI
        If oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat) > 0 Then
            With oErr
                Call .CR_Msg(31, 64, "Crítica")
            End With
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCEI.Mask = CEImask
        End If

        ''Obter Máscara e formato cadastrado para o CPF
        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            With oErr
                Call .CR_Msg(32, 64, "Crítica")
            End With
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCPF.Mask = CPFMask
            ' Both CPF inputs share the same mask.
            txeCpfRespEntrega.Mask = CPFMask
        End If

        ''Obter Máscara e formato cadastrado para o Código do municipio
        If oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat) > 0 Then
            With oErr
                Call .CR_Msg(34, 64, "Crítica")
            End With
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCodMunIBGE.Mask = CodMnIBGEmask
        End If

        ' Reached only when all four masks load.
        oAudit.CR_Registra("RAIS")

    End Sub
    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        'muda para o drive de origem ao sair
        On Error Resume Next
        ChDrive(HSIS.Drive)

        dset = Nothing
        dsetvt = Nothing
        dsetrat = Nothing
        dsetrai = Nothing

        oRais = Nothing
        oRaisTrab = Nothing
        oEstCUs = Nothing

        DoEvents6()
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1
    End Sub

    ''' <summary>
    ''' Returns 0 on success or -1 on failure, filling the shared address and phone variables for
    ''' the branch.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short

        Dim rc As Short
        Dim Sql As String
        Dim StrTel As String
        Dim posTe As Short
        Dim rsFil As ADODB.Recordset
        Dim strCodEmp As String
        Dim xi As Short

        On Error GoTo Trata_Erro

        ' A missing branch leaves all of these placeholders. A bad phone leaves the address filled
        ' from the row but DDDTelefone and NroTelefone still at "0".
        rua = " " 'Necessario para nao haver erro na gravacao do Reg. 2
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cdmunic = "0"
        cidade = " "
        estado = " "
        DDDTelefone = "0"
        NroTelefone = "0"
        StrTel = ""

        strCodEmp = sCodEmp

        xi = 0

' Jump target for retrying the same branch number under the next unified company code.
NovaFilialUnif:
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(strCodEmp, "'", "''") & "'"

        Sql = Sql & " AND filNroFilial = " & PNroFilial
        rsFil = HSIS.BDConexao.Execute(Sql)
        If rsFil.EOF Then

            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                rc = oErr.CR_Msg(378, 16, "Crítica")
                fPesqFil = -1
                GoTo Final
            Else
                ' xi keeps its value across jumps, so each pass starts at the next index, and the
                ' GoTo leaves the loop after one step. For example, with tbEmpUnif bounded 0 to 2,
                ' the order is sCodEmp, then tbEmpUnif(1), then tbEmpUnif(2), then the message.
                For xi = xi + 1 To UBound6(tbEmpUnif, 1)
                    strCodEmp = tbEmpUnif(xi)
                    rsFil.Close()
                    rsFil = Nothing
                    GoTo NovaFilialUnif
                Next xi

                ' Reached only when every listed company has been tried without a match.
                MsgBox6("Filial inexistente no Cadastro de Filiais! " & "RAIS - PesquisaFilial " & strCodEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
                GoTo Final
            End If
        Else
            ' rua is the street-type text from CR_fGetCodPteCarac, a space, then the street name.
            rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rsFil.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & rsFil.Fields("filEndRua").Value

            numero = rsFil.Fields("filEndNumero").Value
            complem = rsFil.Fields("filEndComplem").Value
            bairro = rsFil.Fields("filEndBairro").Value

            cep = rsFil.Fields("filEndCEP").Value
            cdmunic = rsFil.Fields("filCodMunIBGE").Value
            cidade = rsFil.Fields("filEndCidade").Value
            estado = rsFil.Fields("filEndEstado").Value

            ' The phone must be "DDD-number" with both parts numeric. For example, "11-33334444"
            ' splits into "11" and "33334444". "1133334444" has no hyphen and "-3333" has an empty
            ' DDD, so both fail with message 374.
            StrTel = Trim(rsFil.Fields("filTelefone").Value)
            posTe = InStr(StrTel, "-")
            If posTe = 0 Then
                rc = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
                GoTo Final
            Else
                If Not IsNumeric6(Mid(StrTel, 1, posTe - 1)) Then
                    rc = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                    fPesqFil = -1
                    GoTo Final
                End If
                If Not IsNumeric6(Mid(StrTel, posTe + 1, Len6(StrTel))) Then
                    rc = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                    fPesqFil = -1
                    GoTo Final
                Else
                    DDDTelefone = Mid(StrTel, 1, posTe - 1)
                    ' Using Len6 as the length simply takes the rest of the string after the
                    ' hyphen.
                    NroTelefone = Mid(StrTel, posTe + 1, Len6(StrTel))
                    fPesqFil = 0
                End If
            End If
        End If

Final:
        If Not (rsFil Is Nothing) Then rsFil.Close()
        rsFil = Nothing
        Sql = ""
        Exit Function

Trata_Erro:
        ' A 5 or 4 resumes or retries. Otherwise the function returns -1 and Final closes rsFil.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Filial: " & PNroFilial)
            Case 5
                Resume Next
            Case 4
                Resume
        End Select
        fPesqFil = -1
        Resume Final
    End Function

End Class
