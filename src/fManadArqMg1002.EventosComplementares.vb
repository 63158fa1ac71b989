' Event handlers for this form's responsible-person entry, the frRub650 frame and the lstTpFol
' list. The frRub650 frame is enabled only when chkProcRub650 is checked and chkInclAux is
' unchecked; otherwise txProv and txDesc are emptied. cmdAnterior validates the displayed person,
' saves it into vtResp(LocResp), then shows the previous entry. vtResp and LocResp are shared
' state: LocResp is the zero-based index of the record on screen.
Option Strict Off
Option Explicit On

Partial Friend Class fManadArqMg1002
    Inherits VBLibrary.VB6Form

    Private Sub sLimpaResp()

        ' Control errors are ignored, so one failing assignment does not stop the remaining fields
        ' from being cleared.
        On Error Resume Next

        txNomeResp.Text = ""
        txCargo.Text = ""
        txeDtIniServ.Text = ""
        txeDtFimServ.Text = ""

        ' The mask is removed before the text is emptied and then restored, so the box ends up
        ' blank with its mask back in place.
        txeCGC.Mask = ""
        txeCGC.Text = ""
        txeCGC.Mask = CGCMask
        txeCPF.Mask = ""
        txeCPF.Text = ""
        txeCPF.Mask = CPFMask
        txTelefone.Text = ""
        txFax.Text = ""
        txEmailResp.Text = ""

    End Sub

    ''' <summary>
    ''' Same rule as chkProcRub650_Click, so clicking either checkbox gives the same frame state for
    ''' the same pair of values.
    ''' </summary>
    Private Sub chkInclAux_Click() Handles chkInclAux.Click

        If chkInclAux.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            txProv.Text = ""
            txDesc.Text = ""
            frRub650.Enabled = False
        Else
            If chkProcRub650.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                txProv.Text = ""
                txDesc.Text = ""
                frRub650.Enabled = False
            Else
                frRub650.Enabled = True
            End If
        End If

    End Sub

    Private Sub chkProcRub650_Click() Handles chkProcRub650.Click

        If chkProcRub650.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            txProv.Text = ""
            txDesc.Text = ""
            frRub650.Enabled = False
        Else
            If chkInclAux.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                txProv.Text = ""
                txDesc.Text = ""
                frRub650.Enabled = False
            Else
                frRub650.Enabled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Every validation failure returns to tab 2 and focuses the field before anything is stored,
    ''' so vtResp only receives entries that pass these checks or were confirmed.
    ''' </summary>
    Private Sub cmdAnterior_Click() Handles cmdAnterior.Click

'       Trata Relação de Responsáveis
        Dim CPF As String = ""

        If Trim(txNomeResp.Text) = "" Then
            oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txNomeResp.SetFocus()
            Exit Sub
        End If

        If Trim(txCargo.Text) = "" Then
            oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txCargo.SetFocus()
            Exit Sub
        End If

        If IsDate6(txeDtIniServ.FormattedText) = False Then
            oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 2
            txeDtIniServ.SetFocus()
            Exit Sub
        End If

        If IsDate6(txeDtFimServ.FormattedText) = False Then
            oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 2
            txeDtFimServ.SetFocus()
            Exit Sub
        End If

        ' A negative day difference means the end date comes before the start date. For example, a
        ' start one day after the end gives -1 and is rejected.
        If DateDiff6("d", txeDtIniServ.FormattedText, txeDtFimServ.FormattedText) < 0 Then
            oErr.CR_Msg(238, 16, "Crítica")
            SSTab1.Tab = 2
            txeDtIniServ.SetFocus()
            Exit Sub
        End If

        ' An empty CPF skips this check. A length other than 11, or 11 characters that fail the
        ' check-digit test, asks for confirmation. Any answer other than 6 aborts the step.
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF) <> "" Then
            CPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
            If Len6(CPF) = 11 Then
                If oLib.CR_fCalcDgCPF(CPF) = False Then
                    If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                        SSTab1.Tab = 2
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                    SSTab1.Tab = 2
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        End If

        ' Dates are stored from FormattedText, but CGC and CPF are stored from the raw Text.
        vtResp(LocResp).NomeResp = txNomeResp.Text
        vtResp(LocResp).Cargo = txCargo.Text
        vtResp(LocResp).DtIniServ = txeDtIniServ.FormattedText
        vtResp(LocResp).DtFimServ = txeDtFimServ.FormattedText
        vtResp(LocResp).CGC = txeCGC.Text
        vtResp(LocResp).CPF = txeCPF.Text
        vtResp(LocResp).Telefone = txTelefone.Text
        vtResp(LocResp).Fax = txFax.Text
        vtResp(LocResp).EmailResp = txEmailResp.Text

        ' When LocResp is 0, the record is still saved and the form keeps showing it.
        If LocResp > 0 Then

            LocResp -= 1

            txNomeResp.Text = vtResp(LocResp).NomeResp
            txCargo.Text = vtResp(LocResp).Cargo
            txeDtIniServ.Text = vtResp(LocResp).DtIniServ
            txeDtFimServ.Text = vtResp(LocResp).DtFimServ
            txeCGC.Text = vtResp(LocResp).CGC
            txeCPF.Text = vtResp(LocResp).CPF
            txTelefone.Text = vtResp(LocResp).Telefone
            txFax.Text = vtResp(LocResp).Fax
            txEmailResp.Text = vtResp(LocResp).EmailResp
            ' The number shown is one-based, so LocResp 2 is displayed as 3.
            txNroResp.Text = LocResp + 1

        End If


    End Sub
    Private Sub cmdDesmTodos_Click() Handles cmdDesmTodos.Click

        Dim i As Short

        ' Setting Selected to 0 clears every item. An empty list skips the loop entirely.
        For i = 0 To lstTpFol.ListCount - 1
            lstTpFol.Selected(i) = 0
        Next i

    End Sub
End Class
