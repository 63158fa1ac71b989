Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports CR77LibLogin
Imports CR77Lib

Partial Friend Class f76Dirf2018ES
    Inherits VB6Form

    'Pesquisa os registros dos Parâmetros de Filiais referentes a DIRF:
    'Número do RegRec e Situação Estadual
    'A DIRF não admite outro código de	Estado, que seja diferente
    'do Representante do Município de Capitania.
    Private Function fPesqPrDirfFil() As Short
        Dim vErro As Short
        Dim sCodRegRec As String = ""
        Dim sCodSitEst As String = ""
        Dim rr, R1 As ADODB.Recordset
        Dim iEmp As Short
        Dim L1, L2 As Short

        On Error GoTo TrataErro
        L1 = 0 : L2 = 0
        sCodRegRec = "" : sCodSitEst = ""
        fPesqPrDirfFil = 0

        ' Takes the highest branch number first so both arrays can be sized 0..M and indexed
        ' directly by filNroFilial. For example, branches 1, 2 and 7 give M = 7 and eight slots.
        Sql = "SELECT Max(filNroFilial) AS M"
        Sql = Sql & " FROM FILIAL WHERE"

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            'Filtra pelo array com os Cod.Empresas que participaram do Proc.Unificado
            Dim qtd As Short = VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            ' Company codes are read from index 1 upward, so element 0 of tbEmpUnif is never used
            ' in the filter.
            For iEmp = 1 To qtd
                If iEmp = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
                End If
            Next iEmp
            Sql = Sql & " )"
        End If


        R1 = HSIS.BDConexao.Execute(Sql, , 0)

        ' No branch, or a NULL maximum, means there is nothing to size the arrays with. The user
        ' gets message 149 and the function returns -1.
        If Not R1.EOF AndAlso Not IsDBNull(R1.Fields("M").Value) Then
            'Redimensiona os vetores conforme o número de filiais
            ReDim vtRegRec(R1.Fields("M").Value)
            ReDim vtSitEst(R1.Fields("M").Value)
        Else
            vErro = oErr.CR_Msg(149, 16, "Crítica")
            fPesqPrDirfFil = -1
            GoTo SaiDaSub
        End If

        Sql = "SELECT *"
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            'Filtra pelo array com os Cod.Empresas que participaram do Proc.Unificado
            Dim qtd As Short = VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For iEmp = 1 To qtd
                If iEmp = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
                End If
            Next iEmp
            Sql = Sql & " )"
        End If

        ' Rows come grouped by company, then by ascending branch number, so messages follow that
        ' order.
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        R1.Close()
        R1 = HSIS.BDConexao.Execute(Sql, , 0)

        Do While Not R1.EOF

            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace("" & R1.Fields("filCodEmpresa").Value, "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & R1.Fields("FilNroFilial").Value
            ' Sequence 14 holds the receiving-office number and 15 the state status, as the Select
            ' Case below reads them.
            Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"

            If Not rr Is Nothing AndAlso rr.State <> ADODB.ObjectStateEnum.adStateClosed Then rr.Close()
            rr = HSIS.BDConexao.Execute(Sql, , 0)

            ' A branch with no rows for 14 or 15 fails only when the option needing that value is
            ' selected. Otherwise the branch is skipped without storing anything.
            If rr.EOF Then
                If opRegRec(1).Value Then
                    vErro = oErr.CR_Msg(295, 64, "DIRF  Empresa: " & R1.Fields("filCodEmpresa").Value & " Filial: " & R1.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = -1
                    ' The flags are cleared so the summary block does not show a second, generic
                    ' message after the branch-specific one.
                    L1 = 0 : L2 = 0
                    Exit Do
                ElseIf opSitEst(3).Value Then
                    vErro = oErr.CR_Msg(296, 64, "DIRF  Empresa: " & R1.Fields("filCodEmpresa").Value & " Filial: " & R1.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = -1
                    L1 = 0 : L2 = 0
                    Exit Do
                End If
            End If

            Do While Not rr.EOF

                Select Case IsDBNullToDouble(rr.Fields("parFilNroSequencial").Value)

                    Case 14 : sCodRegRec = Trim("" & rr.Fields("parFilConteudoParam").Value)
                    Case 15 : sCodSitEst = Trim("" & rr.Fields("parFilConteudoParam").Value)

                End Select

                rr.MoveNext()
                ' Lets the form process pending events during long scans.
                VB6Methods.DoEvents6()
            Loop

            If opRegRec(1).Value Then

                ' An empty or non-numeric office number stops the scan. The message is shown once,
                ' after the loop, by the L1 check.
                If sCodRegRec = "" Or Not VB6Methods.IsNumeric6(sCodRegRec) Then
                    L1 = -1
                    Exit Do
                Else
                    ' Val converts the text, so "0012" is stored as 12.
                    vtRegRec(IsDBNullToDouble(R1.Fields("FilNroFilial").Value)) = Val(sCodRegRec)
                End If

            End If

            If opSitEst(3).Value Then

                ' Only O, R, E and N are accepted. Any other value, including an empty one, stops
                ' the scan through L2.
                If sCodSitEst <> "O" And sCodSitEst <> "R" And sCodSitEst <> "E" And sCodSitEst <> "N" Then
                    L2 = -1
                    Exit Do
                Else
                    If sCodSitEst = "E" Then 'Esta opção não está disponível na DIRF
                        vtSitEst(R1.Fields("FilNroFilial").Value) = "R" 'Vem representante do Município.
                    Else
                        vtSitEst(R1.Fields("FilNroFilial").Value) = sCodSitEst
                    End If
                End If
            End If

            ' Cleared per branch so a branch missing row 14 or 15 does not inherit the previous
            ' branch's value.
            sCodRegRec = "" : sCodSitEst = ""

            R1.MoveNext()
            VB6Methods.DoEvents6()
        Loop

        'Se uma das condições forem verdadeiras manda mensagem
        If L1 = -1 Or L2 = -1 Then

            If L1 = -1 Then
                vErro = oErr.CR_Msg(295, 64, "DIRF")
            End If
            If L2 = -1 Then
                vErro = oErr.CR_Msg(296, 64, "DIRF")
            End If
            fPesqPrDirfFil = -1
        End If
' Both the normal and the error path release the recordset references here.
SaiDaSub:
        ' DB Rec Closes
        If Not R1 Is Nothing AndAlso R1.State <> ADODB.ObjectStateEnum.adStateClosed Then R1.Close()
        If Not rr Is Nothing AndAlso rr.State <> ADODB.ObjectStateEnum.adStateClosed Then rr.Close()
        R1 = Nothing
        rr = Nothing
        Exit Function
TrataErro:
        ' A return of 4 retries the failing statement and 5 skips it. Anything else returns -1 and
        ' leaves through SaiDaSub.
        vErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmFilial")
        Select Case vErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrDirfFil = -1
        Resume SaiDaSub
    End Function


    Private Sub opSitDecl_Click(ByRef Index As Short)
        ' Index 0 clears and locks the event date. Indexes 1 to 3 require a date, so the field is
        ' enabled.
        If Index = 0 Then
            txeDataEvento.Text = ""
            txeDataEvento.Enabled = False
        ElseIf Index = 1 Then
            txeDataEvento.Enabled = True
        ElseIf Index = 2 Then 'Falecimento
            txeDataEvento.Enabled = True
        ElseIf Index = 3 Then
            txeDataEvento.Enabled = True
        End If
    End Sub

    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

        ' Status False means the pick list closed without a choice. For list 4 the group code and
        ' name are cleared so no stale group stays selected.
        If Status = False Then
            If Indice = 4 Then
                vrCodGrupo = 0
                txDenomGrupo.Text = ""
            End If
            ' The pointer is restored on every path, including the cancelled one.
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        Select Case Indice
            Case 4
                ' Retorno1 carries the group code and Retorno2 its name. Picking a group also
                ' selects opGrupo(1).
                vrCodGrupo = Val(PL1.Retorno1)
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo(1).Value = True
        End Select

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub


    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError

        Dim vErro As Short

        ' Pick-list errors go to the common handler with style 16, and the result is not used.
        vErro = oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub


    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus

        'UPGRADE_WARNING: Couldn't resolve default property of object txeAnoRef.Mask. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeAnoRef.Mask = "####"

    End Sub

    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus

        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            'UPGRADE_WARNING: Couldn't resolve default property of object dtInicio. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            'UPGRADE_WARNING: Couldn't resolve default property of object dtInicio. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object Format(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            'UPGRADE_WARNING: Couldn't resolve default property of object DtFinal. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            'UPGRADE_WARNING: Couldn't resolve default property of object DtFinal. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object Format(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            'UPGRADE_WARNING: Couldn't resolve default property of object dtInicio. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            dtInicio = ""
            'UPGRADE_WARNING: Couldn't resolve default property of object DtFinal. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            DtFinal = ""
        End If

    End Sub

    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
        'UPGRADE_WARNING: Couldn't resolve default property of object txeCPF.Mask. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeCPF.Mask = CPFMask
        'UPGRADE_WARNING: Couldn't resolve default property of object txeCPF.Format. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeCPF.Format = ""

    End Sub

    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown

        Dim R1 As String = ""
        Dim vErro As Short

        ' Only Enter triggers validation. The value must be exactly 11 characters and pass the
        ' check-digit test, or message 275 is shown and focus returns to the field.
        If KeyCode = 13 Then
            R1 = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
            If VB6Methods.Len6(R1) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(R1) Then
                    vErro = oErr.CR_Msg(275, 64, "Crítica")
                    txeCPF.SetFocus()
                End If
            Else
                vErro = oErr.CR_Msg(275, 64, "Crítica")
                txeCPF.SetFocus()
            End If
        End If
    End Sub

    Private Sub txeCpfinvet_GotFocus() Handles txeCPfInvent.GotFocus
        'UPGRADE_WARNING: Couldn't resolve default property of object txeCPfInvent.Mask. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeCPfInvent.Mask = CPFMask
        'UPGRADE_WARNING: Couldn't resolve default property of object txeCPfInvent.Format. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeCPfInvent.Format = ""

    End Sub

    Private Sub txeCPfInvent_GotFocus() Handles txeCPfInvent.GotFocus
        'UPGRADE_WARNING: Couldn't resolve default property of object txeCPfInvent.Mask. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeCPfInvent.Mask = CPFMask
        'UPGRADE_WARNING: Couldn't resolve default property of object txeCPfInvent.Format. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeCPfInvent.Format = ""

    End Sub

    Private Sub txeCPfInvent_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPfInvent.KeyDown
        Dim R1 As String = ""
        Dim vErro As Short

        If KeyCode = 13 Then
            R1 = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPfInvent)

            ' Unlike the other CPF fields, this one may be left empty. Only a filled value is
            ' validated.
            If Trim(R1) <> "" Then

                If VB6Methods.Len6(R1) = 11 Then
                    If Not CR77Lib.oLib.CR_fCalcDgCPF(R1) Then
                        vErro = oErr.CR_Msg(275, 64, "Crítica")
                        txeCPfInvent.SetFocus()
                    End If
                Else
                    vErro = oErr.CR_Msg(275, 64, "Crítica")
                    txeCPfInvent.SetFocus()
                End If

            End If
        End If
    End Sub

    Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
        'UPGRADE_WARNING: Couldn't resolve default property of object txeCpfRespEst.Mask. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeCpfRespEst.Mask = CPFMask
        'UPGRADE_WARNING: Couldn't resolve default property of object txeCpfRespEst.Format. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txeCpfRespEst.Format = ""

    End Sub

    Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
        Dim R1 As String = ""
        Dim vErro As Short

        If KeyCode = 13 Then
            R1 = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
            ' An empty value fails here, so this CPF is required when Enter is pressed.
            If VB6Methods.Len6(R1) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(R1) Then
                    vErro = oErr.CR_Msg(275, 64, "Crítica")
                    txeCpfRespEst.SetFocus()
                End If
            Else
                vErro = oErr.CR_Msg(275, 64, "Crítica")
                txeCpfRespEst.SetFocus()
            End If
        End If

    End Sub

    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        Dim vErro As Short

        If KeyAscii = 13 Then

            ' A non-numeric value shows message 24 and keeps focus, so the amount is never
            ' formatted.
            If Not VB6Methods.IsNumeric6(txVal.Text) Then
                vErro = oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
                Exit Sub
            End If

            'UPGRADE_WARNING: Couldn't resolve default property of object txVal.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object Format(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    Private Sub txVal_LostFocus() Handles txVal.LostFocus

        ' On leaving the field, a non-numeric value is kept as typed without a message. Only the
        ' Enter path reports it.
        If VB6Methods.IsNumeric6(txVal.Text) Then
            'UPGRADE_WARNING: Couldn't resolve default property of object txVal.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object Format(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
        Dim vErro As Short
        If KeyAscii = 13 Then

            ' Same rule as txVal: Enter validates and formats, while leaving the field formats
            ' silently.
            If Not VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
                vErro = oErr.CR_Msg(24, 16, "Crítica")
                txValAnualMinimo.SetFocus()
                Exit Sub
            End If

            'UPGRADE_WARNING: Couldn't resolve default property of object txValAnualMinimo.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object Format(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            txValAnualMinimo.Text = VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
        If VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            'UPGRADE_WARNING: Couldn't resolve default property of object txValAnualMinimo.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object Format(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            txValAnualMinimo.Text = VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
        End If

    End Sub

    Private Sub cmdComprovPJ_Click() Handles cmdComprovPJ.Click
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        'UPGRADE_WARNING: Couldn't resolve default property of object f77ComprovPJImp.Show. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        f77ComprovPJImp.Show(0, Nothing)
        ' Repaints before the pointer is restored.
        Me.Refresh()
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub
End Class
