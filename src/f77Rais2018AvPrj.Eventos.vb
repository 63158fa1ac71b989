' Event handlers and helpers behind a report form. fFmtVlr6x2 and fSoNumeros turn values into
' digit-only text. sCarregaTpPess fills a list box with person types read from the TIPO_PESSOA
' table. The option buttons choose which registration-number frame is shown. Picklist results are
' copied into fields. Masked boxes get their masks when they take focus, and the reference year
' sets dtInicio and DtFinal.
Imports VB = Microsoft.VisualBasic
Imports VBLib = VBLibrary.VB6Methods
Imports CRLib = CRLib80.CRBiblioteca

Partial Friend Class f77Rais2018AvPrj
    Inherits VBLibrary.VB6Form

#Region " Declarações "


#End Region

#Region " Funções "

    ''' <summary>
    ''' Returns eight digits with no decimal point: six integer digits, then two decimals. For
    ''' example, 1234.5 formats as "001234.50", and the first six and last two characters give
    ''' "00123450".
    ''' </summary>
    Private Function fFmtVlr6x2(ByVal pValor) As String

        On Error GoTo Trata_Erro

        Dim vValor As Double

        vValor = CR77Lib.oLib.CR_fFormataValor(pValor)

        ' A zero value skips formatting and gives eight zeros directly.
        If vValor = 0 Then

            fFmtVlr6x2 = "00000000"

        Else

            fFmtVlr6x2 = VB.Left(VBLib.Format6(vValor, "000000.00"), 6) &
                VB.Right(VBLib.Format6(vValor, "000000.00"), 2)

        End If

        Exit Function

' Any runtime error during conversion or formatting also yields eight zeros, so callers always get
' a string.
Trata_Erro:

        fFmtVlr6x2 = "00000000"

        Exit Function

    End Function
    ''' <summary>
    ''' Keeps only the characters 0 to 9, so "12.345-67" becomes "1234567". Blank or empty input
    ''' returns "0", but non-blank input with no digits returns an empty string.
    ''' </summary>
    Private Function fSoNumeros(ByVal pValor As String) As String

        Dim sValor As String
        Dim iTam As Short
        Dim i As Short
        Dim Retorno As String


        sValor = Trim(pValor)
        iTam = VBLib.Len6(sValor)
        Retorno = ""
        If iTam = 0 Then

            fSoNumeros = "0"

            Exit Function

        End If

        For i = 1 To iTam

            If Mid(sValor, i, 1) >= "0" And Mid(sValor, i, 1) <= "9" Then

                Retorno = Retorno & Mid(sValor, i, 1)

            End If

        Next i

        fSoNumeros = Retorno

    End Function

#End Region

#Region " Procedimentos "

    ''' <summary>
    ''' Each row is added to the list box as code, hyphen, denomination. pModo picks the filter: 0
    ''' keeps rows with tppTipoFisJur = 1, 2 keeps all rows, and 4 also requires tppPesFisCadastro =
    ''' 1.
    ''' </summary>
    Private Sub sCarregaTpPess(ByRef pLstTpPess As VBLibrary.VB6ListBox, ByRef pModo As Short)

        Dim sSQL As String = ""
        Dim X As Short
        Dim i As Short
       
        Dim RsTPPess As ADODB.Recordset

        On Error GoTo TrataErro

        Select Case pModo

            Case 0

                sSQL = "SELECT * " & _
                    "FROM TIPO_PESSOA " & _
                    "WHERE tppTipoFisJur = 1"

            Case 2

                sSQL = "SELECT * " & _
                    "FROM TIPO_PESSOA"

            Case 4

                sSQL = "SELECT * " & _
                    "FROM TIPO_PESSOA " & _
                    "WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"

        End Select

        RsTPPess = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        X = 0

        While Not RsTPPess.EOF

            pLstTpPess.AddItem(RsTPPess.Fields("tppCodTipoPessoa").Value & "-" & RsTPPess.Fields("tppDenominacao").Value)

            X = X + 1

            ' Grows vtTpPess so its upper bound equals the number of rows loaded so far.
            ReDim Preserve vtTpPess(X)

            RsTPPess.MoveNext()

        End While

' Reached after a normal load and through Resume exit_ after an error, so the recordset is closed
' on both paths.
exit_:

        If Not RsTPPess Is Nothing Then

            RsTPPess.Close()

        End If

        RsTPPess = Nothing

        sSQL = ""

        Exit Sub

TrataErro:

        i = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Tipos de Pessoa - RAIS")

        ' Retry re-runs the failing statement, and Ignore continues with the next one. Any other
        ' answer jumps to the cleanup.
        Select Case i

            Case vbRetry

                Resume

            Case vbIgnore

                Resume Next

        End Select

        Resume exit_


    End Sub
    ''' <summary>
    ''' Index is not used. The states of the option buttons decide which one of the four frames is
    ''' visible: 0 shows CNPJ, 1 shows CEI, 2 shows CPF, and anything else shows CAEPF.
    ''' </summary>
    Private Sub opTpPess_Click(ByRef Index As Short)

        If opTpPess(0).Value = True Then

            frCNPJ.Visible = True
            frCei.Visible = False
            frCPF.Visible = False
            frCAEPF.Visible = False

        ElseIf opTpPess(1).Value = True Then

            frCNPJ.Visible = False
            frCei.Visible = True
            frCPF.Visible = False
            frCAEPF.Visible = False

        ElseIf opTpPess(2).Value = True Then

            frCNPJ.Visible = False
            frCei.Visible = False
            frCPF.Visible = True
            frCAEPF.Visible = False

        Else

            frCNPJ.Visible = False
            frCei.Visible = False
            frCPF.Visible = False
            frCAEPF.Visible = True

        End If

    End Sub
    ''' <summary>
    ''' When Status is false, the picklist was closed without a choice, and only indices 0 and 4
    ''' clear their fields. When Status is true, Retorno1 and Retorno2 fill the field for that
    ''' index. Both paths restore the default mouse pointer.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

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

                ' The group code is kept as a number through Val. Choosing a group also selects
                ' opGrupo(1).
                vrCodGrupo = VB.Val(PL1.Retorno1)

                txDenomGrupo.Text = PL1.Retorno2

                opGrupo(1).Value = True

        End Select

        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    End Sub
    ''' <summary>
    ''' Picklist errors go to the common error handler with style 16, and the mouse pointer is reset
    ''' afterwards.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError

        CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")

        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    End Sub
    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus

        txeAnoRef.Mask = "####"

    End Sub
    ''' <summary>
    ''' Builds the first and last day of the typed year in dd/mm/yyyy form. For example, 2018 gives
    ''' 01/01/2018 and 31/12/2018. An empty box clears both dates.
    ''' </summary>
    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus


        If CRLib.GetTextBoxValue(txeAnoRef) <> "" Then

            dtInicio = "01/01/" & CRLib.GetTextBoxValue(txeAnoRef)
            dtInicio = VBLib.Format6(dtInicio, "dd/mm/yyyy")

            DtFinal = "31/12/" & CRLib.GetTextBoxValue(txeAnoRef)
            DtFinal = VBLib.Format6(DtFinal, "dd/mm/yyyy")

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


        ' Key code 13 is Enter. The state is uppercased, then checked by looking up its
        ' description under ESTADO. If no description is found, message 24 is shown and focus
        ' stays in the box.
        If KeyCode = 13 Then

            If VB.Trim(txEndEstado.Text) <> "" Then


                txEndEstado.Text = UCase(txEndEstado.Text)

                If CR77Lib.oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then

                    CR77Lib.oErr.CR_Msg(24, 64, "Crítica")

                    txEndEstado.SetFocus()

                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' On Enter, text that is not numeric shows message 24 and keeps focus. Numeric text is
    ''' reformatted with thousands separators and two decimals, so 1234.5 becomes "1,234.50".
    ''' </summary>
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress

        If KeyAscii = 13 Then

            If Not VBLib.IsNumeric6(txVal.Text) Then

                CR77Lib.oErr.CR_Msg(24, 16, "Crítica")

                txVal.SetFocus()

            Else

                txVal.Text = VBLib.Format6(txVal.Text, "#,##0.00")

            End If

        End If

    End Sub
    ''' <summary>
    ''' Only numeric text is reformatted when focus leaves. Invalid text is left as typed.
    ''' </summary>
    Private Sub txVal_LostFocus() Handles txVal.LostFocus

        If VBLib.IsNumeric6(txVal.Text) Then

            txVal.Text = VBLib.Format6(txVal.Text, "#,##0.00")

        End If

    End Sub

#End Region

End Class
