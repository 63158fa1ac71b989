' Event handlers and helpers for a RAIS form. The helpers format values into fixed-width digit
' strings, strip non-digits, and fill a list box with person types read through the shared
' database connection. The handlers switch the CNPJ, CEI and CPF frames from the person-type
' option buttons and copy picklist return values into fields, routed by picklist index. They also
' apply input masks when fields gain focus and validate the state and value fields when Enter is
' pressed. Leaving the year field sets the shared dtInicio and DtFinal fields.
Imports System.Math
Imports VBLibrary.VB6Methods

Partial Friend Class f77Rais2011
    Inherits VBLibrary.VB6Form

    Public WithEvents frCPF As VBLibrary.VB6Frame
    Public WithEvents frCei As VBLibrary.VB6Frame
    Public WithEvents frCNPJ As VBLibrary.VB6Frame

    ''' <summary>
    ''' Returns eight digits with no separator: six integer digits, then two decimal digits. For
    ''' example, 1234.5 becomes "001234.50", then "001234" &amp; "50", giving "00123450". Zero, or
    ''' any error raised while converting, gives "00000000".
    ''' </summary>
    Private Function fFmtVlr6x2(ByVal pValor As Object) As String
        On Error GoTo L0
        Dim Valor As Double

        Valor = oLib.CR_fFormataValor(pValor)
        If Valor = 0 Then
            fFmtVlr6x2 = "00000000"
        Else
            fFmtVlr6x2 = Strings.Left(Format6(Valor, "000000.00"), 6) & Strings.Right(Format6(Valor, "000000.00"), 2)
        End If

        Exit Function
L0:
        fFmtVlr6x2 = "00000000"
    End Function

    ''' <summary>
    ''' Keeps only the characters 0 to 9 after trimming, so "12.345/0001-9" gives "1234500019".
    ''' Blank input returns "0", but non-blank input with no digits returns "".
    ''' </summary>
    Private Function fSoNumeros(ByVal pValor As String) As String
        Dim vlrTrat As String
        Dim vlrSoNum As String = ""
        Dim vlrTam As Short
        Dim vlrPos As Short

        vlrTrat = Trim(pValor)
        vlrTam = Len6(vlrTrat)

        If vlrTam = 0 Then
            fSoNumeros = "0"
        Else
            For vlrPos = 1 To vlrTam
                If Mid(vlrTrat, vlrPos, 1) >= "0" And Mid(vlrTrat, vlrPos, 1) <= "9" Then vlrSoNum = vlrSoNum & Mid(vlrTrat, vlrPos, 1)
            Next
            fSoNumeros = vlrSoNum
        End If
    End Function

    ''' <summary>
    ''' Adds one "code-denomination" item per TIPO_PESSOA row. Mode 0 filters on tppTipoFisJur = 1,
    ''' mode 4 also requires tppPesFisCadastro = 1, and mode 2 takes every row. Any other mode
    ''' leaves the query empty, so the error handler runs.
    ''' </summary>
    Private Sub sCarregaTpPess(ByRef pLstTpPess As VBLibrary.VB6ListBox, ByRef pModo As Short)
        Dim sQuery As String = ""
        Dim rsTmp As ADODB.Recordset
        Dim vrMsgErro As Short
        Dim vlrContRS As Short

        On Error GoTo L1

        Select Case pModo
            Case 0
                sQuery = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
            Case 2
                sQuery = "SELECT * FROM TIPO_PESSOA"
            Case 4
                sQuery = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
        End Select
        rsTmp = HSIS.BDConexao.Execute(sQuery)
        vlrContRS = 0
        Do While Not rsTmp.EOF
            pLstTpPess.AddItem(rsTmp.Fields("tppCodTipoPessoa").Value & "-" & rsTmp.Fields("tppDenominacao").Value)
            vlrContRS = vlrContRS + 1
            ' Grows vtTpPess to the row count read so far, and Preserve keeps its existing
            ' entries.
            ReDim Preserve vtTpPess(vlrContRS)
            rsTmp.MoveNext()
        Loop
L0:
        ' The Nothing check lets this cleanup run even when the failure happened before the
        ' recordset was assigned.
        If Not rsTmp Is Nothing Then rsTmp.Close()
        rsTmp = Nothing
        sQuery = ""

        Exit Sub
L1:
        ' A result of 4 retries the failing statement, and 5 skips it. Any other result jumps to
        ' the cleanup at L0.
        vrMsgErro = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Tipos de Pessoa - RAIS")
        Select Case vrMsgErro
            Case 4
                Resume
            Case 5
                Resume Next
            Case Else
                Resume L0
        End Select
    End Sub

    Private Sub opLocEnd_Click(ByRef Index As Short)
    End Sub

    Private Sub opTpPess_Click(ByRef Index As Short)
        ' Option 0 shows only the CNPJ frame and option 1 only the CEI frame. Any other selection
        ' shows the CPF frame.
        If opTpPess.Item(0).Value = True Then
            frCNPJ.Visible = True
            frCei.Visible = False
            frCPF.Visible = False
            Exit Sub
        End If
        If opTpPess.Item(1).Value = True Then
            frCNPJ.Visible = False
            frCei.Visible = True
            frCPF.Visible = False
        Else
            frCNPJ.Visible = False
            frCei.Visible = False
            frCPF.Visible = True
        End If
    End Sub

    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        ' A false Status clears the targets of indexes 0 and 4, while the index 1 state field
        ' keeps its text. The mouse pointer is reset on both paths.
        If Status = False Then
            Select Case Indice
                Case 0
                    txRacaCor.Text = ""
                    lblRacaCor.Caption = ""
                Case 4
                    vrCodGrupo = 0
                    txDenomGrupo.Text = ""
            End Select
            Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        Select Case Indice
            Case 0
                txRacaCor.Text = PL1.Retorno1
                lblRacaCor.Caption = PL1.Retorno2
            Case 1
                txEndEstado.Text = PL1.Retorno1
            Case 4
                ' Stores the group code as a number via Val and selects the second opGrupo option
                ' so the chosen group takes effect.
                vrCodGrupo = Val(PL1.Retorno1)
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo.Item(1).Value = True
        End Select
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        Dim vrMsgErro As Short

        ' The handler's return code is not used here; only the mouse pointer is restored.
        vrMsgErro = oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        txeAnoRef.Mask = "####"
    End Sub

    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
        ' A year of "2011" gives dtInicio "01/01/2011" and DtFinal "31/12/2011". An empty field
        ' clears both dates.
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = Format6(dtInicio, "dd/mm/yyyy")
            DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = Format6(DtFinal, "dd/mm/yyyy")
        Else
            dtInicio = ""
            DtFinal = ""
        End If
    End Sub

    Private Sub txeDtGeracao_GotFocus() Handles txeDtGeracao.GotFocus
        txeDtGeracao.Mask = "##/##/####"
    End Sub

    Private Sub txeDtRetif_GotFocus() Handles txeDtRetif.GotFocus
        txeDtRetif.Mask = "##/##/####"
    End Sub

    Private Sub txeEndCep_GotFocus() Handles txeEndCep.GotFocus
        txeEndCep.Mask = "#####-###"
    End Sub

    Private Sub txEndEstado_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txEndEstado.KeyDown
        Dim lclDescr As String

        ' Enter uppercases the state code and looks up its description among the ESTADO
        ' characteristics. An empty description shows message 24 and returns focus to the field.
        If KeyCode = System.Windows.Forms.Keys.Return Then
            If Trim(txEndEstado.Text) <> "" Then
                txEndEstado.Text = UCase(txEndEstado.Text)
                lclDescr = oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text)
                If lclDescr = "" Then
                    oErr.CR_Msg(24, 64, "Crítica")
                    txEndEstado.SetFocus()
                End If
            End If
        End If
    End Sub

    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        ' Enter rejects non-numeric text with message 24 and refocuses. Otherwise it reformats the
        ' text with thousands separators and two decimals.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If IsNumeric6(txVal.Text) = False Then
                oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
            Else
                txVal.Text = Format6(txVal.Text, "#,##0.00")
            End If
        End If
    End Sub

    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        ' Applies the same formatting when focus leaves, but non-numeric text is left as typed and
        ' no message is shown.
        If IsNumeric6(txVal.Text) Then
            txVal.Text = Format6(txVal.Text, "#,##0.00")
        End If
    End Sub
End Class
