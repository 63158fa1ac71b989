' Event handlers and helpers for a data-entry form. It loads person types from TIPO_PESSOA into a
' list box and shows one of the CNPJ, CEI or CPF frames for the chosen option. It copies picklist
' selections into fields, derives the start and end dates of the reference year, and validates or
' formats values as the user types. The helpers turn amounts into fixed eight-digit strings and
' strip non-digits from text.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports ADODB
Partial Friend Class f77Rais2017AvPrj
    Inherits VB6Form

    ''' <summary>
    ''' Takes the first six and last two characters of the 000000.00 output, which drops the
    ''' separator, so 1234.5 (001234.50) becomes 00123450. Zero, or any error during conversion,
    ''' yields 00000000.
    ''' </summary>
    Private Function fFmtVlr6x2(ByVal pValor As Object) As String
        On Error GoTo Erro_Perform

        If CType(CR77Lib.oLib.CR_fFormataValor(pValor), Double) = 0 Then
            fFmtVlr6x2 = "00000000"
        Else
            fFmtVlr6x2 = VB.Left(Format6(CType(CR77Lib.oLib.CR_fFormataValor(pValor), Double), "000000.00"), 6) & VB.Right(Format6(CType(CR77Lib.oLib.CR_fFormataValor(pValor), Double), "000000.00"), 2)
        End If

        Exit Function
Erro_Perform:

        fFmtVlr6x2 = "00000000"

    End Function
    ''' <summary>
    ''' Keeps only the characters 0 to 9, so "12.345/0001-9" gives "1234500019". Blank input returns
    ''' "0", but non-blank input with no digits returns an empty string.
    ''' </summary>
    Private Function fSoNumeros(ByVal pValor As String) As String

        Dim i As Short
        Dim vAux, vValor As String
        Dim vNumItem As Short

        vAux = Trim(pValor)
        vNumItem = Len6(vAux)
        vValor = ""

        If vNumItem = 0 Then
            fSoNumeros = "0"
            Exit Function
        End If

        For i = 1 To vNumItem
            If (Mid(vAux, i, 1) >= "0") And (Mid(vAux, i, 1) <= "9") Then
                vValor = vValor & Mid(vAux, i, 1)
            End If
        Next i

        fSoNumeros = vValor

    End Function
    ''' <summary>
    ''' pModo 0 filters on tppTipoFisJur = 1, 2 loads every row, and 4 also requires
    ''' tppPesFisCadastro = 1; any other value leaves the SQL empty. Each row becomes a
    ''' "code-denomination" item.
    ''' </summary>
    Private Sub sCarregaTpPess(ByRef pLstTpPess As VB6ListBox, ByRef pModo As Short)

        Dim vSQL As String
        Dim vIndice As Short
        Dim vErr As Short
        Dim rsTpPess As ADODB.Recordset

        vSQL = ""

        On Error GoTo Erro_Perform_L

        Select Case pModo
            Case 0
                vSQL = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
            Case 2
                vSQL = "SELECT * FROM TIPO_PESSOA"
            Case 4
                vSQL = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
        End Select

        rsTpPess = HSIS.BDConexao.Execute(vSQL)

        vIndice = 0

        While Not rsTpPess.EOF
            Call pLstTpPess.AddItem(rsTpPess.Fields("tppCodTipoPessoa").Value & "-" & rsTpPess.Fields("tppDenominacao").Value, -1)
            vIndice = vIndice + 1
            ' Grows vtTpPess by one per row, so its upper bound equals the number of items added.
            ReDim Preserve vtTpPess(vIndice)
            rsTpPess.MoveNext()
        End While

' Reached after the loop or through Resume Erro_Perform, so the recordset is closed on both paths.
Erro_Perform:

        If Not rsTpPess Is Nothing Then
            rsTpPess.Close()
        End If
        rsTpPess = Nothing

        vSQL = ""

        Exit Sub

Erro_Perform_L:

        ' Retry re-runs the failing statement, Ignore continues with the next one, and any other
        ' answer jumps to the cleanup.
        vErr = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Tipos de Pessoa - RAIS")
        Select Case vErr
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        Resume Erro_Perform

    End Sub
    ''' <summary>
    ''' Reads the option values rather than Index, so exactly one frame ends up visible: option 0
    ''' shows CNPJ, option 1 shows CEI, and anything else shows CPF.
    ''' </summary>
    Private Sub opTpPess_Click(ByRef Index As Short)

        If opTpPess.Item(0).Value Then
            frCNPJ.Visible = True
            frCei.Visible = False
            frCPF.Visible = False
        ElseIf opTpPess.Item(1).Value Then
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

        ' False means the picklist returned no selection. Index 0 and index 4 clear their fields,
        ' while the state field of index 1 is left unchanged.
        If Status = False Then

            Select Case Indice

                Case 0

                    txRacaCor.Text = ""
                    lblRacaCor.Caption = ""

                Case 4
                    vrCodGrupo = 0
                    txDenomGrupo.Text = ""

            End Select

            MousePointer = VBRUN.MousePointerConstants.vbDefault

            Exit Sub

        End If

        Select Case Indice
            Case 0

                txRacaCor.Text = PL1.Retorno1
                lblRacaCor.Caption = PL1.Retorno2

            Case 1

                txEndEstado.Text = PL1.Retorno1

            Case 4

                ' A group chosen from the picklist also selects the second group option.
                vrCodGrupo = Val(PL1.Retorno1)
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo(1).Value = True
        End Select
        MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError


        Dim vErro As Short
        ' Reported with style 16; the returned answer is not used.
        vErro = oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub
    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        txeAnoRef.Mask = "####"
    End Sub
    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus

        ' Derives the first and last day of the typed year, so 2017 gives 01/01/2017 and
        ' 31/12/2017. An empty year clears both dates.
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

        Dim vErro As Short

        ' Enter on a blank state is accepted. Otherwise the code is uppercased and looked up as an
        ' ESTADO description, and an empty result shows message 24 and keeps the focus here.
        If KeyCode = 13 Then
            If Trim(txEndEstado.Text) = "" Then
                Exit Sub
            Else
                txEndEstado.Text = UCase(txEndEstado.Text)
                If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
                    vErro = oErr.CR_Msg(24, 64, "Crítica")
                    txEndEstado.SetFocus()
                    Exit Sub
                End If
            End If
        End If

    End Sub
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress

        If KeyAscii = 13 Then
            ' On Enter, non-numeric text shows message 24 and keeps the focus. Numeric text is
            ' reformatted, for example 1234.5 to 1,234.50.
            If Not IsNumeric6(txVal.Text) Then
                Call oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
            Else
                txVal.Text = Format6(txVal.Text, "#,##0.00")
            End If
        End If

    End Sub
    Private Sub txVal_LostFocus() Handles txVal.LostFocus

        ' Leaving the field only reformats numeric text, so invalid text stays as typed.
        If IsNumeric6(txVal.Text) Then
            txVal.Text = Format6(txVal.Text, "#,##0.00")
        End If

    End Sub
End Class
