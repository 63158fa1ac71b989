' Generates a code-table file from the company's rubricas of type P or D, and optionally rubrica
' 650. Each rubrica becomes one line of date, three-digit code and unaccented description, written
' to a file the user picks. The first and last 30 lines, plus a summary row, are mirrored into
' INSTRNRTAB. Except for destination 0, output moves to a new file every 20000 lines. The picklist
' handlers fill the provento and desconto codes and descriptions that rubrica 650 uses, and
' Form_Load and Form_Unload keep a shared counter of generation forms in step.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Friend Class fInNrArqMgTab
	Inherits VBLibrary.VB6Form
	'GRAVA ARQUIVO(S) EM DISKETE DE 3 1/2 (1.44Mb)

	Private oCmDialog As New VBLibrary.VB6CommonDialog
	
	Private vtTpFol() As Object
	Private Sql As String = ""
	''' <summary>
	''' Recordset used first for the count query and then for the main rubrica scan; released in
	''' Form_Unload.
	''' </summary>
	Private dset As ADODB.Recordset
	''' <summary>
	''' Sequence number of the current line across all files; it is not reset when the file changes,
	''' so it decides the A and B rows and the count in the final C row.
	''' </summary>
	Private vrNrSeq As Integer
	''' <summary>
	''' Lines written to the current file; compared with 20000 to trigger a file change and reset to
	''' 0 after each one.
	''' </summary>
	Private vrRegDisq As Integer
	''' <summary>
	''' File number from FreeFile6 for the open output file; wArqAberto in the generate routine
	''' records whether it is open.
	''' </summary>
	Private ArqMagto As Short
	
	'Controle do total de registros
	Private RegINTb As New TD_InNorTb(True)
	''' <summary>
	''' Date, code and description joined into one line, used both for the file and for the
	''' INSTRNRTAB inserts.
	''' </summary>
	Dim RegINTbx As String = ""
	
	'Guarda descrições de provento e desconto
	Private sProv As String = ""
	''' <summary>
	''' Set only from the picklist's second return value in PL1_Change, so a code typed by hand
	''' leaves the description empty or from an earlier pick.
	''' </summary>
	Private sDesc As String = ""
	
	
	''' <summary>
	''' Runs the whole generation, emulating GoSub with a stack: before jumping to Troca_Disco or
	''' Grava_Registro it pushes a return code (1 or 2), and Jump pops it to go back to LabelIF1 or
	''' LabelIF2. Errors go to Cria_Erro, which may return to the file dialog at Get_Driver or end
	''' at Fim_Geracao.
	''' </summary>
	Private Sub cmdGeraAMTab_Click() Handles cmdGeraAMTab.Click
		Dim stack As New Stack(Of Int32)
		Dim rst As Short
		Dim Letra As String = ""
		Dim sNomeArq As String = ""
		Dim wArqAberto As Short
		Dim Wperc As Single
		Dim LimitPorArq As Integer
		Dim wCancela As Short
		Dim ContArq As Short
		Dim Cont As Integer
		Dim wLinha As New VBLibrary.VB6FixedString(56)
		
		On Error GoTo Cria_Erro
		
		'Verifica Data Geração
		If Not VB6Methods.IsDate6(txeDtGeracao.Text) Then
			rst = CR77Lib.oErr.CR_Msg(22, vbInformation, "Crítica")
			txeDtGeracao.SetFocus()
			Exit Sub
		End If
		
		'Parâmetros de geração da rubrica 650
		If chkProcRub650.Value = 1 Then
			If Trim(txProv.Text) = "" Then
				rst = CR77Lib.oErr.CR_Msg(48, vbCritical, "Crítica")
				cmdPlst(0).SetFocus()
				Exit Sub
			End If
			If Trim(txDesc.Text) = "" Then
				rst = CR77Lib.oErr.CR_Msg(48, vbCritical, "Crítica")
				cmdPlst(1).SetFocus()
				Exit Sub
			End If
		End If
		
		
' Re-entered from the error handler when the first file cannot be created, so another path can be
' picked.
Get_Driver: 
		
		wArqAberto = 0
		
		With oCmDialog
			.DialogTitle = "Salva arquivo Tabelas de Códigos como"
			.Filter = "TABCODIG"
			.FileName = "TABCODIG"
			.InitDir = ""
			' Cancel in the dialog raises error 32755, which Cria_Erro handles by leaving the
			' routine.
			.CancelError = True
			.Action = 2
			VB6Methods.DoEvents6()
			Me.Refresh()
			
			sNomeArq = .FileName
			' The first character of the path is taken as the drive letter: destinations 0 and 1
			' may not be on drive A or B, and destination 2 must be.
			Letra = VB.Left(sNomeArq, 1)
			
			If opMgDest(0).Value = True Or opMgDest(1).Value = True Then
				If Letra = "A" Or Letra = "B" Then
					rst = CR77Lib.oErr.CR_Msg(279, vbInformation, "Crítica")
					Exit Sub
				End If
			End If
			
			If opMgDest(2).Value = True Then
				If Letra <> "A" And Letra <> "B" Then
					rst = CR77Lib.oErr.CR_Msg(279, vbInformation, "Crítica")
					Exit Sub
				End If
			End If
			
		End With 
		
		If sNomeArq = "" Then Exit Sub
		
		'Acrescenta extensão ".001" ao nome do arquivo
		If opMgDest(1).Value = True Then sNomeArq = sNomeArq & ".001"
		
		ContArq = 1
		ArqMagto = VB6FileMethods.FreeFile6(0)
		' Opened with record length 56, the width of wLinha.
		VB6FileMethods.FileOpen6(ArqMagto, sNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 56)
		wArqAberto = -1
		
		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
		
		' Removes earlier INSTRNRTAB rows for the company, so only this run's A, B and C rows
		' remain.
		Sql = "DELETE FROM INSTRNRTAB WHERE intCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
		CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
		'Select count rubricas
        Dim qtdRubricas As Integer = 0
		Sql = "SELECT count(*) AS C FROM RUBRICA WHERE rubCodEmpresa = '" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
		If chkProcRub650.Value = 1 Then
			Sql = Sql & " AND (rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
		Else
			Sql = Sql & " AND (rubTipo = 'P' OR rubTipo = 'D')"
		End If
		dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
        qtdRubricas += dset.Fields("c").Value

		vrNrSeq = 0
		vrRegDisq = 0
		wCancela = 0
		
		' An empty list counts as 1, so the percentage step below never divides by zero.
		If qtdRubricas = 0 Then qtdRubricas = 1
		' Each written line advances the progress bar by this share; for example, 200 rubricas
		' give 0.5 per line.
		Wperc = 100 / qtdRubricas
		Cont = 0
		
		rst = CR77LibView.CR_fSetProgresso("Instr. Normativa SRF 086/2001...", 2, "Inicializando... ", "", 0)
        If qtdRubricas < 30 Then
            LimitPorArq = 0
        Else

            LimitPorArq = qtdRubricas - 30
        End If

        Sql = "SELECT * FROM RUBRICA WHERE rubCodEmpresa = '" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
		If chkProcRub650.Value = 1 Then
			Sql = Sql & " AND (rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
		Else
			Sql = Sql & " AND (rubTipo = 'P' OR rubTipo = 'D')"
		End If
		' Same filter as the count query, so the progress total matches the scan.
		dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
		
		While Not dset.EOF
			
' Re-entered for rubrica 650 to write its second line without moving the recordset.
Proc_Rubrica: 
			
			'Grava dados
			vrNrSeq = vrNrSeq + 1
			
			'Atualiza data
			RegINTb.InNorTbDtAtualiz.Value = VB6Methods.Format6(DateAndTime.Day(CDate(txeDtGeracao.Text)), "0#", 0, 0) & VB6Methods.Format6(DateAndTime.Month(CDate(txeDtGeracao.Text)), "0#", 0, 0) & VB6Methods.Format6(DateAndTime.Year(CDate(txeDtGeracao.Text)), "0#", 0, 0)
			
			' If the buffer does not yet hold the desconto code, 650 gets that code with sDesc; on
			' re-entry it holds it, so 650 gets the provento code with sProv.
			If dset.Fields("rubCodigoRubrica").Value = 650 Then
				If RegINTb.InNorTbCodigo.Value = VB6Methods.Format6(txDesc.Text, "000", 0, 0) Then
					RegINTb.InNorTbCodigo.Value = VB6Methods.Format6(txProv.Text, "000", 0, 0)
					RegINTb.InNorTbDescr.Value = CR77Lib.oLib.CR_fEliminaAcentos(sProv, True)
				Else
					RegINTb.InNorTbCodigo.Value = VB6Methods.Format6(txDesc.Text, "000", 0, 0)
					RegINTb.InNorTbDescr.Value = CR77Lib.oLib.CR_fEliminaAcentos(sDesc, True)
				End If
			Else
				RegINTb.InNorTbCodigo.Value = VB6Methods.Format6(dset.Fields("rubCodigoRubrica").Value, "000", 0, 0)
				RegINTb.InNorTbDescr.Value = CR77Lib.oLib.CR_fEliminaAcentos("" & dset.Fields("rubDenominacao").Value, True)
			End If
			RegINTbx = RegINTb.InNorTbDtAtualiz.Value & RegINTb.InNorTbCodigo.Value & RegINTb.InNorTbDescr.Value
			
			' Destination 0 writes a single file; the others start a new file once the current one
			' holds 20000 lines.
			If Not opMgDest(0).Value Then
				If vrRegDisq = 20000 Then
					stack.Push(1)
					GoTo Troca_Disco
					
LabelIF1: 
					
					' Cancel at the diskette prompt ends the run; Troca_Disco has already closed
					' the file.
					If wCancela = -1 Then GoTo Saida_Prinj
				End If
			End If
			
			stack.Push(2)
			GoTo Grava_Registro
			
LabelIF2: 
			
			' After the first 650 pass the code equals the desconto code, so control goes back for
			' the provento line; after the second pass it does not, and the scan moves on.
			If dset.Fields("rubCodigoRubrica").Value = 650 And Trim(RegINTb.InNorTbCodigo.Value) = Trim(VB6Methods.Format6(txDesc.Text, "000", 0, 0)) Then GoTo Proc_Rubrica
			dset.MoveNext()
			
		End While
		
		' The summary C row stores the total line count and the number of files written.
		Sql = "INSERT INTO INSTRNRTAB (intCodEmpresa,intTipo,intNroReg,intTexto) VALUES ("
		Sql = Sql & "'" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "','C'," & vrNrSeq & ",'" & ContArq & "')"
		CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
Fim_Geracao: 
		
		If wArqAberto = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
		
Saida_Prinj: 
		
		CR77Lib.CR_sResetProgresso()
		' wArqAberto = -1 means a file is open. Only then is it closed.
		Me.Refresh()
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

Cria_Erro:

        If Err.Number = 32755 Then 'Cancelar
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        ' After a file change, a drive-not-ready or missing-path error ends the run and keeps what
        ' was written.
        If ContArq > 1 Then
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Instr. Nomativa SRF 086/2001")
                Resume Fim_Geracao
            ElseIf Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Instr. Nomativa SRF 086/2001")
                Resume Fim_Geracao
            End If
        Else
            ' On the first file, the message is shown and control returns to the file dialog.
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Instr. Nomativa SRF 086/2001")
                If wArqAberto = -1 Then VB6FileMethods.FileClose6(ArqMagto)
                Resume Get_Driver
            End If
            If Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Instr. Nomativa SRF 086/2001")
                Resume Get_Driver
            End If
        End If

        ' The value returned by CR_TrataErros picks the resume: 4 retries the failing statement, 5
        ' continues with the next one, and any other value ends through Fim_Geracao.
        rst = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Instr. Nomativa SRF 086/2001")
		Select Case rst
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		Resume Fim_Geracao
		Resume 
		
' Closes the current file, asks for a new diskette only for destination 2, then opens the next
' file; Cancel sets wCancela so LabelIF1 ends the run.
Troca_Disco: 
		
		If wArqAberto = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
		
        If opMgDest(2).Value = True Then
            rst = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
            If rst = MsgBoxResult.Cancel Then
                wCancela = -1
                GoTo Jump
            Else
                wCancela = 0
            End If
        Else
            wCancela = 0
        End If

        ContArq = ContArq + 1

        wArqAberto = 0

        ' For destination 1, the three-digit extension is replaced with the file count; for
        ' example, TABCODIG.001 becomes TABCODIG.002.
        If opMgDest(1).Value = True Then
            sNomeArq = Mid(sNomeArq, 1, VB6Methods.Len6(sNomeArq) - 3)
            sNomeArq = sNomeArq & VB6Methods.Format6(ContArq, "000", 0, 0)
        End If

        ArqMagto = VB6FileMethods.FreeFile6(0)
        VB6FileMethods.FileOpen6(ArqMagto, sNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 72)
        wArqAberto = -1
        vrRegDisq = 0
        ' Returns through the stack to LabelIF1, which checks wCancela.
        GoTo Jump

Grava_Registro:
        'Cria primeiro registro
        Sql = "INSERT INTO INSTRNRTAB (intCodEmpresa,intTipo,intNroReg,intTexto) VALUES ("
        If vrNrSeq <= 30 Then
            Sql = Sql & "'" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "','A'," & vrNrSeq & ",'" & Replace(RegINTbx, "'", "''") & "')"
            CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        End If

        'Cria o último registro
        If vrNrSeq > LimitPorArq Then
            Sql = "INSERT INTO INSTRNRTAB (intCodEmpresa,intTipo,intNroReg,intTexto) VALUES ("
            Sql = Sql & "'" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "','B'," & vrNrSeq & ",'" & Replace(RegINTbx, "'", "''") & "')"
            CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        End If

        'Arq. Magnético
        wLinha.Value = RegINTbx
        ' wLinha is fixed at 56 characters, so the line is printed at that width.
        VB6FileMethods.FilePrintLine6(ArqMagto, wLinha.Value)
        vrRegDisq = vrRegDisq + 1

        'Actualiza progresso da Barra de Progresso
        Cont = Cont + 1
        rst = CR77LibView.CR_fSetProgresso("Instr. Normativa SRF 086/2001...", 1, "Processando...", "", Cont * Wperc)

' Return point of the emulated GoSub: pops the code its caller pushed; an empty stack raises error
' 3, which goes to Cria_Erro.
Jump:
        If stack.Count = 0 Then
            Err.Raise(3)
        End If
        Dim nxt As Int32 = stack.Pop()
        Select Case nxt
            Case 1
                GoTo LabelIF1
            Case 2
                GoTo LabelIF2
        End Select
    End Sub

	Private Sub cmdOK_Click()
		VB6Methods.Unload6(Me)
	End Sub
	
	''' <summary>
	''' Opens the PL1 picklist of rubricas whose rubHabilitada is 0 or null. Index 0 picks the
	''' provento and 1 the desconto, and PL1_Change receives the same index. The hourglass set here
	''' is restored in PL1_Change or PL1_TrapError.
	''' </summary>
	Private Sub cmdPlst_Click(ByRef Index As Short)
		'Picklist de Rubricas
		Dim WSql As String = ""
		
		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
		
		PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
		PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
		PL1.Tipo = CRPLst80.crEnumTipoPickList.plForcaSQL
		PL1.Indice = Index
		
		Select Case Index
			Case 0, 1
				PL1.Titulo = "Rubricas"
				PL1.Campo1 = "rubCodigoRubrica"
				PL1.Campo2 = "rubDenominacao"
				
				WSql = "RUBRICA WHERE rubCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
				WSql = WSql & " AND (rubHabilitada=0 or rubHabilitada is Null)"
				PL1.Sql = WSql
				
				PL1.SqlOrdCod = "ORDER BY rubCodigoRubrica ASC"
				PL1.SqlOrdAlfa = "ORDER BY rubDenominacao ASC"
				
		End Select
		
		PL1.Ativa()
	End Sub
	
	''' <summary>
	''' Only the SAI key is handled; it closes the form.
	''' </summary>
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
		On Error GoTo Cria_Erro
		
		Select Case button.Key
			Case "SAI"
				VB6Methods.Unload6(Me)
		End Select
		Exit Sub
		
Cria_Erro: 
        Dim rst As Short
        rst = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub
	
	''' <summary>
	''' I_ProcGeracaoAtivo is incremented here and decremented in Form_Unload, so the two must stay
	''' paired.
	''' </summary>
	Private Sub Form_Load() Handles MyBase.Load
        CR77Lib.setaHelpContextID(Me)
        Me.Icon = CR77LibView.FMDI.Icon
		Me.Top = 45
		Me.Left = 2000
		
		CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
		CRTBAR1.CR_SetBarra("0000000")
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1
	End Sub
	
	Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
		
		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
		' Errors from here on are skipped, so the counter decrement at the end runs even if
		' ChDrive fails.
		On Error Resume Next
		' Sets the current drive back to the session's drive setting.
		ChDrive(CR77LibLogin.HSIS.Drive)
		dset = Nothing
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
    End Sub

    ''' <summary>
    ''' A false Status leaves the fields unchanged; otherwise the code goes to the text box and the
    ''' description to sProv or sDesc for the rubrica 650 lines.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

        If Status Then
            Select Case Indice
                Case 0
                    txProv.Text = PL1.Retorno1
                    sProv = PL1.Retorno2
                Case 1
                    txDesc.Text = PL1.Retorno1
                    sDesc = PL1.Retorno2
            End Select
        End If
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    ''' <summary>
    ''' The mask is set on focus; cmdGeraAMTab_Click still checks the text with IsDate6 before
    ''' generating.
    ''' </summary>
    Private Sub txeDtGeracao_GotFocus() Handles txeDtGeracao.GotFocus
        txeDtGeracao.Mask = "##/##/####"
    End Sub
End Class
