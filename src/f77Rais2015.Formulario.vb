' Handles part of a RAIS generation form: it prepares the database objects and edit masks on load,
' looks up a branch's address and phone, finds an employee's contractual salary and occupation
' code, and writes fixed-width records to the output file. The lookups return their data through
' form-level fields, not return values. fPesqFil fills the address and phone fields, fGetSalContr
' fills salContr and cboColab, and fGravaRAIS prints whichever RegNTx buffer matches the requested
' type. The functions return 0 on success and -1 on failure, and they send runtime errors to
' CR_TrataErros. CR77Lib.I_ProcGeracaoAtivo is raised on load and lowered on unload.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class f77Rais2015
	Inherits VBLibrary.VB6Form
	
	'oRais, oRaisTrab: variaveis p/ gravacao
	
	Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short
		' Works on the person dsetrat is currently positioned on. Salary history is limited to
		' changes on or before pdtFimPesq, and because rows are sorted by DataAlteracao
		' descending, only the newest such change is read.
		Dim iRetorno, iRet, iResp As Short
		Dim iCodCargo As Object
        Dim sEmp As String
        On Error GoTo vbalSQLError
        ' Reset so a value from the previous employee cannot carry over into this one.
        salContr = 0
100:
        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL " & "WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
202:
        Sql = Sql & " AND DataAlteracao <= " & CR77Lib.oLib.CR_FormatData(pdtFimPesq, CR77LibLogin.HSIS.BDClasse)
203:
        Sql = Sql & " ORDER BY DataAlteracao DESC"
        Dim rdset As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        If Not rdset.EOF Then
302:        If Not IsDBNull(rdset.Fields("ValorSalario").Value) Then
                ' A history salary of zero falls back to fGetSalFichaFinanc, whose value is read
                ' from salContrFF; a -1 from it aborts the whole function.
                salContr = CR77Lib.oLib.CR_fFormataValor(0 & rdset.Fields("ValorSalario").Value)
304:            If salContr = 0 Then
                    iRet = fGetSalFichaFinanc(pdtFimPesq)
306:                If iRet = -1 Then
                        iRetorno = -1
                        GoTo Sai
                    End If
                    salContr = salContrFF
                End If
310:        Else
                iRet = fGetSalFichaFinanc(pdtFimPesq)
312:            If iRet = -1 Then
                    iRetorno = -1
                    GoTo Sai
                End If
                salContr = salContrFF
            End If
316:    Else
            ' With no history row at all, a zero from fGetSalFichaFinanc falls back once more to
            ' pffValorSalario on dsetrat; the null-salary and zero-salary cases above do not get
            ' this last fallback.
            iRet = fGetSalFichaFinanc(pdtFimPesq)
318:        If iRet = -1 Then
                iRetorno = -1
                GoTo Sai
            End If
            salContr = salContrFF
            If salContr = 0 Then
                salContr = CR77Lib.oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value)
            End If
        End If

        ' The occupation comes from the history CodCargo unless that is null or 0. Next comes
        ' cargoFF when it is not empty, then pffCodCargo, with 0 if that is null too.
        If Not rdset.EOF Then
326:        iCodCargo = IIf(IsDBNull(rdset.Fields("CodCargo").Value), 0, rdset.Fields("CodCargo").Value)
328:        If iCodCargo = 0 Then
330:            If cargoFF <> "" Then
                    iCodCargo = cargoFF
332:            Else
                    iCodCargo = IIf(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
                End If
            End If
        Else
            If cargoFF <> "" Then
                iCodCargo = cargoFF
            Else
                iCodCargo = IIf(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
            End If
        End If

        ' When P_EmpCargo is "000", the cargo table is searched under company "000" for every
        ' employee. Otherwise the history row's company is used, or sCodEmp when there is no row
        ' or its company is null.
        If CR77Lib.P_EmpCargo = "000" Then
            sEmp = "000"
        Else
            If Not rdset.EOF Then
                If Not IsDBNull(rdset.Fields("CodEmpresa").Value) Then
                    sEmp = "" & rdset.Fields("CodEmpresa").Value
                Else
                    sEmp = sCodEmp
                End If
            Else
                sEmp = sCodEmp
            End If
        End If

        ' Single quotes are doubled so a quote inside the code cannot end the SQL literal early.
        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & Replace(CStr(iCodCargo), "'", "''") & "'"
        Sql = Sql & " AND CodEmpresa = '" & Replace(sEmp, "'", "''") & "'"

        ' The same variable then holds the cargo query, so the cleanup at Sai closes whichever
        ' recordset is open.
        rdset.Close()
        rdset = Nothing
        rdset = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        If Not rdset.EOF Then
            ' cboColab becomes "0" when no cargo row matches or CodCBO is null.
            cboColab = IIf(IsDBNull(rdset.Fields("CodCBO").Value) = True, "0", rdset.Fields("CodCBO").Value)
334:    Else
            cboColab = "0"
        End If
        iRetorno = 0
Sai:
        ' Reached on success, after a failed fallback and after an error, so the recordset is
        ' closed on every path; the Nothing check covers an error raised before the first Execute.
        If Not rdset Is Nothing Then
            rdset.Close()
        End If
        rdset = Nothing
        Sql = ""
        fGetSalContr = iRetorno
        Exit Function
vbalSQLError:
        iResp = CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        ' 4 retries the failing statement, 5 skips it, and any other answer aborts with -1.
        Select Case iResp
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        iRetorno = CShort(-1)
        Resume Sai
    End Function
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short
        Dim iRetorno, iResp As Short
        ' Each buffer passes through a 551-character fixed string before printing, so the record
        ' width is set here rather than by the buffer.
        Dim lRegTx As VBLibrary.VB6FixedString
        lRegTx = New VBLibrary.VB6FixedString(551)
        On Error GoTo vbalSQLError
        ' Types 1 and 2 are also counted in vr_Tp1_Tot and vr_Tp2_Tot, while types 0 and 9 are
        ' not. Any other value writes nothing and still returns 0.
        Select Case pTpReg
            Case 0
                lRegTx.Value = Reg0Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, lRegTx.Value)
            Case 1
                lRegTx.Value = Reg1Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, lRegTx.Value)
                vr_Tp1_Tot = vr_Tp1_Tot + 1
            Case 2
                lRegTx.Value = Reg2Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, lRegTx.Value)
                vr_Tp2_Tot = vr_Tp2_Tot + 1
            Case 9
                lRegTx.Value = Reg9Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, lRegTx.Value)
        End Select
        iRetorno = 0
Sai:
        fGravaRAIS = iRetorno
        Exit Function
vbalSQLError:
        iResp = CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Gravação RAIS")
        Select Case iResp
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        iRetorno = CShort(-1)
        Resume Sai
    End Function
	
	
	Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		' Opened modeless (style 0), so the pointer is restored as soon as the report form
		' appears, not when it closes.
		f76RaisEspImp.Show(0, Nothing)
		Me.Refresh()
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo vbalSQLError
2:      Select Case button.Key
            ' Only the "SAI" key is handled, and other buttons are ignored. Errors here are shown
            ' but not retried.
            Case "SAI"
4:          VBLibrary.VB6Methods.Unload6(Me)
        End Select
        Exit Sub
vbalSQLError:
        Dim iResp As Short

        iResp = CR77Lib.oErr.CR_ExibeErros(VB.Err.Number, VB.Err.Description, MsgBoxStyle.Critical, "Operação", 0)
    End Sub
	
	Private Sub Form_Load() Handles MyBase.Load
		CR77Lib.setaHelpContextID(Me)
		Me.Icon = CR77LibView.FMDI.Icon
        Me.Top = 50
        Me.Left = 200
        CRTBAR1.CR_MostraTitulo((CR77LibLogin.HSIS.MostraTituloTBar))
		CRTBAR1.CR_SetBarra("0000000")
		
		With oEstCUs
			.BD = CR77LibLogin.HSIS.BDConexao
			.TipoBanco = CR77LibLogin.HSIS.BDClasse
		End With
		oRais = New oRais
		With oRais
			.BD = CR77LibLogin.HSIS.BDConexao
			.TipoBanco = CR77LibLogin.HSIS.BDClasse
		End With
		oRaisTrab = New oRaisTrab
		With oRaisTrab
			.BD = CR77LibLogin.HSIS.BDConexao
			.TipoBanco = CR77LibLogin.HSIS.BDClasse
		End With
		' Only users with no restriction (CR_Restricao = 0) can use chkGlobal.
		If CR77Lib.oSegMgr.CR_Restricao = 0 Then
			chkGlobal.Enabled = True
		Else 
			chkGlobal.Enabled = False
		End If
        sCodEmp = CR77LibLogin.HSIS.CodEmpresa

		lblRacaCor.Caption = ""
		opTpPess(0).Value = True
		sCarregaTpPess(lstTpPes, 4)
        If CR77LibLogin.HSIS.CustomID = "CST0004" Then
            lblEspelho.Visible = True
            cmdRelEsp.Visible = True
            ShpEspelho.Visible = True
        Else
            lblEspelho.Visible = False
            cmdRelEsp.Visible = False
            ShpEspelho.Visible = False
        End If
        Dim iRet As Short
        ' Raised before the mask checks, so it stays raised when a mask fails and the load exits
        ' early. Form_Unload lowers it with no condition, which keeps the two in step.
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1
        ' Each mask must load. The first failure disables generation and ends the load, skipping
        ' the audit entry below.
        iRet = CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat)
        If iRet > 0 Then
            CR77Lib.oErr.CR_Msg(30, MsgBoxStyle.Information, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCGC.Mask = CGCMask
        End If

        iRet = CR77Lib.oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat)
        If iRet > 0 Then
            CR77Lib.oErr.CR_Msg(31, MsgBoxStyle.Information, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCEI.Mask = CEImask
        End If

        iRet = CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat)
        If iRet > 0 Then
            CR77Lib.oErr.CR_Msg(32, MsgBoxStyle.Information, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCPF.Mask = CPFMask
            ' Both CPF fields share the one mask.
            txeCpfRespEntrega.Mask = CPFMask
        End If

        iRet = CR77Lib.oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat)
        If iRet > 0 Then
            CR77Lib.oErr.CR_Msg(34, MsgBoxStyle.Information, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCodMunIBGE.Mask = CodMnIBGEmask
        End If

        CR77Lib.oAudit.CR_Registra("RAIS")
    End Sub
	
	Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		' Errors are ignored so that one failing release cannot stop the rest, including the
		' decrement at the end.
		On Error Resume Next
        VB.FileSystem.ChDrive((CR77LibLogin.HSIS.Drive))
        dset = Nothing
        dsetvt = Nothing
        dsetrat = Nothing
        dsetrai = Nothing
        oRais = Nothing
        oRaisTrab = Nothing
        oEstCUs = Nothing
		VBLibrary.VB6Methods.DoEvents6()
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
	End Sub
	
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short
        Dim iRetorno, iRet, iResp As Short
        Dim dsetFil As ADODB.Recordset
        Dim SqlFil As String = ""
		Dim iI, J As Short
		Dim sTel, sEmp As String
        Dim sMSG As String = ""
        On Error GoTo vbalSQLError
        ' Fields are reset first so a failed lookup leaves no data from the previous branch. rua
        ' is later built from the TPLOGRAD text for the street type followed by the street name.
        rua = " "
        numero = 0
        complem = " "
        bairro = " "
        cep = 0
        cdmunic = 0
        cidade = " "
        estado = " "
		DDDTelefone = 0
		NroTelefone = 0
		
        sEmp = sCodEmp
		J = 0
		' sCodEmp is tried first. With unified processing checked, each miss moves to the next
		' company in tbEmpUnif and the loop queries again. With UBound 2, for example, the order
		' is sCodEmp, tbEmpUnif(1), tbEmpUnif(2), then the not-found message; element 0 is never
		' tried.
		Do 
300:        SqlFil = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sEmp, "'", "''") & "'"
304:        SqlFil = SqlFil & " AND filNroFilial = " & PNroFilial
            ' The recordset from the previous pass is closed before it is replaced.
            If Not dsetFil Is Nothing Then
                dsetFil.Close()
                dsetFil = Nothing
            End If
            dsetFil = CR77LibLogin.HSIS.BDConexao.Execute(SqlFil)
306:        If dsetFil.EOF Then
                If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
308:                iRet = CR77Lib.oErr.CR_Msg(378, MsgBoxStyle.Critical, "Crítica")
                    iRetorno = CShort(-1)
                    GoTo Sai
312:            Else
                    ' The body jumps out on its first pass, so the For only picks the next
                    ' company, and J keeps its value between passes. Once J is past the upper
                    ' bound the body does not run, and the message below is shown.
                    For J = J + 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
314:                    sEmp = tbEmpUnif(J)
316:                    GoTo Fim_J0
                    Next J
318:                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! RAIS - PesquisaFilial " & sEmp & "-" & CStr(PNroFilial), MsgBoxStyle.Critical, "Crítica")
                    iRetorno = CShort(-1)
                    GoTo Sai
                End If
320:        Else
400:            rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetFil.Fields("filCodTipoLogradouro").Value, 0)
402:            rua = rua & " " & dsetFil.Fields("filEndRua").Value
404:            numero = dsetFil.Fields("filEndNumero").Value
406:            complem = dsetFil.Fields("filEndComplem").Value
408:            bairro = dsetFil.Fields("filEndBairro").Value
410:            cep = dsetFil.Fields("filEndCEP").Value
412:            cdmunic = dsetFil.Fields("filCodMunIBGE").Value
413:            cidade = dsetFil.Fields("filEndCidade").Value
414:            estado = dsetFil.Fields("filEndEstado").Value
416:            sTel = Trim(dsetFil.Fields("filTelefone").Value)
426:            iI = InStr(sTel, "-")
428:            If iI = 0 Then
430:                sMSG = "RAIS Filial: " & CStr(PNroFilial)
431:                iRet = CR77Lib.oErr.CR_Msg(374, MsgBoxStyle.Critical, sMSG)
                    iRetorno = CShort(-1)
                    GoTo Sai
432:            ElseIf VBLibrary.VB6Methods.IsNumeric6(Mid(sTel, 1, iI - 1)) = False Then
433:                sMSG = "RAIS Filial: " & CStr(PNroFilial)
434:                iRet = CR77Lib.oErr.CR_Msg(374, MsgBoxStyle.Critical, sMSG)
                    iRetorno = CShort(-1)
                    GoTo Sai
435:            ElseIf VBLibrary.VB6Methods.IsNumeric6(Mid(sTel, iI + 1)) = False Then
436:                sMSG = "RAIS Filial: " & CStr(PNroFilial)
437:                iRet = CR77Lib.oErr.CR_Msg(374, MsgBoxStyle.Critical, sMSG)
                    iRetorno = CShort(-1)
                    GoTo Sai
440:            Else
442:                DDDTelefone = Mid(sTel, 1, iI - 1)
444:                NroTelefone = Mid(sTel, iI + 1)
                    ' filTelefone must be the DDD, a hyphen, then the number, with both parts
                    ' numeric. "11-34567890" gives DDDTelefone 11 and NroTelefone 34567890. A
                    ' missing hyphen or a non-numeric part gives message 374 and -1.
                    iRetorno = 0
                    GoTo Sai
                End If
            End If
240:        Exit Do
' Target of the For jump; it falls through to Loop, which queries again with the new sEmp.
Fim_J0:
        Loop 
280:
	Sai: 
		If Not dsetFil Is Nothing Then
282:        dsetFil.Close()
		End If
		dsetFil = Nothing
		SqlFil = ""
		fPesqFil = iRetorno
		Exit Function
vbalSQLError: 
        ' Uses the same 4/5/abort handling as the other functions, tagged with the branch number.
        iResp = CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "RAIS Filial: " & PNroFilial)
        Select Case iResp
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        iRetorno = CShort(-1)
		Resume Sai
	End Function
End Class
