' Event handlers and helpers for the RAIS form. The helpers format amounts into fixed-width digit
' strings, strip non-digits, and fill a list box with person types from TIPO_PESSOA. The handlers
' switch the CNPJ/CEI/CPF frames, copy picklist results into fields, set input masks on focus, and
' check the state code and value entries. Several handlers write class-level state that other code
' reads: vrCodGrupo, dtInicio, DtFinal and the vtTpPess array.
Imports VBLibrary
Imports VBLibrary.VB6Methods

Partial Friend Class f77Rais2012
    Inherits VBLibrary.VB6Form

#Region "F77TipoRais-Versão Inicial"

    ''' <summary>
    ''' Formats the value as "000000.00", then joins its first six and last two characters, which
    ''' drops the separator. For example, 1234.5 gives "001234.50", so the result is "00123450".
    ''' Zero or any error returns "00000000".
    ''' </summary>
    Private Function fFmtVlr6x2(ByVal pValor) As String
        On Error GoTo TrataErro

        Dim vValor As Double

        vValor = oLib.CR_fFormataValor(pValor)

        If vValor = 0 Then
            fFmtVlr6x2 = "00000000"
        Else
            fFmtVlr6x2 = Strings.Left(Format6(vValor, "000000.00", 0, 0), 6) & Strings.Right(Format6(vValor, "000000.00", 0, 0), 2)
        End If

Saída:
        Exit Function

TrataErro:
        fFmtVlr6x2 = "00000000"
        Resume Saída

    End Function

    ''' <summary>
    ''' Keeps only the characters 0 to 9, in their original order, after trimming. Blank input
    ''' returns "0", but non-blank input with no digits returns "". For example,
    ''' "12.345.678/0001-90" becomes "12345678000190".
    ''' </summary>
    Private Function fSoNumeros(ByVal pValor As String) As String
        Dim vValor As String
        Dim vTamVal As Short
        Dim vCont As Short
        Dim vNum As String

        vValor = Trim(pValor)
        vTamVal = Len6(vValor)
        vNum = ""

        If vTamVal = 0 Then
            fSoNumeros = "0"
        Else
            For vCont = 1 To vTamVal
                If Mid(vValor, vCont, 1) >= "0" And Mid(vValor, vCont, 1) <= "9" Then vNum = vNum + Mid(vValor, vCont, 1)
            Next vCont
            fSoNumeros = vNum
        End If

    End Function

    ''' <summary>
    ''' pModo picks the filter: 0 is the physical or legal type flag, 2 is all rows, and 4 adds the
    ''' individual-registration flag.
    ''' </summary>
    Private Sub sCarregaTpPess(ByRef pLstTpPess As VBLibrary.VB6ListBox, ByRef pModo As Short)

        Dim vSQL As String = ""
        Dim lCont As Short
        Dim rsTpPess As ADODB.Recordset
        Dim vResp As Short
        Const cCTL As String = "Carga Tipos de Pessoa - RAIS"
        On Error GoTo TrataErro

        Select Case pModo
            Case 0 'Fisica ou Juridica
                vSQL = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
            Case 2 'Todos
                vSQL = "SELECT * FROM TIPO_PESSOA"
            Case 4 'Cadastro de pessoa ID 18513
                vSQL = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
        End Select

        rsTpPess = HSIS.BDConexao.Execute(vSQL, , 0)
        lCont = 0


        Do While Not rsTpPess.EOF

            ' Each entry is shown as "code-denomination".
            pLstTpPess.AddItem(rsTpPess.Fields("tppCodTipoPessoa").Value & "-" & rsTpPess.Fields("tppDenominacao").Value, -1)

            lCont = lCont + 1
            ' vtTpPess is only resized here, keeping existing content, so its upper bound ends up
            ' equal to the number of rows loaded.
            ReDim Preserve vtTpPess(lCont)
            rsTpPess.MoveNext()

        Loop

Saida:
        ' Runs on normal exit and after error handling, so the recordset is always released.
        If Not rsTpPess Is Nothing Then rsTpPess.Close()
        rsTpPess = Nothing
        vSQL = ""
        Exit Sub

TrataErro:
        vResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, cCTL)
        ' A handler result of 4 retries the failing statement and 5 skips it; any other result
        ' ends the routine through Saida.
        Select Case vResp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume Saida
    End Sub
#End Region


#Region "opTpPess"

    ''' <summary>
    ''' Index is ignored; the current option values decide the frames. Option 0 shows CNPJ, option 1
    ''' shows CEI, and anything else shows CPF, so exactly one frame is visible.
    ''' </summary>
    Private Sub opTpPess_Click(ByRef Index As Short)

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
#End Region


#Region "PL1 - Picklist"

    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        ' Status False means nothing was chosen. Only indices 0 and 4 clear their fields in that
        ' case.
        If Status = False Then
            Select Case Indice
                Case 0
                    txRacaCor.Text = ""
                    lblRacaCor.Caption = ""
                Case 4
                    vrCodGrupo = 0
                    txDenomGrupo.Text = ""
            End Select
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        Select Case Indice
            Case 0
                txRacaCor.Text = (PL1.Retorno1)
                lblRacaCor.Caption = (PL1.Retorno2)
            Case 1
                txEndEstado.Text = (PL1.Retorno1)
            Case 4 'Grupos econômicos
                ' The group code is stored numerically and the second option of opGrupo is
                ' selected.
                vrCodGrupo = Val(PL1.Retorno1)
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo(1).Value = True
        End Select
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    ''' <summary>
    ''' The error is passed to the shared handler with flag 16, and the mouse pointer is reset.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

#End Region


#Region "txeAnoRef"
    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        txeAnoRef.Mask = "####"
    End Sub
    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus

        ' A year of 2012 yields 01/01/2012 and 31/12/2012 as the period bounds. An empty field
        ' clears both bounds.
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If

    End Sub
#End Region


#Region "txeDtGeracao"
    Private Sub txeDtGeracao_GotFocus() Handles txeDtGeracao.GotFocus
        txeDtGeracao.Mask = "##/##/####"
    End Sub
#End Region

#Region "txeDtRetif"
    Private Sub txeDtRetif_GotFocus() Handles txeDtRetif.GotFocus
        txeDtRetif.Mask = "##/##/####"
    End Sub
#End Region

#Region "txeEndCep"
    Private Sub txeEndCep_GotFocus() Handles txeEndCep.GotFocus
        txeEndCep.Mask = "#####-###"
    End Sub
#End Region


#Region "txEndEstado"
    Private Sub txEndEstado_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txEndEstado.KeyDown
        ' Only Enter (13) triggers the check. The text is uppercased, then looked up under
        ' "ESTADO"; if no description is found, message 24 is shown and focus stays in the field.
        If KeyCode = 13 Then

            If Trim(txEndEstado.Text) <> "" Then

                txEndEstado.Text = UCase(txEndEstado.Text)

                If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
                    oErr.CR_Msg(24, vbOKOnly + vbInformation, "Crítica")
                    txEndEstado.SetFocus()
                End If
            End If
        End If
    End Sub
#End Region


#Region "txVal"
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        If KeyAscii = 13 Then
            ' On Enter, non-numeric text shows message 24 and keeps focus. Numeric text is
            ' reformatted with grouping and two decimals.
            If Not IsNumeric6(txVal.Text) Then
                oErr.CR_Msg(24, vbOKOnly + vbCritical, "Crítica")
                txVal.SetFocus()
                Exit Sub
            Else

                txVal.Text = Format6(txVal.Text, "#,##0.00", 0, 0)

            End If
        End If
    End Sub

    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        ' Does the same formatting as on Enter, but leaves non-numeric text unchanged without a
        ' message.
        If IsNumeric6(txVal.Text) Then
            txVal.Text = Format6(txVal.Text, "#,##0.00", 0, 0)
        End If

    End Sub
#End Region

End Class
