' Handles input events on the form: it toggles an event date by option choice, takes pick-list
' results into a group code and name, and turns a reference year into first and last dates of that
' year. It also checks CPF entries on Enter and formats two money fields. The handlers write
' values into fields declared outside this file (vrCodGrupo, dtInicio, DtFinal) rather than
' returning them, and each pick-list path restores the default mouse pointer.
Partial Class f76Dirf2017ES
    Inherits VBLibrary.VB6Form

    '***************************************
    'Declaracoes
    '***************************************

#Region "Variáveis"
#End Region

    ''' <summary>
    ''' Index 0 empties and locks the event date so no old date stays behind; indexes 1 to 3 unlock
    ''' it, and any other index leaves it as is.
    ''' </summary>
    Private Sub opSitDecl_Click(ByRef Index As Short)

        Select Case Index

            Case 0
                txeDataEvento.Text = ""
                txeDataEvento.Enabled = False

            Case 1, 2, 3
                txeDataEvento.Enabled = True

        End Select

    End Sub


    ''' <summary>
    ''' A False Status means the pick list brought back nothing, so list 4 resets the group code to
    ''' 0 and clears the name. On success, list 4 takes Retorno1 through Val, which yields 0 for
    ''' non-numeric text, takes Retorno2 as the name and selects opGrupo(1).
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

        If Not Status Then
            If Indice = 4 Then
                vrCodGrupo = 0
                txDenomGrupo.Text = ""
            End If
            ' The pointer is reset here because Exit Sub skips the reset at the end.
            Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        Select Case Indice

            Case 4
                vrCodGrupo = Val(PL1.Retorno1)
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo(1).Value = True

        End Select

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    End Sub
    ''' <summary>
    ''' Routes pick-list errors to the shared error handler and restores the pointer so the form
    ''' does not stay busy.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError

        oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    End Sub

    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        txeAnoRef.Mask = "####"
    End Sub
    ''' <summary>
    ''' For a year of 2017, dtInicio becomes 01/01/2017 and DtFinal becomes 31/12/2017, each passed
    ''' through Format6 as dd/mm/yyyy; an empty year clears both.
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

    ''' <summary>
    ''' The mask is set on focus and Format is cleared so the number is edited without formatting.
    ''' </summary>
    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
        txeCPF.Mask = CPFMask
        txeCPF.Format = ""
    End Sub
    ''' <summary>
    ''' Acts only on Enter (13). The text must be exactly 11 characters and pass the check-digit
    ''' routine, or message 275 is shown and focus returns; a wrong length skips the digit check.
    ''' </summary>
    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
        Dim CpfAux As String = ""

        If KeyCode = 13 Then
            CpfAux = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
            If VBLibrary.VB6Methods.Len6(CpfAux) = 11 Then
                If Not oLib.CR_fCalcDgCPF(CpfAux) Then
                    oErr.CR_Msg(275, 64, "Crítica")
                    txeCPF.SetFocus()
                End If
            Else
                oErr.CR_Msg(275, 64, "Crítica")
                txeCPF.SetFocus()
            End If
        End If
    End Sub

    Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
        txeCpfRespEst.Mask = CPFMask
        txeCpfRespEst.Format = ""
    End Sub
    ''' <summary>
    ''' Same rules as txeCPF_KeyDown, applied to the responsible person's CPF.
    ''' </summary>
    Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
        Dim CpfAux As String = ""

        If KeyCode = 13 Then
            CpfAux = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
            If VBLibrary.VB6Methods.Len6(CpfAux) = 11 Then
                If Not oLib.CR_fCalcDgCPF(CpfAux) Then
                    oErr.CR_Msg(275, 64, "Crítica")
                    txeCpfRespEst.SetFocus()
                End If
            Else
                oErr.CR_Msg(275, 64, "Crítica")
                txeCpfRespEst.SetFocus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' On Enter, non-numeric text shows message 24 and keeps focus; numeric text is shown with
    ''' thousands grouping and two decimals, so 1234.5 becomes 1,234.50 in a comma-grouping locale.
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
    ''' Leaving the field with non-numeric text keeps it unchanged and shows no message; only Enter
    ''' reports the error.
    ''' </summary>
    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
            txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Same rules as txVal, applied to the annual minimum value.
    ''' </summary>
    Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
        If KeyAscii = 13 Then
            If Not VBLibrary.VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
                oErr.CR_Msg(24, 16, "Crítica")
                txValAnualMinimo.SetFocus()
            Else
                txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
            End If
        End If
    End Sub
    Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
        If VBLibrary.VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
        End If
    End Sub

End Class
