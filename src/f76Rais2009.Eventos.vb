' Event handlers and helpers for the RAIS form: they format values as fixed-width digit strings,
' strip non-digits, fill a person-type list from the TIPO_PESSOA table, and react to option
' buttons, picklist results and field focus or key events. Several handlers write form-level state
' that other code reads later: vrCodGrupo (the chosen group code), dtInicio and DtFinal (the
' reference-year bounds), and the vtTpPess array, which is resized as the list fills. Fields get
' their input masks on GotFocus, and key handlers validate a field only when Enter is pressed.
Partial Friend Class f76Rais2009
    Inherits VBLibrary.VB6Form

    '------------------------------------------------------------------------------------------------------------------------------------------
    ' Formata o Valor em 6x2
    '------------------------------------------------------------------------------------------------------------------------------------------
    Private Function fFmtVlr6x2(ByVal pValor As Object) As String
        ' Any error while converting or formatting jumps to L0, so the function falls back to
        ' eight zeros instead of raising.
        On Error GoTo L0
        Dim nVlr As Double
        nVlr = CR77Lib.oLib.CR_fFormataValor(pValor)

        If nVlr = 0 Then
            fFmtVlr6x2 = "00000000"
        Else
            ' Formats with six integer digits and two decimals, then joins the first six and last
            ' two characters to drop the separator, e.g. 1234.5 gives "001234.50", which becomes
            ' "001234" & "50" = "00123450".
            fFmtVlr6x2 = Strings.Left(VBLibrary.VB6Methods.Format6(nVlr, "000000.00", 0, 0), 6) & Strings.Right(VBLibrary.VB6Methods.Format6(nVlr, "000000.00", 0, 0), 2)
        End If

        Exit Function
L0:
        fFmtVlr6x2 = "00000000"
    End Function


    '------------------------------------------------------------------------------------------------------------------------------------------
    '   Retirar as letras do campo obtendo s os numeros
    '------------------------------------------------------------------------------------------------------------------------------------------
    Private Function fSoNumeros(ByVal pValor As String) As String
        Dim nCon, nTamVlr As Short
        Dim sValor, sNovoVlr As String
        '
        '   Este procedimento retira as letras do campo obtendo s os numeros
        '
        sValor = Trim(pValor)
        nTamVlr = VBLibrary.VB6Methods.Len6(sValor)
        sNovoVlr = ""

        ' Blank or whitespace-only input returns "0", but input with no digit at all (e.g. "abc")
        ' falls through and returns "".
        If nTamVlr = 0 Then
            fSoNumeros = "0"
            Exit Function
        Else
            ' Keeps each character that sorts between "0" and "9", so "12.345-6" becomes "123456".
            For nCon = 1 To nTamVlr
                If Mid(sValor, nCon, 1) >= "0" And
               Mid(sValor, nCon, 1) <= "9" Then
                    sNovoVlr = sNovoVlr & Mid(sValor, nCon, 1)
                End If
            Next
        End If

        fSoNumeros = sNovoVlr
        Exit Function
    End Function


    '------------------------------------------------------------------------------------------------------------------------------------------
    '    Carrega a Lista de Tipos de Pessoa do Encargo
    '------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub sCarregaTpPess(ByRef pLstTpPess As VBLibrary.VB6ListBox, ByRef pModo As Short)
        'Tabela Relacionada: tabelas de cadastro de pessoas
        '   Modo 0 > Pessoas Físicas
        '   Modo 2 > Todos os tipos de pessoas

        Dim lrs As ADODB.Recordset
        Dim nPosLst, nErr As Short
        Dim sSql As String = ""

        On Error GoTo L1

        ' Mode 4 narrows mode 0 to physical persons with tppPesFisCadastro = 1.
        Select Case pModo
            Case 0
                sSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
            Case 2
                sSql = "SELECT * FROM TIPO_PESSOA"
            Case 4
                sSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
        End Select
        lrs = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        nPosLst = 0
        While Not lrs.EOF
            ' Each list item is shown as "code-denomination", built from the current row.
            pLstTpPess.AddItem(lrs.Fields("tppCodTipoPessoa").Value & "-" & lrs.Fields("tppDenominacao").Value, -1)
            nPosLst += 1
            ' Grows vtTpPess with Preserve so its upper bound matches the number of items added so
            ' far.
            ReDim Preserve vtTpPess(nPosLst)
            lrs.MoveNext()
        End While
' Cleanup runs both after a normal load and after an error that resumes at L0; the Nothing check
' covers a failure before the recordset was opened.
L0:
        If lrs IsNot Nothing Then
            lrs.Close()
        End If
        lrs = Nothing
        sSql = ""


        Exit Sub
L1:
        ' The shared error routine decides what happens next: 4 retries the failing statement, 5
        ' skips to the next one, and any other value goes to cleanup.
        nErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Tipos de Pessoa - RAIS")
        If nErr = 4 Then
            Resume
        ElseIf nErr = 5 Then
            Resume Next
        End If

        Resume L0

    End Sub

    Private Sub opLocEnd_Click(ByRef Index As Short)
    End Sub

    Private Sub opTpPess_Click(ByRef Index As Short)
        ' Exactly one document frame is shown: CNPJ for option 0, CEI for option 1 and CPF
        ' otherwise, read from the option values rather than from Index.
        If opTpPess(0).Value = True Then  'Pessoa Jurídica
            frCNPJ.Visible = True
            frCei.Visible = False
            frCPF.Visible = False
        ElseIf opTpPess(1).Value = True Then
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
        ' A false Status clears the fields of picklists 0 and 4, leaving the state field of
        ' picklist 1 as typed.
        If Not Status Then
            Select Case Indice
                Case 0
                    txRacaCor.Text = ""
                    lblRacaCor.Caption = ""
                Case 4
                    vrCodGrupo = 0
                    txDenomGrupo.Text = ""
            End Select
            MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        Select Case Indice
            Case 0
                txRacaCor.Text = PL1.Retorno1
                lblRacaCor.Caption = PL1.Retorno2
            Case 1
                txEndEstado.Text = PL1.Retorno1
            Case 4
                ' Val turns the returned code into a number, and selecting opGrupo(1) marks that a
                ' specific group was chosen.
                vrCodGrupo = Val(PL1.Retorno1)
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo(1).Value = True
        End Select

        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        '------------------------------------------------------------------------------------------------------------------------------------------
        '   Se retornar erro no objeto de Picklist
        '------------------------------------------------------------------------------------------------------------------------------------------
        Dim nResp As Short

        ' The error is passed to the shared handler with style 16, and the mouse pointer is reset
        ' so it does not stay busy.
        nResp = CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    End Sub

    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        txeAnoRef.Mask = "####"
    End Sub

    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
        ' A year such as YYYY yields "01/01/YYYY" and "31/12/YYYY", normalised to dd/mm/yyyy; an
        ' empty field clears both bounds.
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

    ''' <summary>
    ''' Date fields get a day/month/year digit mask only when focused.
    ''' </summary>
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
        ' Validation runs only on Enter (key code 13).
        If KeyCode <> 13 Then Exit Sub

        If Trim(txEndEstado.Text) <> "" Then
            ' The code is uppercased first so the lookup does not depend on how the state was
            ' typed.
            txEndEstado.Text = UCase(txEndEstado.Text)
            ' An empty description from the "ESTADO" lookup means the code is unknown, so message
            ' 24 is shown and focus returns to the field.
            If CR77Lib.oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
                CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                txEndEstado.SetFocus()
            End If
        End If
    End Sub

    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        If KeyAscii <> 13 Then Exit Sub 'N Enter

        ' Non-numeric text shows message 24 and keeps focus, and numeric text is reformatted with
        ' thousands grouping and two decimals.
        If Not VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
            CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
            txVal.SetFocus()
            Exit Sub
        Else
            txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        ' On leaving the field, only numeric text is reformatted, and invalid text is left as
        ' typed without a message.
        If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
    End Sub
End Class
