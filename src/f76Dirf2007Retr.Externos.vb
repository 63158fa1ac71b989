' Builds DIRF retention totals per external beneficiary from the rows of recordset dsethea, using
' control breaks on branch, retention code and CPF/CGC identifier. fGrvDirfExt adds the monthly
' buckets in vtDirf into the running matrix vtDirfGlo while the key is unchanged. When the key
' changes it clamps the totals, sums them into row 14 and calls fGravaRegDirf, then loads the new
' key from the current row. fPesqCgcCompl looks up a branch's identifier, trying the companies in
' tbEmpUnif when the branch is not found. The form events set up and release the data objects and
' recordsets.
Option Explicit On

Imports ADODB

Partial Friend Class f76Dirf2007Retr
	Inherits VBLibrary.VB6Form
    'Tela de parâmetros

    Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        ' Returns 0 when the row is accumulated or written, and -1 when the write or the error
        ' handler fails.
        On Error GoTo Trata_Erro

        Dim indice As Short
        Dim j As Short

        ' pPtGrv = 0 handles a normal row. pPtGrv = 1 skips the key comparison, writes any pending
        ' beneficiary and then leaves at MudaFilial without loading a new key, which serves as a
        ' final flush.
        If pPtGrv = 0 Then
            ' With opRegRec(0) set, the raw branch number is used. Otherwise the branch is
            ' remapped through vtRegRec, so several branches can fold into one key.
            If opRegRec(0).Value Then
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If

            ' Person type 1 keys on behCPF and any other type keys on behCGC. A null or blank
            ' value becomes "", so missing identifiers compare equal to each other.
            If pTpPess = 1 Then
                If IsDBNull(dsethea.Fields("behCPF").Value) Then
                    identifAtu = ""
                Else
                    If Trim(dsethea.Fields("behCPF").Value) = "" Then
                        identifAtu = ""
                    Else
                        identifAtu = dsethea.Fields("behCPF").Value
                    End If
                End If
            Else
                If IsDBNull(dsethea.Fields("behCGC").Value) Then
                    identifAtu = ""
                Else
                    If Trim(dsethea.Fields("behCGC").Value) = "" Then
                        identifAtu = ""
                    Else
                        identifAtu = dsethea.Fields("behCGC").Value
                    End If
                End If
            End If

            ' When branch, retention code and identifier all match the previous row, the row is
            ' only accumulated and the function returns 0 without writing.
            If filialAtu = filialAnt Then
                If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
                    If identifAtu = identifAnt Then
                        indice = 1
                        Do
                            ' Rows 1 to 13 are summed column by column. Column 4 is then
                            ' overwritten with the latest positive value, so it keeps the last
                            ' nonzero figure instead of a sum.
                            For j = 1 To 7
                                vtDirfGlo(indice, j) = vtDirfGlo(indice, j) + vtDirf(indice, j)
                            Next
                            If vtDirf(indice, 4) > 0 Then
                                vtDirfGlo(indice, 4) = vtDirf(indice, 4)
                            End If
                            vtDirf(indice, 4) = 0
                            ' This deduction applies only when chkSubDD is checked, the reference
                            ' year is 2004, the person type is 1 and the code is 0561, and only to
                            ' rows 8 to 12. Salary, vacation and PL each subtract from column 1 at
                            ' most once per iMesBE, tracked by mesAntSalDD, mesAntFerDD and
                            ' mesAntPLDD. Example: RendSal = 60 with chkLimDed checked subtracts
                            ' 60, and unchecked subtracts 100. RendSal = 150 always subtracts 100.
                            If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561" Then
                                If indice >= 8 And indice <= 12 Then
                                    If vtDirf(indice, 1) > 0 And RendSal > 0 Then
                                        If iMesBE <> mesAntSalDD Then
                                            If RendSal < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendSal
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                                            mesAntSalDD = iMesBE
                                        End If
                                    End If
                                    If vtDirf(indice, 1) > 0 And RendFer > 0 Then
                                        If iMesBE <> mesAntFerDD Then
                                            If RendFer < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendFer
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                                            mesAntFerDD = iMesBE
                                        End If
                                    End If
                                    If vtDirf(indice, 1) > 0 And RendPL > 0 Then
                                        If iMesBE <> mesAntPLDD Then
                                            If RendPL < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendPL
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                                            mesAntPLDD = iMesBE
                                        End If
                                    End If
                                End If
                            End If
                            ' Clearing the row's buckets keeps the next row from being added
                            ' twice.
                            vtDirf(indice, 1) = 0
                            vtDirf(indice, 2) = 0
                            vtDirf(indice, 3) = 0
                            vtDirf(indice, 4) = 0
                            vtDirf(indice, 5) = 0
                            vtDirf(indice, 6) = 0
                            vtDirf(indice, 7) = 0
                            indice = indice + 1
                        Loop While indice <= 13
                        ' The three income amounts apply to one row only and are reset after use.
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                        fGrvDirfExt = 0
                        Exit Function
                    End If
                End If
            End If
        End If

        ' A key change resets the month trackers, so the deductions can apply again for the next
        ' beneficiary.
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0

        ' For custom IDs CST0041 and CST0057, each negative cell is clamped to zero on its own.
        ' For every other custom ID, a month whose column 1 is zero or negative has all seven
        ' columns zeroed. Example: col1 = -20 and col3 = 5 keeps 5 in the first mode and becomes 0
        ' in the second.
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
            indice = 1
            Do
                If vtDirfGlo(indice, 1) < 0 Then vtDirfGlo(indice, 1) = 0
                If vtDirfGlo(indice, 2) < 0 Then vtDirfGlo(indice, 2) = 0
                If vtDirfGlo(indice, 3) < 0 Then vtDirfGlo(indice, 3) = 0
                If vtDirfGlo(indice, 4) < 0 Then vtDirfGlo(indice, 4) = 0
                If vtDirfGlo(indice, 5) < 0 Then vtDirfGlo(indice, 5) = 0
                If vtDirfGlo(indice, 6) < 0 Then vtDirfGlo(indice, 6) = 0
                If vtDirfGlo(indice, 7) < 0 Then vtDirfGlo(indice, 7) = 0
                indice = indice + 1
            Loop While indice <= 13
        Else
            indice = 1
            Do
                If vtDirfGlo(indice, 1) <= 0 Then
                    vtDirfGlo(indice, 1) = 0
                    vtDirfGlo(indice, 2) = 0
                    vtDirfGlo(indice, 3) = 0
                    vtDirfGlo(indice, 4) = 0
                    vtDirfGlo(indice, 5) = 0
                    vtDirfGlo(indice, 6) = 0
                    vtDirfGlo(indice, 7) = 0
                End If
                indice = indice + 1
            Loop While indice <= 13
        End If

        ' Row 14 holds the totals over rows 1 to 13. It starts at zero because the key-loading
        ' step clears all 14 rows.
        indice = 1
        Do
            For j = 1 To 7
                vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(indice, j)
            Next
            indice = indice + 1
        Loop While indice <= 13
        ' For codes other than 0561, 0588 and 3208, a record is written when total column 1 or
        ' column 3 is positive. For those three codes, column 1 must exceed txVal instead.
        ' Example: txVal = 1000, col1 total = 900 and col3 = 0 skips the write. A non-numeric
        ' txVal raises an error that goes to Trata_Erro.
        If codRetAnt <> "0561" And codRetAnt <> "0588" And codRetAnt <> "3208" Then
            '.Cod Ret <> 0561
            If vtDirfGlo(14, 1) > 0 Or vtDirfGlo(14, 3) > 0 Then
                GoTo Processa
            End If
        Else
            '.Cod Ret = 0561
            If vtDirfGlo(14, 1) > CDbl(txVal.Text) Or vtDirfGlo(14, 3) > 0 Then
                GoTo Processa
            End If
        End If
        GoTo MudaFilial
Processa:
        ' An empty previous identifier writes nothing. This covers the first row, when no key has
        ' been loaded yet.
        If identifAnt = "" Then
        Else
            ' vtDirfAux rows 1 to 14 are zeroed before every call to fGravaRegDirf.
            indice = 1
            Do
                For j = 1 To 7
                    vtDirfAux(indice, j) = 0
                Next
                indice = indice + 1
            Loop While indice <= 14
            '.Gravação do registro
            If Not fGravaRegDirf(pTpPess) Then
                fGrvDirfExt = -1
                Exit Function
            End If
            ' Lets the form repaint and process events during long runs.
            VBLibrary.VB6Methods.DoEvents6()
        End If
MudaFilial:
        ' The final flush returns here with the function's default value of 0.
        If pPtGrv = 1 Then Exit Function
        ' The current row becomes the previous key. Its code, name and matrExtAnt feed the next
        ' write and the error message.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt
        If pTpPess = 1 Then
            If IsDBNull(dsethea.Fields("behCPF").Value) Then
                identifAnt = ""
            Else
                If Trim(dsethea.Fields("behCPF").Value) = "" Then
                    identifAnt = ""
                Else
                    identifAnt = dsethea.Fields("behCPF").Value
                End If
            End If
        Else
            If IsDBNull(dsethea.Fields("behCGC").Value) Then
                identifAnt = ""
            Else
                If Trim(dsethea.Fields("behCGC").Value) = "" Then
                    identifAnt = ""
                Else
                    identifAnt = dsethea.Fields("behCGC").Value
                End If
            End If
        End If
        identifAtu = identifAnt
        ' Clears all 14 rows, including the total row 14, before seeding the new beneficiary.
        indice = 1
        Do
            For j = 1 To 7
                vtDirfGlo(indice, j) = 0
            Next
            indice = indice + 1
        Loop While indice <= 14
        indice = 1
        ' Seeds the totals from the current row with the same 0561/2004 deduction rules used for
        ' accumulation. Column 4 is a plain copy here because the target is zero.
        Do
            For j = 1 To 7
                vtDirfGlo(indice, j) = vtDirfGlo(indice, j) + vtDirf(indice, j)
            Next
            If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561" Then
                If indice >= 8 And indice <= 12 Then
                    If vtDirf(indice, 1) > 0 And RendSal > 0 Then
                        If iMesBE <> mesAntSalDD Then
                            If RendSal < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendSal
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                            mesAntSalDD = iMesBE
                        End If
                    End If
                    If vtDirf(indice, 1) > 0 And RendFer > 0 Then
                        If iMesBE <> mesAntFerDD Then
                            If RendFer < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendFer
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                            mesAntFerDD = iMesBE
                        End If
                    End If
                    If vtDirf(indice, 1) > 0 And RendPL > 0 Then
                        If iMesBE <> mesAntPLDD Then
                            If RendPL < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendPL
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(indice, 1) = vtDirfGlo(indice, 1) - vRedExt
                            mesAntPLDD = iMesBE
                        End If
                    End If
                End If
            End If
            vtDirf(indice, 1) = 0
            vtDirf(indice, 2) = 0
            vtDirf(indice, 3) = 0
            vtDirf(indice, 4) = 0
            vtDirf(indice, 5) = 0
            vtDirf(indice, 6) = 0
            vtDirf(indice, 7) = 0
            indice = indice + 1
        Loop While indice <= 13
        RendSal = 0
        RendFer = 0
        RendPL = 0
        fGrvDirfExt = 0
LabelSaiGrv:
        Exit Function

Trata_Erro:

        ' CR_TrataErros decides the outcome: 4 retries the failing statement, 5 continues after
        ' it, and anything else returns -1 through LabelSaiGrv.
        Select Case CR77Lib.oErr.CR_TrataErros(Err().Number, Err().Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
            Case 4
                Resume
            Case 5
                Resume Next
            Case Else
                fGrvDirfExt = -1
                Resume LabelSaiGrv
        End Select

    End Function

	''' <summary>
	''' Only the SAI key is handled, and it unloads the form. Other toolbar keys do nothing.
	''' </summary>
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo Trata_Erro

        Dim tecla As String

        tecla = button.Key
        Select Case tecla
            Case "SAI"
                VBLibrary.VB6Methods.Unload6(Me)
        End Select
        Exit Sub

Trata_Erro: 

        Call CR77Lib.oErr.CR_ExibeErros(Err().Number, Err().Description, 16, "Operação", 0)

    End Sub
	
	''' <summary>
	''' Reads CPF edit mask 6 from the global masks. A nonzero return shows message 32, but the
	''' format is still assigned to txeCPF.
	''' </summary>
	Private Sub Form_Activate() Handles Me.Activate
        If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            Call CR77Lib.oErr.CR_Msg(32, 16, "Crítica")
        End If
        txeCPF.Format = CPFFormat
	End Sub
	
    ''' <summary>
    ''' Positions the form, hides the toolbar buttons with an all-zero mask, and enables chkGlobal
    ''' only when CR_Restricao is 0. Both DIRF data objects get the login connection and database
    ''' class.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load
        Call CR77Lib.setaHelpContextID(Me)

        Me.Top = 45
        Me.Left = 45
        Me.Icon = CR77LibView.FMDI.Icon

        CRTBAR1.CR_MostraTitulo((CR77LibLogin.HSIS.MostraTituloTBar))
        Call Me.CRTBAR1.CR_SetBarra(("0000000"))

        If CR77Lib.oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        With oDrf
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With
        With oDrfOcor
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        Call CR77Lib.oAudit.CR_Registra("DIRF")
    End Sub
	
    ''' <summary>
    ''' Resume Next lets the unload finish even if either recordset was never opened or is already
    ''' closed.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        On Error Resume Next


        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ChDrive(CR77LibLogin.HSIS.Drive)


        dsethea.Close()
        dsethea = Nothing
        dsetdet.Close()
        dsetdet = Nothing
        Sql = ""


        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub
	
	''' <summary>
	''' Returns the branch's CGC or CPF, or "-1" when it is not found or an error occurs. In the
	''' second processing mode it also sets tipoFilial to "1" for CGC or "2" for CPF.
	''' </summary>
	Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String


        Dim rrAux As ADODB.Recordset
        Dim SqlPesqFilial As String
        Dim iDisp, i As Short
        Dim sCodEmpUnif As String
        Dim cmdPesq As ADODB.Command

        On Error GoTo Trata_Erro


        fPesqCgcCompl = ""
        tipoFilial = ""
        sCodEmpUnif = sCodEmp
        iDisp = 0
' This retry label runs the query again with another company code. iDisp records the last index of
' tbEmpUnif that was tried.
LabelPesquisa:
        SqlPesqFilial = "SELECT * FROM FILIAL WHERE filCodEmpresa = ? and  filNroFilial = ?"
        cmdPesq = New ADODB.Command
        cmdPesq.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmdPesq.CommandText = SqlPesqFilial
        ' The company code and branch number are passed as ADO parameters rather than concatenated
        ' into the SQL.
        cmdPesq.Parameters.Append(cmdPesq.CreateParameter("pCodEmpresa", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, sCodEmpUnif))
        cmdPesq.Parameters.Append(cmdPesq.CreateParameter("pNroFilial", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , PNroFilial))
        rrAux = cmdPesq.Execute()
        If rrAux.EOF Then
            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            Else
                ' The loop body jumps back to the query on its first pass, so each miss tries only
                ' the next company. Example: with UBound 3, the search tries sCodEmp and then
                ' tbEmpUnif(1), (2) and (3) before reporting the branch as missing.
                For i = iDisp + 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    iDisp = i
                    sCodEmpUnif = tbEmpUnif(i)
                    rrAux.Close()
                    rrAux = Nothing
                    GoTo LabelPesquisa
                Next
                Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            End If
        Else
            ' With opTpProc(0), the company type decides the field: sTpEmpresa "1" returns
            ' filCGCCompleto and anything else returns filCPFNumero. Otherwise a nonblank CGC is
            ' preferred, with CPF as the fallback.
            If opTpProc(0).Value = True Then
                If Trim(sTpEmpresa) = "1" Then
                    fPesqCgcCompl = rrAux.Fields("filCGCCompleto").Value
                Else
                    fPesqCgcCompl = rrAux.Fields("filCPFNumero").Value
                End If
            Else
                If IsDBNull(rrAux.Fields("filCGCCompleto").Value) = False AndAlso Trim(rrAux.Fields("filCGCCompleto").Value) <> "" Then
                    fPesqCgcCompl = rrAux.Fields("filCGCCompleto").Value
                    tipoFilial = "1"
                Else
                    fPesqCgcCompl = rrAux.Fields("filCPFNumero").Value
                    tipoFilial = "2"
                End If
            End If
        End If
LabelSaiPesq:
        ' Closes the recordset from the last query on both the success path and the error path.
        If rrAux IsNot Nothing Then rrAux.Close()
        rrAux = Nothing
        SqlPesqFilial = ""
        Exit Function

Trata_Erro:

        ' Uses the same 4/5/else mapping as in fGrvDirfExt. A final failure returns "-1".
        Select Case CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
            Case 4
                Resume
            Case 5
                Resume Next
            Case Else
                fPesqCgcCompl = "-1"
                Resume LabelSaiPesq
        End Select

    End Function
End Class
