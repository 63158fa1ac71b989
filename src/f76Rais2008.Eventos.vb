' Event handlers and helpers for the RAIS form. They format values and digit strings, load person
' types from the database into a list box, and react to the form's fields. The picklist control
' PL1 reports a chosen value through its Change event, which writes it into the race/color field
' or the state field and then resets the mouse pointer. When the year field loses focus it sets
' the shared dtInicio and DtFinal range. Masked fields get their masks on focus, and the state and
' value fields are checked when Enter is pressed.
Option Strict Off
Option Explicit On

Partial Friend Class f76Rais2008
	Inherits VBLibrary.VB6Form
    '-------------------------------------------------------- CONTROLES
    '-------------------------------------------------------- OPTION BUTTON

    '--------------------------------------------------------- VARIÁVEIS
    ' Variáveis para armazenar os tipos de pessoas
    Dim vtTpPess As Object()

    ''' <summary>
    ''' Returns eight digits, six integer and two decimal, with no separator. For example, 1234.5
    ''' formats to "001234.50", and its first six and last two characters give "00123450". Zero and
    ''' any conversion error both give "00000000".
    ''' </summary>
    Private Function fFmtVlr6x2(ByVal pValor As Object) As String

        On Error GoTo Erro

        Dim dVal As Double

        dVal = CDbl(oLib.CR_fFormataValor(pValor))

        'Faz a formatação
        If dVal = 0 Then
            fFmtVlr6x2 = "00000000"
        Else
            fFmtVlr6x2 = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(dVal, "000000.00", 0, 0), 6) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(dVal, "000000.00", 0, 0), 2)
        End If

        Exit Function

Erro:
        fFmtVlr6x2 = "00000000"

    End Function
    ''' <summary>
    ''' Keeps only the characters 0-9 of the trimmed input, so "12.345-6" gives "123456". Empty or
    ''' blank input gives "0", but non-blank input with no digits gives an empty string.
    ''' </summary>
    Private Function fSoNumeros(ByVal pValor As String) As String

        Dim sVal As String, iPos As Short, iTam As Short, sExp As String

        'Elimina os brancos em ambos os lados (trim = LTrim(RTrim(nome) )
        sVal = Trim(pValor)

        'Recupera o tamanho de sVal
        iTam = VBLibrary.VB6Methods.Len6(sVal)

        sExp = ""

        'Verifica se o tamanho é zero
        If iTam = 0 Then
            fSoNumeros = "0"
        Else
            For iPos = 1 To iTam
                ' Verifica se é número
                If Mid(sVal, iPos, 1) >= "0" And Mid(sVal, iPos, 1) <= "9" Then
                    sExp = sExp & Mid(sVal, iPos, 1)
                End If
            Next iPos
            fSoNumeros = sExp
        End If

    End Function
    ''' <summary>
    ''' Appends "code-denomination" items read from TIPO_PESSOA to whatever the list already holds.
    ''' pModo picks the filter: 0 keeps rows with tppTipoFisJur = 1, 2 keeps all rows, and 4 also
    ''' requires tppPesFisCadastro = 1.
    ''' </summary>
    Private Sub sCarregaTpPess(ByRef pLstTpPess As VBLibrary.VB6ListBox, ByRef pModo As Short)

        Dim sSQL As String
        Dim iTam As Short
        Dim rsTpPess As ADODB.Recordset

        sSQL = ""
        'Configura o SQL
        On Error GoTo Erro

        ' Any other pModo leaves sSQL empty when it is executed.
        Select Case pModo
            Case 0
                sSQL = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
            Case 2
                sSQL = "SELECT * FROM TIPO_PESSOA"
            Case 4
                sSQL = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
        End Select

        'Faz a leitura dos Tipos de Pessoa (para preenchimento da list)
        rsTpPess = HSIS.BDConexao.Execute(sSQL)

        iTam = 0
        'Percorre a consulta ate chegar EOF (End of File)
        Do While Not rsTpPess.EOF
            'Acrescenta o tipo de pessoa lido na List
            pLstTpPess.AddItem(rsTpPess.Fields.Item("tppCodTipoPessoa").Value & "-" & rsTpPess.Fields.Item("tppDenominacao").Value, -1)
            'Incrementa os Totalizadores
            iTam = iTam + 1
            ' Resizes vtTpPess so its upper bound equals the number of rows read so far, and
            ' Preserve keeps the earlier elements.
            ReDim Preserve vtTpPess(iTam)

            'Vai para o proximo registro
            rsTpPess.MoveNext()
        Loop

' Reached after normal reading and from the error handler alike, so the recordset is closed on
' both paths; the Nothing check covers an error raised before the query returned.
Sair:
        'Fecha os dados
        If Not rsTpPess Is Nothing Then rsTpPess.Close()
        rsTpPess = Nothing

        sSQL = ""
        Exit Sub

Erro:
        ' The answer from CR_TrataErros decides the path: Retry runs the failing statement again,
        ' Ignore continues after it, and any other answer leaves through Sair.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Tipos de Pessoa - RAIS")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Ignore
                Resume Next
        End Select
        'Fecha os Dados e sai da rotina

        Resume Sair

    End Sub
    Private Sub opLocEnd_Click(ByRef Index As Short)
    End Sub
    ''' <summary>
    ''' Shows exactly one of the CNPJ, CEI and CPF frames: option 0 selects CNPJ, option 1 selects
    ''' CEI, and anything else selects CPF.
    ''' </summary>
    Private Sub opTpPess_Click(ByRef Index As Short)
        If opTpPess.Item(0).Value = True Then
            frCNPJ.Visible = True
            frCei.Visible = False
            frCPF.Visible = False
        ElseIf opTpPess.Item(1).Value = True Then
            frCNPJ.Visible = False
            frCei.Visible = True
            frCPF.Visible = False
        Else
            frCNPJ.Visible = False
            frCei.Visible = False
            frCPF.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Status False means nothing was chosen, so for index 0 the race/color code and label are
    ''' cleared. Status True copies Retorno1 into the field for that index, index 1 being the state,
    ''' and also copies Retorno2 into the label for index 0. Both branches restore the default
    ''' pointer.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        If Status = False Then
            Select Case Indice
                Case 0
                    txRacaCor.Text = ""
                    lblRacaCor.Caption = ""
                Case 1

            End Select
            MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        Else
            Select Case Indice
                Case 0
                    txRacaCor.Text = PL1.Retorno1
                    lblRacaCor.Caption = PL1.Retorno2
                Case 1
                    txEndEstado.Text = PL1.Retorno1
            End Select
            MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        End If
    End Sub
    ''' <summary>
    ''' Reports picklist errors through the shared handler and restores the default pointer.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        '*************************************************************************************
        '** Tratamento de Erro
        '*************************************************************************************
        oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub
    '-------------------------------------------------- CONFIGURA DATAS REL. ANUAL
    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        txeAnoRef.Mask = "####"
    End Sub
    ''' <summary>
    ''' Turns the typed year into the reporting range, so 2008 gives dtInicio "01/01/2008" and
    ''' DtFinal "31/12/2008". An empty year clears both.
    ''' </summary>
    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = VBLibrary.VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)

            DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = VBLibrary.VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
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
    ''' <summary>
    ''' On Enter the code is uppercased and, if not blank, looked up under ESTADO. An empty
    ''' description marks an unknown code, which shows message 24 and returns focus to the field.
    ''' </summary>
    Private Sub txEndEstado_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txEndEstado.KeyDown
        If KeyCode = 13 Then 'enter
            txEndEstado.Text = UCase(txEndEstado.Text)
            If Trim(txEndEstado.Text) <> "" Then
                If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
                    oErr.CR_Msg(24, 64, "Crítica")
                    txEndEstado.SetFocus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' On Enter, non-numeric text shows message 24 and keeps focus, while numeric text is rewritten
    ''' with thousands grouping and two decimals.
    ''' </summary>
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        If KeyAscii = 13 Then
            If Not VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
                oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
            Else
                txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the same formatting on leaving the field, but non-numeric text is left unchanged and
    ''' no message is shown.
    ''' </summary>
    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
            txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub
End Class
