' Prints identification labels through a report manager, driven by toolbar buttons. Load centers
' the form, fills the branch combo, and prepares the toolbar and report preview. The print button
' runs sImprime, which builds a print mask, a selection formula, and four report formulas, then
' runs the report. The recordset field is shared by printing and unload, and unload closes it.
#Region "Imports"
Imports VBLibrary
Imports CRRelMgr80
#End Region

Partial Friend Class fInNrEtq
    Inherits VB6Form

    'UPGRADE_WARNING: Form evento Form.Load tem um novo comportamento. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/shared/input.htm#3EE6CFA5-A0A4-479D-9B48-EEA2158F2F43'
    'UPGRADE_WARNING: O evento Form_Load() do RotAnu.fInNrEtq foi atualizado para Form_Load(). Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/shared/input.htm#A9E4979A-37FA-4718-9994-97DD76ED70A7'
    Private Sub Form_Load() Handles MyBase.Load
        Call CR77Lib.setaHelpContextID(Me)

        CR_s76CenterForm(Me)

        ' The branch combo is filled here; its text is later passed unquoted as the FilialResp
        ' formula.
        Call CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 0)

        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000001")

        ' The preview setup on the next line applies to this new instance, which sImprime later
        ' reuses.
        Report1 = New CRGerenciadorRelatorios
        CR_s77SetRPreviewDim(Report1, "Etiqueta de Identificação")
    End Sub

    Private Sql As String = ""
    Private dset As ADODB.Recordset
    Private Report1 As CRGerenciadorRelatorios = New CRGerenciadorRelatorios

    Private Sub sImprime()

        Dim i As Short
        Dim Mascara As String = ""
        Dim MascaraSeq As String = ""
        Dim pMascara As Object = Nothing
        Dim cFormula As String = ""

        On Error GoTo TrataErro

        'Monta ou conhece a máscara de impressão para a Copactual
        i = CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", pMascara, MascaraSeq)
        ' A positive return aborts with a message before the hourglass is set, so the pointer
        ' needs no reset here.
        If i > 0 Then
            Call oErr.CR_Msg(cr77LibMens.CR_ERRO30, vbExclamation, "Crítica")
            Exit Sub
        End If

        ' From here every exit path, including errors through LbFim, restores the default pointer.
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Only the first 30 characters are scanned, stopping at the first space: "@" becomes "X",
        ' a backslash is dropped, and anything else is copied. For example, "@@\-@@ " yields
        ' "XX-XX".
        For i = 1 To 30
            Select Case Mid(MascaraSeq, i, 1)
                Case " "
                    Exit For
                Case "@"
                    Mascara = Mascara & "X"
                Case "\"
                Case Else
                    Mascara = Mascara & Mid(MascaraSeq, i, 1)
            End Select
        Next i

        Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)

        'Parametros de Seleção
        cFormula = "{EMPRESA.empCodEmpresa} = '" & HSIS.CodEmpresa & "'"

        ' Each option limits the report to that table's 'A' rows whose register number is at most
        ' the NroEtq formula and whose branch matches FilialResp. Both formulas are set below.
        If opTpAcomp.Item(0).Value Then
            cFormula = cFormula & " AND {INSTRNRCAD.incTipo} = 'A' and {INSTRNRCAD.incNroReg} <= {@NroEtq} and {FILIAL.filNroFilial} = {@FilialResp}"
        ElseIf opTpAcomp.Item(1).Value Then
            cFormula = cFormula & " AND {INSTRNRFOL.infTipo} = 'A'  and {INSTRNRFOL.infNroReg} <= {@NroEtq} and {FILIAL.filNroFilial} = {@FilialResp}"
        Else
            cFormula = cFormula & " AND {INSTRNRTAB.intTipo} = 'A' and {INSTRNRTAB.intNroReg} <= {@NroEtq} and {FILIAL.filNroFilial} = {@FilialResp}"
        End If

        Report1.SelectionFormula = cFormula

        ' Formula slots 0 to 3 hold the mask, the branch, TpAcomp and NroEtq, in that order.
        Report1.SetFormula("maskImpFilial= '" & Mascara & "'", 0)
        Report1.SetFormula("FilialResp= " & cbFilial.Text, 1)


        'texto 1 com cada tipo de arquivo
        If Not dset Is Nothing AndAlso dset.State <> ADODB.ObjectStateEnum.adStateClosed Then dset.Close()
        ' For the chosen option, the company's 'C' row in the matching table supplies the label
        ' count. With no such row, message 291 is shown and printing stops. A text value that
        ' CShort cannot convert jumps to TrataErro.
        If opTpAcomp.Item(0).Value Then
            Report1.SetFormula("TpAcomp= 1", 2)
            Sql = "SELECT * FROM INSTRNRCAD WHERE incCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
            Sql = Sql & " AND incTipo = " & "'C'"
            dset = HSIS.BDConexao.Execute(Sql)

            If dset.EOF Then
                Call oErr.CR_Msg(291, vbExclamation, "Crítica")
                Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
                Exit Sub
            End If

            Report1.SetFormula("NroEtq= " & CShort(dset.Fields("incTexto1").Value), 3)
        End If
        If opTpAcomp.Item(1).Value Then
            Report1.SetFormula("TpAcomp= 2", 2)
            Sql = "SELECT * FROM INSTRNRFOL WHERE infCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
            Sql = Sql & " AND infTipo = " & "'C'"
            dset = HSIS.BDConexao.Execute(Sql)

            If dset.EOF Then
                Call oErr.CR_Msg(291, vbExclamation, "Crítica")
                Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
                Exit Sub
            End If

            Report1.SetFormula("NroEtq= " & CShort(dset.Fields("infTexto").Value), 3)
        End If
        If opTpAcomp.Item(2).Value Then
            Report1.SetFormula("TpAcomp= 3", 2)
            Sql = "SELECT * FROM INSTRNRTAB WHERE intCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
            Sql = Sql & " AND intTipo = " & "'C'"
            dset = HSIS.BDConexao.Execute(Sql)

            If dset.EOF Then
                Call oErr.CR_Msg(291, vbExclamation, "Crítica")
                Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
                Exit Sub
            End If

            Report1.SetFormula("NroEtq= " & CShort(dset.Fields("intTexto").Value), 3)
        End If

        ' The report file is resolved from the "rrinet" name before the report runs.
        Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrinet", False, 0)

        ' On failure, the report manager's own error code and message are shown instead of a
        ' runtime error.
        If Not Report1.Action(1) Then
            i = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, vbCritical, "Impressão", 0)
        End If

' Both normal completion and the error handler end here, so the pointer reset happens once.
LbFim:
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub
TrataErro:
        i = oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical, "Impressão", 0)
        Resume LbFim
    End Sub

    'UPGRADE_WARNING: O evento CRTBAR1.Clicado tem um novo comportamento. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/shared/input.htm#3EE6CFA5-A0A4-479D-9B48-EEA2158F2F43'
    Private Sub CRTBAR1_Clicado(ByVal button As VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo LbErr

        ' Only the "SAI" and "IMPRIME" keys act; any other button key is ignored.
        Select Case button.Key
            Case "SAI"
                'UPGRADE_WARNING: Descarregar um Form sai do escopo da memória e libera todos os recursos associados a ele. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/shared/input.htm#CA5B8DE0-F0AD-4B34-A6AC-D82F3AE90F35'
                VB6Methods.Unload6(Me)
            Case "IMPRIME"
                sImprime()
        End Select

        Exit Sub
LbErr:
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical, "Operação", 0)
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        ' Errors are ignored, so unload still completes when the recordset was never opened or is
        ' already closed.
        On Error Resume Next
        dset.Close()
        dset = Nothing
        Sql = ""
    End Sub
End Class
