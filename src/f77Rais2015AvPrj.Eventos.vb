' Event handlers and helpers behind a data-entry form. The form loads TIPO_PESSOA rows into a list
' box, and its option buttons choose which of the CNPJ, CEI or CPF frames is shown. Picklist
' results fill race/colour, state and group fields. Masked boxes get their masks on focus, and the
' reference year sets the form-level dtInicio and DtFinal. Two helpers turn values into
' fixed-width digit strings: one drops the decimal point and the other keeps only digits.
Option Strict Off
Option Explicit On

Imports VBLibrary
Imports CRLib80

Partial Friend Class f77Rais2015AvPrj
    Inherits VB6Form

    '------------------------------------------------------------------------------------------------------
    'FUNCAO: fFmtVlr6x2
    '------------------------------------------------------------------------------------------------------
    Private Function fFmtVlr6x2(ByVal pValor As Object) As String
        On Error GoTo ERR_preValidar
        Dim vValor As Double

        ' The value is first normalised by oLib.CR_fFormataValor and then converted. Any failure
        ' here jumps to the handler, which returns eight zeros.
        vValor = CDbl(oLib.CR_fFormataValor(pValor))
        If vValor = 0 Then
            fFmtVlr6x2 = "00000000"
            Exit Function
        End If

        ' Joining the first six and last two characters drops the decimal separator. For example,
        ' 1234.5 formats as "001234.50" and becomes "00123450".
        fFmtVlr6x2 = Strings.Left(VB6Methods.Format6(vValor, "000000.00", 0, 0), 6) & Strings.Right(VB6Methods.Format6(vValor, "000000.00", 0, 0), 2)

        Exit Function
ERR_preValidar:
        fFmtVlr6x2 = "00000000"
        Exit Function

    End Function

    Private Function fSoNumeros(ByVal pValor As String) As String
        Dim vValor As String
        Dim vtam As Short
        Dim vcont As Short
        Dim vVlrNum As String

        ' Input that is empty after trimming returns "0", but non-empty input with no digits
        ' returns an empty string.
        vValor = Trim(pValor)

        vtam = CShort(VB6Methods.Len6(vValor))
        vVlrNum = ""

        If vtam = 0 Then
            fSoNumeros = "0"
            Exit Function
        End If

        ' Keeps only the characters 0 to 9, so "12.345-67" becomes "1234567".
        For vcont = 1 To vtam
            If (Mid(vValor, vcont, 1) >= "0" And Mid(vValor, vcont, 1) <= "9") Then
                vVlrNum = vVlrNum & Mid(vValor, vcont, 1)
            End If
        Next vcont
        fSoNumeros = vVlrNum

    End Function


    Private Sub sCarregaTpPess(ByRef pLstTpPess As VB6ListBox, ByRef pModo As Short)

        Dim vSql As String
        Dim vcont As Short
        Dim vrsTpPess As ADODB.Recordset

        vSql = ""

        On Error GoTo ErrSCARREGA_TPPESS

        ' Only modes 0, 2 and 4 build a query.
        Select Case pModo
            Case 0 : vSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
            Case 2 : vSql = "SELECT * FROM TIPO_PESSOA"
            Case 4 : vSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
        End Select

        vrsTpPess = HSIS.BDConexao.Execute(vSql)

        vcont = 0
        Do While vrsTpPess.EOF = False

            ' Each row is appended as "code-denomination".
            pLstTpPess.AddItem(vrsTpPess.Fields("tppCodTipoPessoa").Value & "-" & vrsTpPess.Fields("tppDenominacao").Value, -1)

            vcont = vcont + 1
            ' Keeps the form-level array vtTpPess sized to the number of rows read; this loop
            ' assigns none of its elements.
            ReDim Preserve vtTpPess(vcont)

            vrsTpPess.MoveNext()
        Loop

' Cleanup is reached both on normal completion and from the error handler, so the recordset is
' closed either way.
CAR_TPPESS_ERR:
        If Not vrsTpPess Is Nothing Then
            vrsTpPess.Close()
        End If

        vrsTpPess = Nothing

        vSql = ""

        Exit Sub

ErrSCARREGA_TPPESS:

        ' The user's choice in the error dialog decides the outcome: retry re-runs the failing
        ' statement, ignore skips it, and anything else goes to cleanup.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Tipos de Pessoa - RAIS")
            Case vbRetry : Resume
            Case vbIgnore : Resume Next
            Case Else : Resume CAR_TPPESS_ERR
        End Select
    End Sub

    Private Sub opTpPess_Click(ByRef Index As Short)
        ' Index is not used; the option values alone decide the frame. The first option shows
        ' CNPJ, the second CEI, and any other CPF.
        If opTpPess(0).Value Then
            frCNPJ.Visible = True
            frCei.Visible = False
            frCPF.Visible = False
        ElseIf opTpPess(1).Value Then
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

        ' A false Status means the picklist was cancelled. Only indices 0 and 4 have fields
        ' cleared before the mouse pointer is restored.
        If Status = False Then
            Select Case Indice
                Case 0
                    txRacaCor.Text = ""
                    lblRacaCor.Caption = ""
                Case 4
                    vrCodGrupo = 0
                    txDenomGrupo.Text = ""
            End Select
            GoTo PLST_CHG_CANCELA
        End If

        Select Case Indice
            Case 0
                txRacaCor.Text = CStr(PL1.Retorno1)
                lblRacaCor.Caption = CStr(PL1.Retorno2)
            Case 1
                txEndEstado.Text = CStr(PL1.Retorno1)
            Case 4
                ' Storing the group code also selects the second group option.
                vrCodGrupo = CShort(Val(PL1.Retorno1))
                txDenomGrupo.Text = CStr(PL1.Retorno2)
                opGrupo(1).Value = True
        End Select

PLST_CHG_CANCELA:
        ' Both the cancel and accept paths restore the default mouse pointer.
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub


    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        oErr.CR_TrataErros(CodErro, Descricao, vbCritical, "Picklist")
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        Me.txeAnoRef.Mask = "####"
    End Sub

    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
        If CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            ' A year of 2015 gives dtInicio "01/01/2015" and DtFinal "31/12/2015".
            dtInicio = "01/01/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If
    End Sub

    Private Sub txeDtGeracao_GotFocus() Handles txeDtGeracao.GotFocus
        Me.txeDtGeracao.Mask = "##/##/####"
    End Sub


    Private Sub txeDtRetif_GotFocus() Handles txeDtRetif.GotFocus
        Me.txeDtRetif.Mask = "##/##/####"
    End Sub

    Private Sub txeEndCep_GotFocus() Handles txeEndCep.GotFocus
        Me.txeEndCep.Mask = "#####-###"
    End Sub

    Private Sub txEndEstado_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txEndEstado.KeyDown

        ' Validation runs only on Enter (key code 13).
        If KeyCode <> 13 Then Exit Sub

        If Trim(txEndEstado.Text) = "" Then Exit Sub

        txEndEstado.Text = UCase(txEndEstado.Text)

        ' An empty description from the "ESTADO" lookup means the state code is unknown. Message
        ' 24 is shown and focus stays on the field.
        If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
            Call oErr.CR_Msg(24, vbInformation, "Crítica")
            Me.txEndEstado.SetFocus()
            Exit Sub
        End If

    End Sub
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        If KeyAscii <> 13 Then Exit Sub
        ' On Enter, non-numeric text raises message 24. Numeric text is reformatted with thousands
        ' and two decimals, so 1234.5 becomes 1,234.50 where comma groups thousands.
        If Not VB6Methods.IsNumeric6(Me.txVal.Text) Then
            Call oErr.CR_Msg(24, vbCritical, "Crítica")
            Me.txVal.SetFocus()
            Exit Sub
        End If
        Me.txVal.Text = VB6Methods.Format6(Me.txVal.Text, "#,##0.00", 0, 0)
    End Sub

    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        ' On leaving the field, non-numeric text is left unchanged without any message.
        If Not VB6Methods.IsNumeric6(Me.txVal.Text) Then
            Exit Sub
        End If
        Me.txVal.Text = VB6Methods.Format6(Me.txVal.Text, "#,##0.00", 0, 0)
    End Sub


End Class
