' Handles the form's events and, through fPesqPrDirfFil, loads per-branch parameters from FILIAL
' and PARAMETRO_FILIAL into the arrays vtRegRec and vtSitEst, which are indexed by branch number.
' It reads either the single company sCodEmp or, when chkProcUnif is checked, every company in
' tbEmpUnif. The other handlers mask CPF fields and check their digits on Enter, and format money
' fields. They also turn txeAnoRef into the dtInicio/DtFinal year range, copy the group picked in
' PL1 into vrCodGrupo, and open f77ComprovPJImp.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.vbRichClient6
Imports CRLib80.CRBiblioteca

Partial Friend Class f76Dirf2018RRA
	Inherits VB6Form 

    ''' <summary>
    ''' Returns 0 when every branch was read and passed validation, and -1 otherwise, after showing
    ''' a message through oErr. The two arrays are sized before the branch loop because they are
    ''' indexed directly by filNroFilial.
    ''' </summary>
    Private Function fPesqPrDirfFil() As Short

        'Variável Local
        Dim oRs1 As ADODB.Recordset
        Dim oRs2 As ADODB.Recordset
        Dim vCont As Short
        Dim Opcao As Short
        Dim RegRec As String
        Dim SitEst As String
        Dim FilErroRegRec As Short
        Dim FilErroSitEst As Short

        On Error GoTo PesquisaParamFilErr


        ' These Short flags take VB's False (0) and True (-1); any -1 after the loop makes the
        ' function fail.
        FilErroRegRec = False
        FilErroSitEst = False
        RegRec = ""
        SitEst = ""
        fPesqPrDirfFil = 0

        'Pesquisa o numero máximo de filiais
        Sql = "SELECT Max(filNroFilial) AS M"
        Sql = Sql & " FROM FILIAL WHERE"
        ' The same company filter is built again for the second query. tbEmpUnif is read from
        ' index 1, and single quotes are doubled. For companies A and B it gives " (filCodEmpresa
        ' = 'A' OR filCodEmpresa = 'B' )".
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then 'empresa nao unificada
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For vCont = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If vCont = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        oRs1 = HSIS.BDConexao.Execute(Sql)

        ' Max returns NULL when no branch matches, which leads to message 149 and -1. ReDim to M
        ' gives slots 0..M, so branches 1, 3 and 7 give arrays of 8 entries with the unused ones
        ' left empty. Branches of different companies that share a number share one slot, and the
        ' later company in the ORDER BY overwrites it.
        If Not oRs1.EOF AndAlso Not IsDBNull(oRs1.Fields("M").Value) Then
            ReDim vtRegRec(oRs1.Fields("M").Value)
            ReDim vtSitEst(oRs1.Fields("M").Value)
        Else
            Opcao = oErr.CR_Msg(149, 16, "Crítica")
            fPesqPrDirfFil = -1
            GoTo PesquisaParamFilFinish
        End If

        'pesquisa com select as filiais
        Sql = "SELECT *"
        Sql = Sql & " FROM FILIAL WHERE"
        'se empresa nao unificada
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For vCont = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If vCont = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        ' The first recordset is closed before the variable is reused for the full branch list.
        oRs1.Close()
        oRs1 = HSIS.BDConexao.Execute(Sql)

        While Not oRs1.EOF
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & oRs1.Fields("filCodEmpresa").Value & "'"
            Sql = Sql & " AND parFilNroFilial = " & oRs1.Fields("FilNroFilial").Value
            ' Only sequence 14 (recovery regime) and sequence 15 (state situation) are fetched for
            ' the current branch.
            Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
            ' oRs2 is Nothing on the first pass; on later passes the previous branch's recordset
            ' is closed here.
            If Not oRs2 Is Nothing AndAlso oRs2.State <> ADODB.ObjectStateEnum.adStateClosed Then oRs2.Close()
            oRs2 = HSIS.BDConexao.Execute(Sql)

            ' A branch with no parameter rows aborts only when the option that needs that
            ' parameter is selected, and the message names the company and branch. If neither
            ' option is selected, the branch is passed over with empty values.
            If oRs2.EOF Then
                If opRegRec(1).Value = True Then
                    Opcao = oErr.CR_Msg(295, 64, "DIRF " & " Empresa: " & oRs1.Fields("filCodEmpresa").Value & " Filial: " & oRs1.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = -1
                    FilErroRegRec = False
                    FilErroSitEst = False
                    GoTo PesquisaParamFilFinish
                ElseIf opSitEst(3).Value = True Then
                    Opcao = oErr.CR_Msg(296, 64, "DIRF " & " Empresa: " & oRs1.Fields("filCodEmpresa").Value & " Filial: " & oRs1.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = -1
                    FilErroRegRec = False
                    FilErroSitEst = False
                    GoTo PesquisaParamFilFinish
                End If
            End If
			
			' If several rows share a sequence number, the last one read wins.
			While Not oRs2.EOF
                Select Case oRs2.Fields("parFilNroSequencial").Value
                    Case 14 'regime de recuperação
                        RegRec = Trim(oRs2.Fields("parFilConteudoParam").Value)
                    Case 15  'situação estadual
                        SitEst = Trim(oRs2.Fields("parFilConteudoParam").Value)
                End Select
                oRs2.MoveNext()

                ' DoEvents keeps the form responsive during long scans, so other events can run
                ' while this loop is active.
                VB6Methods.DoEvents6()
            End While

            ' The recovery regime must be non-blank and numeric, and Val stores its number. On
            ' failure, Exit While stops the scan at that branch, and the message after the loop
            ' does not name it.
            If opRegRec(1).Value = True Then
                If RegRec = "" Or Not VB6Methods.IsNumeric6(RegRec) Then 'tratamento de erro
                    FilErroRegRec = True
                    Exit While
                End If
                vtRegRec(oRs1.Fields("FilNroFilial").Value) = Val(RegRec)
            End If

            If opSitEst(3).Value = True Then
                ' Only O, R, E and N are accepted, and E is stored as R. For example, parameter
                ' "E" puts "R" in vtSitEst for that branch.
                If SitEst <> "O" And SitEst <> "R" And SitEst <> "E" And SitEst <> "N" Then 'tratamento de erro
                    FilErroSitEst = True
                    Exit While
                End If
                If SitEst = "E" Then
                    vtSitEst(oRs1.Fields("FilNroFilial").Value) = "R"
                Else
                    vtSitEst(oRs1.Fields("FilNroFilial").Value) = SitEst
                End If
            End If

            ' Clearing here stops a branch without a row from inheriting the previous branch's
            ' values.
            RegRec = ""
            SitEst = ""
            oRs1.MoveNext()

            VB6Methods.DoEvents6()
        End While

        ' At most one flag can be set, because each failure leaves the loop at once.
        If FilErroRegRec = True Or FilErroSitEst = True Then
            If FilErroRegRec = True Then
                Opcao = oErr.CR_Msg(295, 64, "DIRF")
            End If
            If FilErroSitEst = True Then
                Opcao = oErr.CR_Msg(296, 64, "DIRF")
            End If
            fPesqPrDirfFil = -1
        End If

' Shared cleanup reached on success, on early aborts and from the error handler.
PesquisaParamFilFinish: 
        If Not oRs1 Is Nothing AndAlso oRs1.State <> ADODB.ObjectStateEnum.adStateClosed Then oRs1.Close()
        If Not oRs2 Is Nothing AndAlso oRs2.State <> ADODB.ObjectStateEnum.adStateClosed Then oRs2.Close()
        oRs1 = Nothing
        oRs2 = Nothing
        Exit Function

PesquisaParamFilErr: 
        ' A CR_TrataErros result of 4 retries the failing statement and 5 skips it. Any other
        ' result returns -1 through the cleanup.
        Opcao = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmFilial")
        Select Case Opcao
            Case 4
                Resume

            Case 5
                Resume Next
        End Select
        fPesqPrDirfFil = -1
        Resume PesquisaParamFilFinish

    End Function

    ''' <summary>
    ''' Index 0 clears and locks the event date; indexes 1 to 3 unlock it, and any other index
    ''' changes nothing.
    ''' </summary>
    Private Sub opSitDecl_Click(ByRef Index As Short)
        If Index = 0 Then
            txeDataEvento.Text = ""
            txeDataEvento.Enabled = False
        ElseIf Index = 1 Then
            txeDataEvento.Enabled = True
        ElseIf Index = 2 Then
            txeDataEvento.Enabled = True
        ElseIf Index = 3 Then
            txeDataEvento.Enabled = True
        End If

    End Sub
	
    ''' <summary>
    ''' Status False means no item was chosen; for picklist 4 the group code and name are cleared.
    ''' On a choice, Retorno1 becomes the numeric group code, Retorno2 the name, and opGrupo(1) is
    ''' selected. The mouse pointer is reset on both paths.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change


        If Status = False Then
            If Indice = 4 Then
                vrCodGrupo = 0
                txDenomGrupo.Text = ""
            End If
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        Select Case Indice
            Case 4
                vrCodGrupo = Val(PL1.Retorno1)
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo.Item(1).Value = True
        End Select
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub

    ''' <summary>
    ''' Picklist errors are reported with style 16, and the pointer is restored in case an hourglass
    ''' was left.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError

        Call oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub


    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus

        ' Limits input to four digits.
        txeAnoRef.Mask = "####"

    End Sub
	
    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus

        If GetTextBoxValue(txeAnoRef) <> "" Then
            ' A year Y becomes "01/01/Y" and "31/12/Y". A blank year clears both bounds.
            dtInicio = "01/01/" & GetTextBoxValue(txeAnoRef)
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & GetTextBoxValue(txeAnoRef)
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If

    End Sub
	
    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus

        txeCPF.Mask = CPFMask
        txeCPF.Format = ""

    End Sub
	
    ''' <summary>
    ''' On Enter the CPF must be exactly 11 characters and pass the check-digit test. Otherwise
    ''' message 275 is shown and focus stays. A blank field is rejected too.
    ''' </summary>
    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown

        Dim vCPF As String
        vCPF = ""
        If KeyCode = 13 Then
            vCPF = GetTextBoxValue(txeCPF)
            If VB6Methods.Len6(vCPF) = 11 Then
                If oLib.CR_fCalcDgCPF(vCPF) = False Then
                    oErr.CR_Msg(275, 64, "Crítica")
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            Else
                oErr.CR_Msg(275, 64, "Crítica")
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

    End Sub
	
    Private Sub txeCPfInvent_GotFocus() Handles txeCPfInvent.GotFocus

        txeCPfInvent.Mask = CPFMask
        txeCPfInvent.Format = ""

    End Sub
	
    Private Sub txeCPfInvent_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPfInvent.KeyDown

        Dim vCPF As String
        vCPF = ""
        If KeyCode = 13 Then
            vCPF = GetTextBoxValue(txeCPfInvent)
            ' Unlike the other two CPF fields, this one may be left blank.
            If Trim(vCPF) <> "" Then
                If VB6Methods.Len6(vCPF) = 11 Then
                    If oLib.CR_fCalcDgCPF(vCPF) = False Then
                        oErr.CR_Msg(275, 64, "Crítica")
                        txeCPfInvent.SetFocus()
                        Exit Sub
                    End If
                Else
                    oErr.CR_Msg(275, 64, "Crítica")
                    txeCPfInvent.SetFocus()
                    Exit Sub
                End If
            End If
        End If

    End Sub
	
    Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus

        txeCpfRespEst.Mask = CPFMask
        txeCpfRespEst.Format = ""

    End Sub
	
    ''' <summary>
    ''' Same rule as txeCPF: 11 characters with valid check digits, and blank is rejected.
    ''' </summary>
    Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown

        Dim vCPF As String
        vCPF = ""
        If KeyCode = 13 Then
            vCPF = GetTextBoxValue(txeCpfRespEst)
            If VB6Methods.Len6(vCPF) = 11 Then
                If oLib.CR_fCalcDgCPF(vCPF) = False Then
                    oErr.CR_Msg(275, 64, "Crítica")
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            Else
                oErr.CR_Msg(275, 64, "Crítica")
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

    End Sub
	
    ''' <summary>
    ''' On Enter, non-numeric text shows message 24 and keeps focus. Numeric text becomes two
    ''' decimals with thousands grouping in the current locale, so 1234.5 becomes 1,234.50.
    ''' </summary>
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress

        If KeyAscii = 13 Then
            If Not VB6Methods.IsNumeric6(txVal.Text) Then
                oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
                Exit Sub
            Else
                txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
            End If
        End If

    End Sub
	
    ''' <summary>
    ''' Leaving the field only reformats numeric text; other text stays as typed with no message.
    ''' </summary>
    Private Sub txVal_LostFocus() Handles txVal.LostFocus

        If VB6Methods.IsNumeric6(txVal.Text) Then
            txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If

    End Sub
	
    Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress

        If KeyAscii = 13 Then
            If Not VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
                oErr.CR_Msg(24, 16, "Crítica")
                txValAnualMinimo.SetFocus()
                Exit Sub
            Else
                txValAnualMinimo.Text = VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
            End If
        End If

    End Sub
	
    Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus

        If VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            txValAnualMinimo.Text = VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
        End If

    End Sub

    ''' <summary>
    ''' The hourglass covers loading f77ComprovPJImp, which opens modeless (0), so control returns
    ''' here at once.
    ''' </summary>
    Private Sub cmdComprovPJ_Click() Handles cmdComprovPJ.Click

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        f77ComprovPJImp.Show(0, Nothing)
        Me.Refresh()
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub
End Class
