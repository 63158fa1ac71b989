' Event handlers for a form that gathers filters (reference year, retention code, person or
' external beneficiary, rubric group) and starts report generation from its toolbar. The shared
' pick list control PL1 is set up in cmdPLst_Click and reports back through PL1_Change, which
' fills the matching fields and module variables such as vrCodPessoa and vrCodGrupo. The year
' field's LostFocus builds dtInicio and DtFinal, which the person query needs, so the year must be
' left before that pick list runs. Form_Load creates the data objects and the report manager, and
' Form_Unload releases them and undoes the load-time counter increment.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports ADODB
Imports CRPLst80.PL
Imports CRRelMgr80.CRGerenciadorRelatorios
Imports CRToolBar80.CRTBAR
Imports CRErro80.CRGerenciadorDeErros
Imports CRLib80.CRBiblioteca
Partial Class f77ComprovRendimentosRRA2013
    Inherits VB6Form


    ''' <summary>
    ''' Configures PL1 for the pick list chosen by Index and opens it with Ativa. The selection
    ''' comes back in PL1_Change under the same Indice (0 person, 1 retention code, 4 group).
    ''' PL1.Sql holds only the table and WHERE part of the query, with no SELECT.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)
        Dim vl_Sql As String = ""
        ' The hourglass is reset on each validation exit below, and otherwise in PL1_Change or
        ' PL1_TrapError once the pick list answers.
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        PL1.DBConexao = HSIS.BDConexao
        PL1.DBClasse = HSIS.BDClasse
        PL1.Indice = Index
        PL1.Tipo = CRPLst80.crEnumTipoPickList.tpPickList

        Select Case Index
            Case 0
                ' Val turns an empty or non-numeric year into 0, so a blank field fails here the
                ' same way as "1800" does.
                If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
                    oErr.CR_Msg(24, vbInformation, "Crítica")
                    txeAnoRef.SetFocus()
                    Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
                    Exit Sub
                End If

                If Trim(txCdRetIR.Text) = "" Then
                    oErr.CR_Msg(293, vbInformation, "Crítica")
                    cmdPLst(1).SetFocus()
                    Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
                    Exit Sub
                End If

                ' The registration is optional here, but if typed it must be numeric and nonzero,
                ' so "0" or "12a" is rejected.
                If Trim(txNroMatric.Text) <> "" AndAlso (Not VB6Methods.IsNumeric6(txNroMatric.Text) Or Val(txNroMatric.Text) = 0) Then
                    oErr.CR_Msg(24, vbInformation, "Crítica")
                    txNroMatric.SetFocus()
                    Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
                    Exit Sub
                End If

                ' Option 0 lists employees from the financial headers in the year's date range.
                ' Otherwise it lists external beneficiaries filtered directly by the reference
                ' year.
                If opBenImp(0).Value Then
                    PL1.Titulo = "Matrículas (Selecione na Coluna Matrícula)"
                    ' BDClasse 0 gets the bracketed DISTINCT form, and every other database class
                    ' gets the plain form.
                    If HSIS.BDClasse = 0 Then
                        PL1.Campo1 = "DISTINCT[fihCodPessoa]"
                    Else
                        PL1.Campo1 = "DISTINCT fihCodPessoa"
                    End If
                    PL1.Campo2 = "fihNroMatrExterno"
                    PL1.Campo3 = "fihNomeExtenso"

                    PL1.TituloCol1 = "Cód. Interno"
                    PL1.TituloCol2 = "Matrícula"
                    PL1.TituloCol3 = "Nome"

                    vl_Sql = "FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC"
                    vl_Sql = vl_Sql & " WHERE fihCodEmpresa ='" & HSIS.CodEmpresa & "'"

                    vl_Sql = vl_Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
                    ' Single quotes are doubled so that a quote typed in the retention code cannot
                    ' end the SQL literal.
                    vl_Sql = vl_Sql & " AND tppCodRetencao = '" & Replace(txCdRetIR.Text, "'", "''") & "'"
                    vl_Sql = vl_Sql & " AND fihCodPessoa = pfuCodPessoa"

                    ' The contract must start no later than 31/12 of the year, and the payment
                    ' date must fall inside that year. Both dates come from txeAnoRef_LostFocus.
                    vl_Sql = vl_Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

                    vl_Sql = vl_Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
                    vl_Sql = vl_Sql & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

                    If Trim(txNroMatric.Text) <> "" Then
                        ' The value is compared unquoted after Val, so "00123" matches 123.
                        vl_Sql = vl_Sql & " AND fihNroMatrExterno =" & Val(txNroMatric.Text)
                    End If
                    PL1.Sql = vl_Sql

                    PL1.SqlOrdCod = "ORDER BY fihNroMatrExterno ASC"
                    PL1.SqlOrdAlfa = "ORDER BY fihNomeExtenso ASC"
                Else
                    PL1.Titulo = "Benef. Externos"

                    PL1.Campo1 = "behCodBenefExt"
                    PL1.Campo2 = "behNomeBenef"
                    vl_Sql = "BENEF_EXT_HEADER WHERE behCodEmpresa='" & HSIS.CodEmpresa & "'"
                    vl_Sql = vl_Sql & " AND behAnoRef= " & Val(GetTextBoxValue(txeAnoRef))
                    vl_Sql = vl_Sql & " AND behCodRetencao='" & Replace(txCdRetIR.Text, "'", "''") & "'"
                    If Trim(txNroMatric.Text) <> "" Then
                        vl_Sql = vl_Sql & " AND behCodBenefExt =" & Val(txNroMatric.Text)
                    End If
                    PL1.Sql = vl_Sql
                    PL1.SqlOrdAlfa = "ORDER BY behNomeBenef ASC"

                End If

            ' Retention codes open as a pick view keyed by the name "CDRETIR" and have no custom
            ' columns.
            Case 1  'Cód Retenção
                PL1.Tipo = CRPLst80.crEnumTipoPickList.tpPickView
                PL1.Titulo = "Cód. de Retenção IRRF"
                PL1.Sql = "CDRETIR"
            Case 4  'Grupo
                PL1.Tipo = CRPLst80.crEnumTipoPickList.tpPickList
                PL1.Titulo = "Grupos de Rubricas"
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                ' Groups are filtered by P_EmpRubrica rather than by HSIS.CodEmpresa.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & P_EmpRubrica & "'"
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
        End Select
        PL1.Ativa()
    End Sub

    ''' <summary>
    ''' Any error raised while generating through sGera is caught here and shown through oErr.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo Err_Renamed
        Select Case button.Key
            Case "SAI"
                VB6Methods.Unload6(Me)
                Exit Sub
            Case "IMPRIME"
                sGera()
                Exit Sub
        End Select
        Exit Sub
Err_Renamed:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        setaHelpContextID(Me)
        Top = 45 : Left = 45
        Icon = FMDI.Icon
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)

        CRTBAR1.CR_SetBarra("0000001")

        oCRndPago = New oCompRendPagos()
        With oCRndPago
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        oCRndPagoRRA = New o77ComprRendPagRRA()
        With oCRndPagoRRA
            .BDConexao = HSIS.BDConexao
            .BDClasse = HSIS.BDClasse
        End With

        oCRndOcor = New oCompRendOcor()
        With oCRndOcor
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        ' Scope option 3 is available only when the security manager reports restriction 0.
        If oSegMgr.CR_Restricao = 0 Then
            opAbrang(3).Enabled = True
        Else
            opAbrang(3).Enabled = False
        End If

        sCodEmp = HSIS.CodEmpresa
        lblCdRet.Caption = ""
        lblNomeColab.Caption = ""
        oModObj.CR_sCarregaFiliais(cbFilial, 0)
        oModObj.CR_sCarregaFiliais(cbFilialC, 0)

        Report1 = New CRRelMgr80.CRGerenciadorRelatorios

        CR_s77SetRPreviewDim(Report1, "Comprovante de Rendimentos")

        oAudit.CR_Registra("Comprovantes de Rendimentos")
        ' Raised on load and lowered in Form_Unload, so it counts open generation forms.
        I_ProcGeracaoAtivo += 1

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        ' Errors are ignored so that one failed release cannot skip the remaining cleanup or the
        ' counter decrement.
        On Error Resume Next
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        dsethea = Nothing
        dsetdet = Nothing
        dsetgsg = Nothing
        dsetdep = Nothing
        oCRndPago = Nothing
        oCRndOcor = Nothing

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

        ' Clearing the default instance makes the next reference create a fresh form.
        My.Forms.f77ComprovRendimentosRRA2013 = Nothing
        I_ProcGeracaoAtivo -= 1
    End Sub

    Private Sub opIdFilial_Click(ByRef Index As Short)
        ' Filial option 0 forces the unify-receipts box off and locks it. Any other option checks
        ' it and leaves it editable.
        If Index = 0 Then
            chkUnifCompr.Value = VBRUN.CheckBoxConstants.vbUnchecked
            chkUnifCompr.Enabled = False
        Else
            chkUnifCompr.Value = VBRUN.CheckBoxConstants.vbChecked
            chkUnifCompr.Enabled = True
        End If
    End Sub

    Private Sub opTpProc_Click(ByRef Index As Short)
        ' Process type 1 forces filial option 0 and disables the alternatives. Any other type
        ' re-enables them and selects option 1.
        If Index = 1 Then
            opIdFilial(0).Value = True
            opIdFilial(1).Enabled = False
            opIdFilial(2).Enabled = False
            Label13.Enabled = False
        Else
            opIdFilial(1).Enabled = True
            opIdFilial(2).Enabled = True
            Label13.Enabled = True
            opIdFilial(1).Value = True
        End If
    End Sub

    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        ' Status False means the pick was cleared, so only the fields tied to that Indice are
        ' reset.
        If Status = False Then
            If Indice = 0 Then
                txNroMatric.Text = ""
                vrCodPessoa = 0
                lblNomeColab.Caption = ""
            ElseIf Indice = 1 Then
                txCdRetIR.Text = ""
                lblCdRet.Caption = ""
                vrDescrRetIR = ""
            ElseIf Indice = 4 Then
                vrCodGrupo = 0
                txDenomGrupo.Text = ""
            End If
        Else
            If Indice = 0 Then
                ' The employee query returns internal code, registration and name in columns 1 to
                ' 3. An external beneficiary's code serves as both the shown number and
                ' vrCodPessoa.
                If opBenImp(0).Value Then
                    ' Setting the text fires txNroMatric_Change, which zeroes vrCodPessoa and the
                    ' name label. The assignments after this line must therefore come after it, or
                    ' they would be wiped.
                    txNroMatric.Text = PL1.Retorno2
                    vrCodPessoa = PL1.Retorno1
                    lblNomeColab.Caption = PL1.Retorno3
                Else
                    txNroMatric.Text = PL1.Retorno1
                    vrCodPessoa = PL1.Retorno1
                    lblNomeColab.Caption = PL1.Retorno2
                End If
                ' Picking a single person switches the scope to option 2.
                opAbrang(2).Value = True
            ElseIf Indice = 1 Then
                txCdRetIR.Text = PL1.Retorno1
                lblCdRet.Caption = PL1.Retorno2
                ' Code "0561" with label text "X" gives "0561 - X".
                vrDescrRetIR = txCdRetIR.Text & " - " & lblCdRet.Caption
            ElseIf Indice = 4 Then
                vrCodGrupo = CShort(Val(PL1.Retorno1))
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo(1).Value = True
            End If
        End If
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        ' The four-digit mask is applied only while the field has focus.
        txeAnoRef.Mask = "####"
    End Sub

    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
        If GetTextBoxValue(txeAnoRef) <> "" Then
            ' Year "2013" gives dtInicio "01/01/2013" and DtFinal "31/12/2013". An empty year
            ' clears both, which leaves the employee pick list query without valid dates.
            dtInicio = "01/01/" & GetTextBoxValue(txeAnoRef)
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & GetTextBoxValue(txeAnoRef)
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If
    End Sub

    Private Sub txeDtEmissao_GotFocus() Handles txeDtEmissao.GotFocus
        txeDtEmissao.Mask = "##/##/####"
    End Sub

    Private Sub txNroMatric_Change() Handles txNroMatric.Change
        ' Any edit cancels an earlier pick, so a stale person code is never kept with a changed
        ' number.
        vrCodPessoa = 0
        lblNomeColab.Caption = ""
    End Sub

    Private Sub txNroMatric_KeyPress(ByRef KeyAscii As Short) Handles txNroMatric.KeyPress
        On Error GoTo Err_Renamed
        Dim Resp As Short

        ' Enter runs the same checks as pick list 0, but here the registration is mandatory, and
        ' then it opens that pick list.
        If KeyAscii = 13 Then
            If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
                Resp = oErr.CR_Msg(24, vbInformation, "Crítica")
                txeAnoRef.SetFocus()
                Exit Sub
            End If

            If Trim(txCdRetIR.Text) = "" Then
                Resp = oErr.CR_Msg(293, vbInformation, "Crítica")
                cmdPLst(1).SetFocus()
                Exit Sub
            End If

            If Not VB6Methods.IsNumeric6(txNroMatric.Text) Or Val(txNroMatric.Text) = 0 Then
                Resp = oErr.CR_Msg(24, vbInformation, "Crítica")
                txNroMatric.SetFocus()
                Exit Sub
            End If

            cmdPLst_Click(0)

        End If
Fim:
        Exit Sub
Err_Renamed:

        Resp = oErr.CR_TrataErros(Err.Number, ErrorToString(), vbOKOnly, "Comprovante Rendimentos")
        ' Retry re-runs the failing statement and Ignore continues after it. Any other answer
        ' leaves through Fim.
        Select Case Resp
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        Resume Fim
    End Sub

End Class
