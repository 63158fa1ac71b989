' Event handlers for a DIRF declaration form, plus a routine that loads per-branch declaration
' parameters. fPesqPrDirfFil sizes the form-level arrays vtRegRec and vtSitEst from the highest
' branch number. It then reads parameter sequences 14 and 15 for each branch of the selected
' company, or of every company in tbEmpUnif when unified processing is checked, and fills those
' arrays. It returns 0 on success and a nonzero value otherwise. The other handlers enable the
' event-date field, take the group chosen in picklist PL1, derive the year's start and end dates,
' validate CPF entries on Enter and format money fields.
Imports ADODB
Imports VBLibrary
Imports CRLib80


Partial Friend Class f76Dirf2015RRA
    Inherits VB6Form

    '*******************************************************************************
    '*                               RRA                                           *
    '* Cópia de telas relativas ao HIO - grupos de código 40,80,81,110.            *
    '* Telas da DIRF2015.                                                          *
    '*                                                                             *
    '* Modelo das informações do titular da declaração, incluso novo campo         *
    '* para gravar a data do evento de sucessão no titular na partição             *
    '*                                                                             *
    '* A data do evento havia sido inclusa na versão do Total, para a Dorrarel,      *
    '* mas não foi inserida na versão original RRA.                                *
    '*                                                                             *
    '*******************************************************************************

    '#######################################################################################################################
    '#######################################################################################################################


    Private Function fPesqPrDirfFil() As Short
        ' **********************************************************
        ' Pesquisa parâmetros da DIRF a nível de filial             *
        ' **********************************************************
        Dim vRetornoCRRec As Short
        Dim vRegRec, vSitEst As Short
        Dim vRecordSet As ADODB.Recordset
        Dim vrRecordSet2 As ADODB.Recordset
        Dim Contador As Short
        Dim vtRegRecAux, vtSitEstAux As String

        ' Every error lands in TrataErro, which can retry, skip the statement or abort with a
        ' failure result.
        On Error GoTo TrataErro

        vRegRec = 0
        vSitEst = 0
        vtRegRecAux = ""
        vtSitEstAux = ""
        ' 0 means success. Each failure path below assigns True, which as a Short becomes -1, so
        ' callers should test for nonzero.
        fPesqPrDirfFil = 0

        Sql = "SELECT Max(filNroFilial) AS M"
        Sql = Sql & " FROM FILIAL WHERE"
        ' Unchecked filters on the single company sCodEmp. Checked ORs together tbEmpUnif entries
        ' from index 1 upward, e.g. " (filCodEmpresa = 'A' OR filCodEmpresa = 'B' )". Single
        ' quotes are doubled so a code containing one stays inside its literal.
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For Contador = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If Contador = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(Contador), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(Contador), "'", "''") & "'"
                End If
            Next Contador
            Sql = Sql & " )"
        End If

        ' MAX returns one row even with no matching branches, but its value is then NULL. That
        ' case is sent to message 149 and an immediate failure exit.
        vRecordSet = CR77LibLogin.ZENTATRA.BDConexao.Execute(Sql)
        If Not vRecordSet.EOF AndAlso Not IsDBNull(vRecordSet.Fields("M").Value) Then
            ' Both arrays run from 0 to the highest branch number and are indexed directly by
            ' filNroFilial. For example, branches 1, 3 and 7 give arrays of size 8.
            ReDim vtRegRec(CInt(vRecordSet.Fields("M").Value))
            ReDim vtSitEst(CInt(vRecordSet.Fields("M").Value))
        Else
            vRetornoCRRec = oErr.CR_Msg(149, vbOKOnly + vbCritical, "Crítica")
            fPesqPrDirfFil = True
            GoTo SaidaFuncao
        End If

        Sql = "SELECT *"
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For Contador = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If Contador = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(Contador), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(Contador), "'", "''") & "'"
                End If
            Next Contador
            Sql = Sql & " )"
        End If
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
        ' The MAX recordset is closed before the variable is reused for the branch list.
        Call CR_sFechaRecordset(vRecordSet)
        vRecordSet = CR77LibLogin.ZENTATRA.BDConexao.Execute(Sql)

        'Pesquisa do regime de recolhimento de contribuição PREVIDENCIÁRIA PATRONAL
        'Mudar o parFilNroSequencial para 13 a partir da DIRF 99
        'Mudar o parFilNroSequencial para 14 a partir da DIRF 2015 - Alterado em 10/02/2016
        While Not vRecordSet.EOF
            'Pesquisa de Regime de Recolhimento
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(vRecordSet.Fields("filCodEmpresa").Value & "", "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & vRecordSet.Fields("FilNroFilial").Value
            Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
            ' Closes the previous branch's parameter recordset before each new query. On the first
            ' pass it is still Nothing.
            Call CR_sFechaRecordset(vrRecordSet2)
            vrRecordSet2 = CR77LibLogin.ZENTATRA.BDConexao.Execute(Sql)
            'Somente erro se não existirem os dois parâmetros de uma filial.
            If vrRecordSet2.EOF Then

                If opRegRec(1).Value = True Then
                    vRetornoCRRec = oErr.CR_Msg(295, vbOKOnly + vbInformation, "DIRF  Empresa: " & (vRecordSet.Fields("filCodEmpresa").Value) & " Filial: " & vRecordSet.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = True
                    vRegRec = False
                    vSitEst = False
                    Exit While
                End If

                If opSitEst(3).Value = True Then
                    vRetornoCRRec = oErr.CR_Msg(296, vbOKOnly + vbInformation, "DIRF  Empresa: " & (vRecordSet.Fields("filCodEmpresa").Value) & " Filial: " & vRecordSet.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = True
                    vRegRec = False
                    vSitEst = False
                    Exit While
                End If

            Else
                'Pesquisa de Regime de Recolhimento
                While Not vrRecordSet2.EOF
                    ' A branch may have one or both sequences. A missing one leaves its auxiliary
                    ' string at "", which the checks below then reject.
                    Select Case vrRecordSet2.Fields("parFilNroSequencial").Value
                        Case 14
                            ' Trim removes padding, so a stored " 2 " becomes "2" and is stored as
                            ' 2 in vtRegRec for that branch.
                            vtRegRecAux = Trim(vrRecordSet2.Fields("parFilConteudoParam").Value)
                        Case 15
                            vtSitEstAux = Trim(vrRecordSet2.Fields("parFilConteudoParam").Value)
                    End Select
                    vrRecordSet2.MoveNext()
                    ' Lets the form keep processing window messages while the recordsets are
                    ' scanned.
                    Call VB6Methods.DoEvents6()
                End While
                If opRegRec(1).Value = True Then
                    ' An empty or non-numeric regime value sets the flag and leaves the outer
                    ' branch loop. The shared message 295 is shown after the loop.
                    If vtRegRecAux = "" Or Not VB6Methods.IsNumeric6(vtRegRecAux) Then
                        vRegRec = True
                        Exit While
                    Else
                        vtRegRec(vRecordSet.Fields("FilNroFilial").Value) = Val(vtRegRecAux)
                    End If
                End If

                If opSitEst(3).Value = True Then
                    ' Only O, R, E and N are accepted, and the comparison is case-sensitive. E is
                    ' stored as R, so a branch holding "E" ends up with "R" in vtSitEst.
                    If vtSitEstAux <> "O" And vtSitEstAux <> "R" And vtSitEstAux <> "E" And vtSitEstAux <> "N" Then
                        vSitEst = True
                        Exit While
                    ElseIf vtSitEstAux = "E" Then
                        vtSitEst(vRecordSet.Fields("FilNroFilial").Value) = "R"
                    Else
                        vtSitEst(vRecordSet.Fields("FilNroFilial").Value) = vtSitEstAux
                    End If
                End If

                ' Resets the auxiliary values so the next branch cannot inherit a value it lacks.
                vtRegRecAux = "" : vtSitEstAux = ""

            End If

            vRecordSet.MoveNext()
            Call VB6Methods.DoEvents6()
        End While
        ' Reached after a normal loop end or an Exit While on an invalid value. The flags stay
        ' False when the missing-parameter path already showed a branch-specific message.
        If vRegRec = True Or vSitEst = True Then
            If vRegRec = True Then vRetornoCRRec = oErr.CR_Msg(295, vbOKOnly + vbInformation, "DIRF")
            If vSitEst = True Then vRetornoCRRec = oErr.CR_Msg(296, vbOKOnly + vbInformation, "DIRF")
            fPesqPrDirfFil = True
        End If

' Shared exit point for success, the early NULL exit and the error handler. Both recordsets are
' closed here.
SaidaFuncao:

        Call CR_sFechaRecordset(vRecordSet) : Call CR_sFechaRecordset(vrRecordSet2)
        vRecordSet = Nothing : vrRecordSet2 = Nothing

        Exit Function
TrataErro:

        ' A result of 4 re-executes the failing statement and 5 continues with the next one. Any
        ' other result marks failure and goes to cleanup.
        vRetornoCRRec = oErr.CR_TrataErros(Err.Number, ErrorToString(), False, "PesquisaParâmFilial")
        Select Case vRetornoCRRec
            Case 4
                Resume

            Case 5
                Resume Next

        End Select

        fPesqPrDirfFil = True

        Resume SaidaFuncao
    End Function


    ''' <summary>
    ''' Option 0 clears and locks the event date so no stale date remains. Options 1 to 3 only
    ''' unlock it and keep any text already typed.
    ''' </summary>
    Private Sub opSitDecl_Click(ByRef Index As Short)
        'Validar Data do Evento, somente se for Primeira Entrega por Incorporação, Fusão,
        '  Cisão ou Encerramento de Espólio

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
    ''' Status True means a value was chosen. Only picklist index 4, the group list, is handled.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        ' ********************************************************************************
        ' Change da picklist de variáveis                                               *
        ' ********************************************************************************

        If Status = True Then
            Select Case Indice
                Case 4
                    ' Val tolerates non-numeric text, so "12" gives 12 and an unparseable return
                    ' gives 0 before the CShort conversion.
                    vrCodGrupo = CShort(Val(PL1.Retorno1))
                    txDenomGrupo.Text = PL1.Retorno2
                    ' Choosing a group also selects the second group option, so the grid of
                    ' options matches the picked group.
                    opGrupo.Item(1).Value = True
                Case Else
                    'Não existe
            End Select

        Else
            ' When the picklist reports no selection, the group code and name are cleared together
            ' so they never disagree.
            If Indice = 4 Then
                vrCodGrupo = 0
                txDenomGrupo.Text = ""
            End If
        End If

        ' The pointer is reset on every outcome.
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub


    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        ' ********************************************************************************
        '   trap de erro da variável de picklist                                         *
        ' ********************************************************************************
        ' Observação : Essa função deve existir para qualquer picklist
        Call oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")

        ' Restores the pointer after a picklist error is reported.
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    ''' <summary>
    ''' The four-digit mask is applied only while the field has focus.
    ''' </summary>
    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        ' ****************************************************************************
        '  Got Focus do Campo Ano Base da DIRF                                       *
        ' ****************************************************************************

        txeAnoRef.Mask = "####"

    End Sub

    ''' <summary>
    ''' Derives the base-year range from the typed year, e.g. 2015 gives dtInicio "01/01/2015" and
    ''' DtFinal "31/12/2015". An empty field clears both, so no range from an earlier year remains.
    ''' </summary>
    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
        ' ****************************************************************************
        '  Lost Focus do Campo Ano Base da DIRF                                      *
        ' ****************************************************************************
        If CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            dtInicio = "01/01/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            dtInicio = ""
            DtFinal = ""
        End If

    End Sub

    ''' <summary>
    ''' Applies the CPF mask for editing and clears the display format while the field is being
    ''' typed in.
    ''' </summary>
    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
        ' ****************************************************************************
        '  Got Focus do Campo CPF do Titular                                         *
        ' ****************************************************************************

        txeCPF.Mask = CPFMask
        txeCPF.Format = ""

    End Sub

    ''' <summary>
    ''' Validation runs only on Enter (key code 13). Leaving the field by mouse or Tab does not
    ''' check it.
    ''' </summary>
    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
        ' ****************************************************************************
        '  Key Down do Campo CPF do Titular                                          *
        ' ****************************************************************************
        Dim Conteudo As String = ""

        If KeyCode = 13 Then
            ' Crítica para validação do campo CPF
            Conteudo = CRBiblioteca.GetTextBoxValue(txeCPF)
            ' The value read back must be exactly 11 characters before the check digits are
            ' tested. Both failures show the same message 275 and return focus to the field.
            If VB6Methods.Len6(Conteudo) <> 11 Then
                oErr.CR_Msg(275, vbOKOnly + vbInformation, "Crítica")
                txeCPF.SetFocus()
                Exit Sub
            Else
                If Not oLib.CR_fCalcDgCPF(Conteudo) Then
                    oErr.CR_Msg(275, vbOKOnly + vbInformation, "Crítica")
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same masking as the holder's CPF field, applied here to the estate manager's CPF.
    ''' </summary>
    Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
        ' ****************************************************************************
        '  Got Focus do Campo CPF do Responsável pelo Espólio                        *
        ' ****************************************************************************

        txeCpfRespEst.Mask = CPFMask
        txeCpfRespEst.Format = ""

    End Sub

    ''' <summary>
    ''' Same Enter-only rules as the holder's CPF field: a length of 11, then the check digits, with
    ''' message 275 on either failure.
    ''' </summary>
    Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
        ' ****************************************************************************
        '  Key Down do Campo CPF do Responsável pelo Espólio                         *
        ' ****************************************************************************
        Dim Conteudo As String = ""

        If KeyCode = 13 Then
            ' Crítica para validação do campo CPF
            Conteudo = CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
            If VB6Methods.Len6(Conteudo) <> 11 Then
                oErr.CR_Msg(275, vbOKOnly + vbInformation, "Crítica")
                txeCpfRespEst.SetFocus()
                Exit Sub
            Else
                If Not oLib.CR_fCalcDgCPF(Conteudo) Then
                    oErr.CR_Msg(275, vbOKOnly + vbInformation, "Crítica")
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' On Enter, non-numeric text gets message 24 and focus is returned. Numeric text is
    ''' reformatted with group separators and two decimals, e.g. 1234.5 becomes 1,234.50 under a
    ''' comma-grouping culture.
    ''' </summary>
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        If KeyAscii = 13 Then
            If VB6Methods.IsNumeric6(txVal.Text) = False Then
                oErr.CR_Msg(24, vbOKOnly + vbCritical, "Crítica")
                txVal.SetFocus()
                Exit Sub
            Else
                txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same formatting when focus leaves, but silently leaves non-numeric text as
    ''' typed.
    ''' </summary>
    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        If VB6Methods.IsNumeric6(txVal.Text) Then
            txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Same Enter-time check and formatting as txVal, applied to the annual minimum value.
    ''' </summary>
    Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
        If KeyAscii = 13 Then
            If VB6Methods.IsNumeric6(txValAnualMinimo.Text) = False Then
                oErr.CR_Msg(24, vbOKOnly + vbCritical, "Crítica")
                txValAnualMinimo.SetFocus()
                Exit Sub
            Else
                txValAnualMinimo.Text = VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same silent reformatting on focus loss, leaving non-numeric text untouched.
    ''' </summary>
    Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
        If VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            txValAnualMinimo.Text = VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    '#######################################################################################################################
    '#######################################################################################################################

    Public WithEvents txeCpfRespEst As VB6MaskEdBox
    ''' <summary>
    ''' Enabled or disabled, and cleared, by opSitDecl_Click according to the chosen declaration
    ''' situation.
    ''' </summary>
    Public WithEvents txeDataEvento As VB6MaskEdBox

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on PL1_Change and PL1_TrapError can attach to it.
    ''' </summary>
    Public WithEvents PL1 As CRPLst80.PL
End Class
