' Builds a fixed-width payroll text file from the financial-sheet tables, one 51-character line
' per payroll entry. cmdGeraAMFol_Click does the whole run: it checks the dates and the selected
' payroll types, opens the output file, and builds a header query from competency months, types,
' branch and date. For each header row it queries the detail rows and formats each one into
' RegINFl. It writes each line to the file and mirrors the first and last 30 lines plus a totals
' row into INSTRNRFOL. sCarregaTpFol must run at load, because it sizes vtTpFol before generation
' fills it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = VBLibrary
Partial Friend Class fInNrArqMgFol
	Inherits VB6.VB6Form
	'=========================================================================
	'   FUNCIONALIDADE: Gerar Arquivo Magnetico conforme IN SRF 086/01
	'
	Private oCmDialog As New VB6.VB6CommonDialog ' Dialogo para salvar arquivo.
	Private Sql As String = ""
    Private Sqln As String = ""
	Private dset As ADODB.Recordset
	Private dsethd As ADODB.Recordset
	''' <summary>
	''' Running record number for the whole run, counted across every file. It numbers the
	''' INSTRNRFOL rows and ends up as the total in the 'C' row.
	''' </summary>
	Private vrNrSeq As Integer
	''' <summary>
	''' Lines written to the current file. It is reset when a new file is opened and compared with
	''' 25000 to decide when to split the output.
	''' </summary>
	Private vrRegDisq As Integer
    Private ArqMagto As Short
	''' <summary>
	''' Sized by sCarregaTpFol to one slot per list entry, from index 1 to the list count.
	''' Generation fills it with the four-digit codes of the selected types; index 0 is not used.
	''' </summary>
	Private vtTpFol() As Object ' tabela tipos de folha
	
	''' <summary>
	''' Holds the separate fields of one output line, and RegINFlx holds them joined in file order.
	''' </summary>
	Private RegINFl As New TD_InNorFl(True)
	Private RegINFlx As String = ""
	
	''' <summary>
	''' This handler and chkProcRub650_Click apply the same rule, whichever box changed. The
	''' Provento/Desconto frame is enabled only when auxiliary rubrics are excluded and rubric 650
	''' processing is on. Otherwise both codes are cleared, so generation never uses stale codes.
	''' </summary>
	Private Sub chkInclAux_Click() Handles chkInclAux.Click
		If chkInclAux.Value = 1 Then
			txProv.Text = ""
			txDesc.Text = ""
			frRub650.Enabled = False
		Else
			If chkProcRub650.Value = 0 Then
				txProv.Text = ""
				txDesc.Text = ""
				frRub650.Enabled = False
			Else
				frRub650.Enabled = True
			End If
		End If
	End Sub
	
	Private Sub chkProcRub650_Click() Handles chkProcRub650.Click
		If chkProcRub650.Value = 0 Then
			txProv.Text = ""
			txDesc.Text = ""
			frRub650.Enabled = False
		Else
			If chkInclAux.Value = 1 Then
				txProv.Text = ""
				txDesc.Text = ""
				frRub650.Enabled = False
			Else
				frRub650.Enabled = True
			End If
		End If
	End Sub
	
	Private Sub cmdDesmTodos_Click() Handles cmdDesmTodos.Click
        Dim i As Short
		
		For i = 0 To lstTpFol.ListCount - 1
			lstTpFol.Selected(i) = False
		Next 
	End Sub
	
	''' <summary>
	''' Control moves through GoTo labels: TestaCabecalho, ProcessaCabecalho, TestaDetalhe,
	''' ProcessaDetalhe, GravaDetalhe, GravaRegistro, ProximoDetalhe, and back again. TrocaDisco is
	''' reached mid-record and returns through the pilhaRetorno marker.
	''' </summary>
	Private Sub cmdGeraAMFol_Click() Handles cmdGeraAMFol.Click
		Dim vpMinSeqB As Integer
		Dim vtRubGrupo() As Short
		Dim vpTpFolha As Short
		Dim vpCodPessoa As Integer
		Dim pilhaRetorno As New Stack(Of Integer)
		Dim vpRetorno As Short
		Dim idx As Short
		Dim vpQtdFolhas As Short
		Dim vpAux As String = ""
		Dim vpTodasFolhas As Short
		Dim vpArquivo As String = ""
		Dim vpArqAberto As Short
		Dim vpTotReg As Integer
		Dim vpFator As Single
		Dim vpCancela As Short
		Dim vpNrDisco As Short
		Dim vpContador As Integer
		Dim vtIncid() As String
		Dim vpLinha As New VB6.VB6FixedString(51)
		Dim vpTpFolhaAnt As String = ""
		
		On Error GoTo TrataErro
		
		Dim vpMesPagtoAnt As Short
		Dim vpMesPagto As Short
		Dim vpValor425 As Double
		Dim vpValor650 As Double
		Dim vp650Prov As Boolean
		Dim vpDifSeq As Integer
		Dim vpAno As Short
		Dim vpMes As Short
		Dim vpCompetIni As Integer
		Dim vpCompetFin As Integer
		Dim vpCompet As Integer
		
		If Not VB6.VB6Methods.IsDate6(txeDataInicio.Text) Then
			vpRetorno = CR77Lib.oErr.CR_Msg(22, vbInformation, "Crítica")
			txeDataInicio.SetFocus()
			Exit Sub
		End If
		If Not VB6.VB6Methods.IsDate6(txeDataFinal.Text) Then
			vpRetorno = CR77Lib.oErr.CR_Msg(22, vbInformation, "Crítica")
			txeDataFinal.SetFocus()
			Exit Sub
		End If
		If VB6.VB6VariantMethods.DateDiff6("d", txeDataInicio.Text, txeDataFinal.Text) < 0 Then
			vpRetorno = CR77Lib.oErr.CR_Msg(238, vbCritical, "Crítica")
			txeDataInicio.SetFocus()
			Exit Sub
		End If
		
		vpQtdFolhas = 0
		For idx = 0 To lstTpFol.ListCount - 1
			If lstTpFol.Selected(idx) Then
				vpAux = lstTpFol.List(idx)
				' List entries look like "12.03 - name", as built by sCarregaTpFol. Taking the
				' first two characters and characters 4–5 drops the dot, giving "1203", which is
				' compared with fihTipoFolhaSecund.
				vpAux = VB.Left(vpAux, 2) & Mid(vpAux, 4, 2)
				vpQtdFolhas += 1
				vtTpFol(vpQtdFolhas) = vpAux
			End If
		Next
		
		If vpQtdFolhas = 0 Then
			vpRetorno = CR77Lib.oErr.CR_Msg(267, vbCritical, "Crítica")
			Exit Sub
		End If
		
		' When every type is selected, vpTodasFolhas stays 0 and no type filter is added to the
		' header query.
		If vpQtdFolhas = lstTpFol.ListCount Then
			vpTodasFolhas = 0
		Else
			vpTodasFolhas = -1
		End If
		
		' Both rubric codes are required only for rubric 650 processing without auxiliary rubrics,
		' because only that case writes 650 under them.
		If chkInclAux.Value = 0 Then
			If chkProcRub650.Value = 1 Then
				If Trim(txProv.Text) = "" Then
					vpRetorno = CR77Lib.oErr.CR_Msg(48, vbCritical, "Crítica")
					cmdPlst(0).SetFocus()
					Exit Sub
				End If
				If Trim(txDesc.Text) = "" Then
					vpRetorno = CR77Lib.oErr.CR_Msg(48, vbCritical, "Crítica")
					cmdPlst(1).SetFocus()
					Exit Sub
				End If
			End If
		End If
		
' Errors 71 and 76 on the first file resume here, so the user can pick another location.
SelecionaArquivo:
		vpArqAberto = 0
		oCmDialog.DialogTitle = "Salva arquivo Folha Pagamento como"
		oCmDialog.FileName = "FOLPAGTO"
		oCmDialog.InitDir = ""
		' With CancelError set, cancelling the dialog raises error 32755, which TrataErro handles
		' by leaving quietly. Action 2 shows the Save dialog.
		oCmDialog.CancelError = True
		oCmDialog.Action = 2
		VB6.VB6Methods.DoEvents6()
		Me.Refresh()
		vpArquivo = oCmDialog.FileName
		vpAux = VB.Left(vpArquivo, 1)
		
		' The first character of the returned path is tested. Destinations 0 and 1 reject paths
		' starting with A or B, while destination 2 requires one of them.
		If opMgDest(0).Value Or opMgDest(1).Value Then
			If vpAux = "A" Or vpAux = "B" Then
				vpRetorno = CR77Lib.oErr.CR_Msg(279, vbInformation, "Crítica")
				Exit Sub
			End If
		End If
		If opMgDest(2).Value Then
			If vpAux <> "A" And vpAux <> "B" Then
				vpRetorno = CR77Lib.oErr.CR_Msg(279, vbInformation, "Crítica")
				Exit Sub
			End If
		End If
		If vpArquivo = "" Then
			Exit Sub
		End If
		
		' Destination 1 numbers its files by extension. TrocaDisco later replaces the last three
		' characters, so FOLPAGTO.001 becomes FOLPAGTO.002.
		If opMgDest(1).Value Then
			vpArquivo &= ".001"
		End If
		vpNrDisco = 1
		ArqMagto = VB6.VB6FileMethods.FreeFile6()
		' The record length 51 matches the fixed string vpLinha.
		VB6.VB6FileMethods.FileOpen6(ArqMagto, vpArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 51)
		vpArqAberto = -1
		
		MousePointer = VB6.VBRUN.MousePointerConstants.vbHourglass
		
		' Clears this company's earlier rows, so the A, B and C rows describe only this run.
		Sql = "DELETE FROM INSTRNRFOL WHERE infCodEmpresa = '" & CR77LibLogin.HSIS.CodEmpresa & "'"
		CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
		' Collects the rubric codes of group 5, subgroup 1, into vtRubGrupo starting at index 1.
		' An upper bound of 0 means none were found.
		Sql = "SELECT * FROM GRUPAMENTO_RUBRICA"
		Sql &= " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "'"
		Sql &= " AND grrCodGrupo = 5 AND grrCodSubGrupo = 1"
		dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
		idx = 0
		ReDim vtRubGrupo(0)
		Do While Not dset.EOF
			idx += 1
			ReDim Preserve vtRubGrupo(idx)
			vtRubGrupo(idx) = dset.Fields("grrCodigoRubrica").Value
			dset.MoveNext()
			VB6.VB6Methods.DoEvents6()
		Loop
		
		' Finds the incidence rubrics of those base rubrics. With no group codes, "AND 1 = 0"
		' makes the query return nothing. Each incidence code is marked "S" in vtIncid, whose
		' indexes run from 0 to 5000.
		Sql = "SELECT * FROM BASE"
		Sql &= " WHERE basCodEmpresa='" & CR77Lib.P_EmpRubrica & "'"
		For idx = 1 To VB6.VB6ArrayMethods.UBound6(vtRubGrupo, 1)
			If idx = 1 Then
				Sql &= " AND (basCodigoRubricaBase = " & vtRubGrupo(idx)
			Else
				Sql &= " OR basCodigoRubricaBase = " & vtRubGrupo(idx)
			End If
		Next
		If VB6.VB6ArrayMethods.UBound6(vtRubGrupo, 1) > 0 Then
			Sql &= ")"
		Else
			Sql &= " AND 1 = 0"
		End If
		dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
		ReDim vtIncid(5000)
		Do While Not dset.EOF
			idx += 1
			vtIncid(dset.Fields("basCodigoRubricaIncid").Value) = "S"
			dset.MoveNext()
			VB6.VB6Methods.DoEvents6()
		Loop
		
		' Competencies are yyyymm integers. With opCrIdent(1), the range is widened two months on
		' each side: a start of 15/02/2002 gives 200112, and an end of 20/11/2002 gives 200301.
		vpAno = Year(CDate(txeDataInicio.Text))
		vpMes = Month(CDate(txeDataInicio.Text))
		If opCrIdent(1).Value Then
			vpMes -= 1
			If vpMes = 0 Then
				vpMes = 12
				vpAno -= 1
			End If
			vpMes -= 1
			If vpMes = 0 Then
				vpMes = 12
				vpAno -= 1
			End If
		End If
		' Format "0#" pads the month, so 2001 and 3 become 200103.
		vpCompetIni = CInt(vpAno & VB6.VB6Methods.Format6(vpMes, "0#"))
		
		vpAno = Year(CDate(txeDataFinal.Text))
		vpMes = Month(CDate(txeDataFinal.Text))
		If opCrIdent(1).Value Then
			vpMes += 1
			If vpMes = 13 Then
				vpMes = 1
				vpAno += 1
			End If
			vpMes += 1
			If vpMes = 13 Then
				vpMes = 1
				vpAno += 1
			End If
		End If
		vpCompetFin = CInt(vpAno & VB6.VB6Methods.Format6(vpMes, "0#"))
		
		Sqln = " FROM FICHAFINANC_HEADER"
		Sqln &= " WHERE fihCodEmpresa = '" & CR77LibLogin.HSIS.CodEmpresa & "'"
		
		' Recomputes the start month, because the end calculation overwrote vpAno and vpMes. The
		' loop below needs them in step with vpCompet.
		vpAno = Year(CDate(txeDataInicio.Text))
		vpMes = Month(CDate(txeDataInicio.Text))
		If opCrIdent(1).Value Then
			vpMes -= 1
			If vpMes = 0 Then
				vpMes = 12
				vpAno -= 1
			End If
			vpMes -= 1
			If vpMes = 0 Then
				vpMes = 12
				vpAno -= 1
			End If
		End If
		
		vpCompet = vpCompetIni
		Do While vpCompet <= vpCompetFin
			If vpCompet = vpCompetIni Then
				Sqln &= " AND (fihDataCompet = " & vpCompet
			Else
				Sqln &= " OR  fihDataCompet = " & vpCompet
			End If
			vpMes += 1
			If vpMes = 13 Then
				vpMes = 1
				vpAno += 1
			End If
			vpCompet = CInt(vpAno & VB6.VB6Methods.Format6(vpMes, "0#"))
		Loop
		Sqln &= ")"
		
		If vpTodasFolhas = -1 Then
			For idx = 1 To vpQtdFolhas
				If idx = 1 Then
					Sqln &= " AND (fihTipoFolhaSecund = '" & vtTpFol(idx) & "'"
				Else
					Sqln &= " OR fihTipoFolhaSecund = '" & vtTpFol(idx) & "'"
				End If
			Next
			If vpQtdFolhas > 0 Then
				Sqln &= ")"
			End If
		End If
		
		If opAbrang(1).Value Then
			Sqln &= " AND fihNroFilial = " & cbFilial.Text
		End If
		
		' By competency, vigency dates are filtered only when opEnqFol(0) is chosen. Otherwise the
		' payment date must fall inside the exact dates typed, while the competency months stay
		' widened.
		If opCrIdent(0).Value Then
			If opEnqFol(0).Value Then
				Sqln &= " AND  fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(txeDataInicio.Text, CR77LibLogin.HSIS.BDClasse)
				Sqln &= " AND " & CR77Lib.oLib.CR_FormatData(txeDataFinal.Text, CR77LibLogin.HSIS.BDClasse)
			End If
		Else
			Sqln &= " AND  fihDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(txeDataInicio.Text, CR77LibLogin.HSIS.BDClasse)
			Sqln &= " AND " & CR77Lib.oLib.CR_FormatData(txeDataFinal.Text, CR77LibLogin.HSIS.BDClasse)
		End If
		
		' The header count drives the progress bar. With 400 headers, vpFator is 0.25, so header
		' 200 shows 50. A count of 0 shows a message and only closes the file.
		Sql = "SELECT Count(*) AS C" & Sqln
		dsethd = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
		vpTotReg = 0
		If Not dsethd.EOF Then
			' Prefixing "0" turns a null into "0" before the integer conversion.
			vpTotReg = 0 & dsethd.Fields("c").Value
		End If
		If vpTotReg = 0 Then
			vpRetorno = CR77Lib.oErr.CR_Msg(289, vbCritical, "Crítica")
			GoTo FechaArquivo
		End If
		vpFator = 100 / vpTotReg
		vpContador = 0
		
		Sql = "SELECT  FICHAFINANC_HEADER.* "
		Sql &= Sqln
		' Ordering by person and then payment date lets the detail step reset its per-month values
		' when the person or month changes.
		Sql &= " ORDER BY fihCodPessoa ASC, fihDataPagto ASC"
		dsethd = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
		
		vpRetorno = CR77LibView.CR_fSetProgresso("Instr. Normativa SRF 086/2001...", 2, "Inicializando... ", "", 0)
		
		vrNrSeq = 0
		vrRegDisq = 0
		vpCancela = 0
		vpTpFolhaAnt = ""
		vpMesPagtoAnt = Month(CDate(dsethd.Fields("fihDataPagto").Value))
		vpValor425 = 0
		vpValor650 = 0
		GoTo TestaCabecalho
		
ProcessaCabecalho:
		' Joins header to detail on all six key columns and restricts the query to the current
		' header row.
		Sqln = " FROM FICHAFINANC_HEADER, FICHAFINANC_DETALHE, RUBRICA"
		Sqln &= " WHERE "
		Sqln &= " fihCodPessoa = finCodPessoa"
		Sqln &= " AND fihDataCompet = finDataCompet"
		Sqln &= " AND fihTipoFolha = finTipoFolha"
		Sqln &= " AND fihTipoFolhaSecund = finTipoFolhaSecund"
		Sqln &= " AND fihDtInicVigencia = finDtInicVigencia"
		Sqln &= " AND fihCaracFolha = finCaracFolha"
		Sqln &= " AND fihCodPessoa = " & dsethd.Fields("fihCodPessoa").Value
		Sqln &= " AND fihDataCompet = " & dsethd.Fields("fihDataCompet").Value
		Sqln &= " AND fihTipoFolha = '" & dsethd.Fields("fihTipoFolha").Value & "'"
		Sqln &= " AND fihTipoFolhaSecund = '" & dsethd.Fields("fihTipoFolhaSecund").Value & "'"
		Sqln &= " AND fihDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dsethd.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
		Sqln &= " AND fihCaracFolha = " & dsethd.Fields("fihCaracFolha").Value
		Sqln &= " AND finCodigoRubrica = rubCodigoRubrica"
		' No auxiliary with 650 gives P, D and 650. No auxiliary without 650 gives P and D.
		' Auxiliary with 650 gives A, P, D and 650. Auxiliary without 650 gives A, P and D and
		' excludes 650.
		If chkInclAux.Value = 0 Then
			If chkProcRub650.Value = 1 Then
				Sqln &= " AND (rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
			Else
				Sqln &= " AND (rubTipo = 'P' OR rubTipo = 'D')"
			End If
		ElseIf chkProcRub650.Value = 1 Then
			Sqln &= " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
		Else
			Sqln &= " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D')"
			Sqln &= " AND rubCodigoRubrica <> 650"
		End If
		
		Sql = "SELECT  FICHAFINANC_HEADER.*, FICHAFINANC_DETALHE.*, RUBRICA.rubTipo"
		Sql &= Sqln
		Sql &= " ORDER BY finCodigoRubrica ASC"
		dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
		If Not dset.EOF Then
			' vpCodPessoa starts at 0. A new person sets vpMesPagtoAnt to 0, so the first detail
			' resets the 425 and 650 values.
			If dset.Fields("fihCodPessoa").Value <> vpCodPessoa Then
				vpMesPagtoAnt = 0
				vpCodPessoa = CInt(dset.Fields("fihCodPessoa").Value)
			End If
		Else
			vpRetorno = 0
		End If
		GoTo TestaDetalhe
		
ProcessaDetalhe:
		' Values 425 and 650 are kept per payment month. Details are ordered by rubric code, so
		' 425 is read before 650 within a header.
		vpMesPagto = Month(CDate(dset.Fields("fihDataPagto").Value))
		If vpMesPagto <> vpMesPagtoAnt Then
			vpValor425 = 0
			vpValor650 = 0
			vpMesPagtoAnt = Month(CDate(dset.Fields("fihDataPagto").Value))
		End If
		If dset.Fields("finCodigoRubrica").Value = 425 Then
			vpValor425 = CR77Lib.oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
		End If
		' Rubric 650 is written net of 425: 1500.00 minus 300.00 gives 1200.00. A negative result
		' becomes 0, and a 650 of 0 is not written at all.
		If dset.Fields("finCodigoRubrica").Value = 650 Then
			vp650Prov = False
			vpValor650 = CR77Lib.oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
			If vpValor425 <> 0 Then
				vpValor650 = VB6.VB6Methods.Format6(vpValor650 - vpValor425, "#,##0.00")
			End If
			If vpValor650 < 0 Then
				vpValor650 = 0
			End If
			If vpValor650 = 0 Then
				GoTo ProximoDetalhe
			End If
		End If
		
GravaDetalhe:
		' Counts every line written, including the second pass for 650.
		vrNrSeq += 1
		' The type lookup runs only when fihTipoFolhaSecund changes. The result maps 1 to "1", 2
		' to "3", 5 to "2", and anything else to "4".
		If dset.Fields("fihTipoFolhaSecund").Value <> vpTpFolhaAnt Then
			vpTpFolha = CR77Lib.oModObj.CR_fGetTipoFolha(CR77Lib.P_EmpTpFolha, dset.Fields("fihTipoFolhaSecund").Value)
			vpTpFolhaAnt = dset.Fields("fihTipoFolhaSecund").Value
		End If
		If vpTpFolha = 1 Then
			RegINFl.InNorFlTpFol.Value = "1"
		ElseIf vpTpFolha = 2 Then
			RegINFl.InNorFlTpFol.Value = "3"
		ElseIf vpTpFolha = 5 Then
			RegINFl.InNorFlTpFol.Value = "2"
		Else
			RegINFl.InNorFlTpFol.Value = "4"
		End If
		If opRegEmp(0).Value Then
			RegINFl.InNorFlCodPessoa.Value = dset.Fields("fihCodPessoa").Value
		Else
			RegINFl.InNorFlCodPessoa.Value = dset.Fields("fihNroMatrExterno").Value
		End If
		' Dates are written as ddmmyyyy, so 05/03/2002 becomes "05032002".
		RegINFl.InNorFlDtCompet.Value = VB6.VB6Methods.Format6(Day(CDate(dset.Fields("fihDtInicVigencia").Value)), "0#") & VB6.VB6Methods.Format6(Month(CDate(dset.Fields("fihDtInicVigencia").Value)), "0#") & VB6.VB6Methods.Format6(Year(CDate(dset.Fields("fihDtInicVigencia").Value)), "0#")
		RegINFl.InNorFlDtPagto.Value = VB6.VB6Methods.Format6(Day(CDate(dset.Fields("fihDataPagto").Value)), "0#") & VB6.VB6Methods.Format6(Month(CDate(dset.Fields("fihDataPagto").Value)), "0#") & VB6.VB6Methods.Format6(Year(CDate(dset.Fields("fihDataPagto").Value)), "0#")
		If dset.Fields("finCodigoRubrica").Value = 650 Then
			' The amount is formatted with 15 integer and 2 decimal digits, and the separator is
			' dropped. 1200.5 gives "000000000001200" followed by "50".
			RegINFl.InNorFlValor.Value = VB.Left(VB6.VB6Methods.Format6(vpValor650, "000000000000000.00"), 15) & VB.Right(VB6.VB6Methods.Format6(vpValor650, "000000000000000.00"), 2)
			If chkInclAux.Value = 0 Then
				' For rubric 650 without auxiliary rubrics, the first pass writes the value as
				' "D" under the Desconto code. The jump back after writing then makes a second
				' pass, which writes the same value as "P" under the Provento code.
				If vp650Prov Then
					RegINFl.InNorFlTpRubr.Value = "P"
					RegINFl.InNorFlCodRubr.Value = VB6.VB6Methods.Format6(txProv.Text, "000")
				Else
					RegINFl.InNorFlTpRubr.Value = "D"
					RegINFl.InNorFlCodRubr.Value = VB6.VB6Methods.Format6(txDesc.Text, "000")
				End If
			Else
				RegINFl.InNorFlTpRubr.Value = dset.Fields("rubTipo").Value
				RegINFl.InNorFlCodRubr.Value = VB6.VB6Methods.Format6(dset.Fields("finCodigoRubrica").Value, "000")
			End If
		Else
			' The "0" prefix makes a null amount format as zero.
			RegINFl.InNorFlValor.Value = VB.Left(VB6.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value), "000000000000000.00"), 15) & VB.Right(VB6.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value), "000000000000000.00"), 2)
			RegINFl.InNorFlTpRubr.Value = dset.Fields("rubTipo").Value
			RegINFl.InNorFlCodRubr.Value = VB6.VB6Methods.Format6(dset.Fields("finCodigoRubrica").Value, "000")
		End If
		' The flag is "S" only when this rubric was marked as an incidence of the group 5/1 base
		' rubrics.
		If vtIncid(CInt(dset.Fields("finCodigoRubrica").Value)) = "S" Then
			RegINFl.InNorFlIdIRRF.Value = "S"
		Else
			RegINFl.InNorFlIdIRRF.Value = "N"
		End If
		
		RegINFlx = RegINFl.InNorFlTpFol.Value & RegINFl.InNorFlCodPessoa.Value & RegINFl.InNorFlDtCompet.Value
		RegINFlx &= RegINFl.InNorFlDtPagto.Value & RegINFl.InNorFlCodRubr.Value
		RegINFlx &= RegINFl.InNorFlValor.Value
		RegINFlx &= RegINFl.InNorFlTpRubr.Value & RegINFl.InNorFlIdIRRF.Value
		
		' Except for destination 0, the output moves to a new file after 25000 lines. Marker 1
		' tells TrocaDisco to come back to VoltaTrocaDisco and write the pending line there.
		If Not opMgDest(0).Value Then
			If vrRegDisq = 25000 Then
				pilhaRetorno.Push(1)
				GoTo TrocaDisco
			End If
		End If
		GoTo GravaRegistro
		
VoltaTrocaDisco:
		If vpCancela = -1 Then
			GoTo Sai
		End If
		
GravaRegistro:
		If vrNrSeq <= 30 Then
			Sql = "INSERT INTO INSTRNRFOL (infCodEmpresa,infTipo,infNroReg,infTexto) VALUES ("
			Sql &= "'" & CR77LibLogin.HSIS.CodEmpresa & "','A'," & vrNrSeq & ",'" & Replace(RegINFlx, "'", "''") & "')"
			CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		End If
		If vrNrSeq > vpMinSeqB Then
			Sql = "INSERT INTO INSTRNRFOL (infCodEmpresa,infTipo,infNroReg,infTexto) VALUES ("
			Sql &= "'" & CR77LibLogin.HSIS.CodEmpresa & "','B'," & vrNrSeq & ",'" & Replace(RegINFlx, "'", "''") & "')"
			CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		End If
		
		' The fixed 51-character string pads or truncates the joined fields.
		vpLinha.Value = RegINFlx
		VB6.VB6FileMethods.FilePrintLine6(ArqMagto, vpLinha.Value)
		vrRegDisq += 1
		
		' Jumps back so the same 650 row is written a second time, as the Provento line.
		If chkInclAux.Value = 0 Then
			If dset.Fields("finCodigoRubrica").Value = 650 And Not vp650Prov Then
				vp650Prov = True
				GoTo GravaDetalhe
			End If
		End If
		
ProximoDetalhe:
		dset.MoveNext()
TestaDetalhe:
		If Not dset.EOF Then
			GoTo ProcessaDetalhe
		End If
		
		' Advances the progress bar once per header, after all its details.
		vpContador += 1
		vpRetorno = CR77LibView.CR_fSetProgresso("Instr. Normativa SRF 086/2001...", 1, "Processando...", "", CShort(vpContador * vpFator))
		dsethd.MoveNext()
TestaCabecalho:
		If Not dsethd.EOF Then
			GoTo ProcessaCabecalho
		End If
		
		' Keeps only the last 30 'B' rows. For 100 lines, rows 1 to 70 are deleted and 71 to 100
		' remain. The 'C' row stores the line total and the file count.
		vpDifSeq = vrNrSeq - 30
		If vpDifSeq > 0 Then
			Sql = "DELETE FROM INSTRNRFOL WHERE infCodEmpresa = '" & CR77LibLogin.HSIS.CodEmpresa & "' AND infTipo = 'B'"
			Sql &= " AND infNroReg <=" & vpDifSeq
			CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		End If
		Sql = "INSERT INTO INSTRNRFOL (infCodEmpresa,infTipo,infNroReg,infTexto) VALUES ("
		Sql &= "'" & CR77LibLogin.HSIS.CodEmpresa & "','C'," & vrNrSeq & ",'" & vpNrDisco & "')"
		CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
FechaArquivo:
		' vpArqAberto is -1 only while a file is open, so a closed file is never closed twice.
		If vpArqAberto = -1 Then
			VB6.VB6FileMethods.FileClose6(ArqMagto)
		End If
		
Sai:
		CR77Lib.CR_sResetProgresso()
		Me.Refresh()
		MousePointer = VB6.VBRUN.MousePointerConstants.vbDefault
		Exit Sub
		
TrataErro:
		' Error 32755 is the cancelled save dialog.
		If Err.Number = 32755 Then
			MousePointer = VB6.VBRUN.MousePointerConstants.vbDefault
			Exit Sub
		End If
		' After the first file, errors 71 and 76 end the run, since restarting file selection
		' would lose the lines already split off.
		If vpNrDisco > 1 Then
			If Err.Number = 71 Then
				VB6.VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Instr. Nomativa SRF 086/2001")
				GoTo Sai
			End If
			If Err.Number = 76 Then
				VB6.VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Instr. Nomativa SRF 086/2001")
				GoTo Sai
			End If
		End If
		If Err.Number = 71 Then
			VB6.VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Instr. Nomativa SRF 086/2001")
			Resume SelecionaArquivo
		End If
		If Err.Number = 76 Then
			VB6.VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Instr. Nomativa SRF 086/2001")
			Resume SelecionaArquivo
		End If
		' A result of 4 retries the failing line, 5 continues with the next one, and any other
		' value closes the file.
		vpRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Instr. Nomativa SRF 086/2001")
		Select Case vpRetorno
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		Resume FechaArquivo
		
' Closes the full file, and for destination 2 asks for another disk. Cancel sets vpCancela, which
' VoltaTrocaDisco turns into an exit. Destination 2 reuses the same name, while destination 1
' renumbers the extension.
TrocaDisco:
		If vpArqAberto = -1 Then
			VB6.VB6FileMethods.FileClose6(ArqMagto)
		End If
		If opMgDest(2).Value Then
			vpRetorno = VB6.VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
			If vpRetorno = vbCancel Then
				vpCancela = -1
				GoTo FimTrocaDisco
			End If
			vpCancela = 0
		Else
			vpCancela = 0
		End If
		vpNrDisco += 1
		vpArqAberto = 0
		If opMgDest(1).Value Then
			vpArquivo = Mid(vpArquivo, 1, VB6.VB6Methods.Len6(vpArquivo) - 3)
			vpArquivo &= VB6.VB6Methods.Format6(vpNrDisco, "000")
		End If
		ArqMagto = VB6.VB6FileMethods.FreeFile6()
		VB6.VB6FileMethods.FileOpen6(ArqMagto, vpArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 51)
		vpArqAberto = -1
		vrRegDisq = 0
FimTrocaDisco:
		' Raises runtime error 3 when no return marker was pushed, leaving the handling to
		' TrataErro.
		If pilhaRetorno.Count = 0 Then
			Err.Raise(3)
		End If
		If pilhaRetorno.Pop() = 1 Then
			GoTo VoltaTrocaDisco
		End If
	End Sub

    Private Sub cmdOK_Click()

        VB6.VB6Methods.Unload6(Me)

    End Sub
	
	''' <summary>
	''' Both indexes open the same enabled-rubric list. The index comes back as Indice in
	''' PL1_Change, which puts the chosen code in txProv for 0 or txDesc for 1 and restores the
	''' pointer.
	''' </summary>
	Private Sub cmdPLst_Click(ByRef Index As Short)
		'=========================================================================
		' Trata o click na lista de selecao de tabelas.
		Dim vpTabelas As String
		
		vpTabelas = ""
		
		MousePointer = VB6.VBRUN.MousePointerConstants.vbHourglass
		
		PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
		PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
		PL1.Tipo = 0
		PL1.Indice = Index
		
		Select Case Index
			Case 0, 1
				PL1.Titulo = "Rubricas"
				PL1.Campo1 = "rubCodigoRubrica"
				PL1.Campo2 = "rubDenominacao"
				vpTabelas = "RUBRICA WHERE rubCodEmpresa='" + CR77Lib.P_EmpRubrica + "'"
				vpTabelas = vpTabelas + " AND (rubHabilitada=0 or rubHabilitada is Null)"
				PL1.Sql = vpTabelas
				PL1.SqlOrdCod = "ORDER BY rubCodigoRubrica ASC"
				PL1.SqlOrdAlfa = "ORDER BY rubDenominacao ASC"
		End Select
		
		PL1.Ativa()
	End Sub
	
	Private Sub cmdSelTodos_Click() Handles cmdSelTodos.Click
		Dim i As Short
		For i = 0 To lstTpFol.ListCount - 1
			lstTpFol.Selected(i) = True
		Next 
	End Sub
	
	Private Sub CRTBAR1_Clicado(ByVal button As VB6.VB6Button) Handles CRTBAR1.Clicado
		On Error GoTo TrataErro
		
		Select Case button.Key
			
			Case "SAI"
				VB6.VB6Methods.Unload6(Me)
				
		End Select
		
		Exit Sub
		
TrataErro: 
		Dim vpRetorno As Short
		vpRetorno = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical, "Operação", 0)
	End Sub
	
	Private Sub Form_Load() Handles MyBase.Load
		' I_ProcGeracaoAtivo is raised here and lowered in Form_Unload, so it stays paired with
		' open forms.
		CR77Lib.setaHelpContextID((Me))
		Me.Icon = CR77LibView.FMDI.Icon
		Me.Top = 45
		Me.Left = 45
		
		CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
		
		CRTBAR1.CR_SetBarra("0000000")
		
		'Carga de itens nos componentes
		chkProcRub650.Value = 0

        Call sCarregaTpFol(lstTpFol)
		
        CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 0)
		
        CR77Lib.I_ProcGeracaoAtivo += 1
	End Sub
	
	Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
		' Resume Next lets the counter decrement run even if ChDrive fails.
		On Error Resume Next
		ChDrive(CR77LibLogin.HSIS.Drive)
		
		dset = Nothing
		dsethd = Nothing
		
        CR77Lib.I_ProcGeracaoAtivo -= 1
	End Sub
	
	''' <summary>
	''' Each code is formatted with "00\.00", so 1203 becomes "12.03". vtTpFol grows to an upper
	''' bound equal to the entry count, which is the most selections generation can store.
	''' </summary>
	Private Sub sCarregaTpFol(ByRef pLstTpFol As VB6.VB6ListBox)
		'=========================================================================
		' Carrega codigos de tabela no objeto pLstTabela.
		
		Dim vpSQL As String
        Dim rsRotulo As ADODB.Recordset
        Dim idx As Short

        vpSQL = ""
		
		On Error GoTo TrataErro
		
        vpSQL = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa = '" + CR77Lib.P_EmpTpFolha + "'"
        rsRotulo = CR77LibLogin.HSIS.BDConexao.Execute(vpSQL, , 0)

        idx = 0
		Do While Not rsRotulo.EOF
			pLstTpFol.AddItem((VB6.VB6Methods.Format6(rsRotulo.Fields("tflCodFolha").Value, "00\.00") & " - ") & rsRotulo.Fields("tflDenominRotina").Value)
			idx = idx + 1
			ReDim Preserve vtTpFol(idx)
			rsRotulo.MoveNext()
		Loop 
		
Sai: 
		
        rsRotulo = Nothing
		Exit Sub
		
TrataErro: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Cód. Folhas")
		Resume Sai
	End Sub
	
	''' <summary>
	''' The vigency/payment choice applies only to competency identification. Choosing it defaults
	''' to opEnqFol(0); the other option clears and disables both.
	''' </summary>
	Private Sub opCrIdent_Click(ByRef Index As Short)
		' Click na opcao
		If Index = 0 Then
			frEnqFol.Enabled = True
			opEnqFol(0).Enabled = True
			opEnqFol(1).Enabled = True
			opEnqFol(0).Value = True
		Else
			opEnqFol(0).Value = False
			opEnqFol(1).Value = False
			opEnqFol(0).Enabled = False
			opEnqFol(1).Enabled = False
			frEnqFol.Enabled = False
		End If
	End Sub
	
	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
		'=========================================================================
		' Trata o caso de ter sido escolhido um codigo de tabela existente
		If Status Then
			Select Case Indice
				Case 0
					txProv.Text = PL1.Retorno1
				Case 1
					txDesc.Text = PL1.Retorno1
			End Select
		End If
		MousePointer = VB6.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		'=========================================================================
		' Trata o erro vindo da PL1 (pickList).
		CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, vbCritical, "Picklist")

        MousePointer = VB6.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	Private Sub txeDataFinal_GotFocus() Handles txeDataFinal.GotFocus
		' Restricts entry to digits in the dd/mm/yyyy pattern that IsDate6 checks before
		' generation.
		Me.txeDataFinal.Mask = "##/##/####"
	End Sub
	
	Private Sub txeDataInicio_GotFocus() Handles txeDataInicio.GotFocus
		Me.txeDataInicio.Mask = "##/##/####"
	End Sub
End Class
