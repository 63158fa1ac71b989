' Builds the pipe-delimited DIRF text records for a private health plan and assembles the list of
' companies and branches processed together. The operator record (OPSE), the holder record (TPSE)
' and the dependent records (DTPSE) are each assembled in the shared buffer RegDirf01Tx and
' written through fGravaDirf. Beneficiaries come from vtRegBenef, where index 1 is the holder and
' indexes from 2 up are dependents. fMontaProcUnif fills the module arrays tbEmpUnif, tbEmp, tbFil
' and tbFilUni from company parameter 30 and branch parameter 39. Every function returns 0 on
' success and -1 on failure.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Friend Class f76Dirf2013ES
	Inherits VB6Form
	
	Public WithEvents Label9 As VBLibrary.VB6Label
	Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents Frame6 As VBLibrary.VB6Frame
	Public WithEvents Label10 As VBLibrary.VB6Label
	Public WithEvents Label11 As VBLibrary.VB6Label
	Public WithEvents Frame4 As VBLibrary.VB6Frame
	Public WithEvents Label14 As VBLibrary.VB6Label
	Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
	Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
	Public WithEvents cmdGera As VBLibrary.VB6CommandButton
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents Shape1 As VBLibrary.VB6Shape
	Public WithEvents Label1 As VBLibrary.VB6Label
	
	'Indica o codigo das empresas selecionadas para processamento
	
	'-----------------------------------------------------------------------------------------------
	Private Function fGeraRegBenefAssMed() As Short
		Dim sTeste As Stack(Of Integer)
		Dim sMsgErr, sWhere, sOrder, sTabelao As String
		Dim iErro, iFim As Short
		Dim i As Short
		Dim sValor As String
		Dim j As Short
		sTeste = New Stack(Of Integer)
		On Error GoTo TrataErro
		' The value is formatted with 11 integer digits and 2 decimals, and the separator is then
		' dropped by taking the outer characters, whatever the locale uses. For example, 1234.5
		' becomes "00000001234.50", then "0000000123450", before fFmtVlr13x2 is applied.
		sValor = VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0)
		sValor = VB.Left(sValor, 11) & VB.Right(sValor, 2)
		sValor = fFmtVlr13x2(sValor)
		
		'Titular
		RegDirf01Tx = "TPSE|"
		' vtRegBenef(1) is always the holder, so the dependent loops below start at index 2.
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"
		'01/03/2012
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		' A -1 from fGravaDirf stops generation at once, so no dependent line is written after a
		' failed holder line.
		iErro = fGravaDirf(RegDirf01Tx)
		If iErro = -1 Then
			fGeraRegBenefAssMed = -1
			Exit Function
		End If
		' Two passes fix the output order: the first pass writes dependents with a blank CPF and
		' the second writes those with a CPF, each pass in array order. A dependent whose CPF is
		' only spaces counts as blank.
		For j = 1 To 2
			For i = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
				If j = 1 And Trim(vtRegBenef(i).CPF) = "" Then
					' sValor is passed ByRef and overwritten with the dependent's own value. This
					' is harmless because the holder's value was already written above.
					If GeraDependente(i, sValor, iErro) = -1 Then
						fGeraRegBenefAssMed = -1
						Exit Function
					End If
				ElseIf j = 2 And Trim(vtRegBenef(i).CPF) <> "" Then 
					If GeraDependente(i, sValor, iErro) = -1 Then
						fGeraRegBenefAssMed = -1
						Exit Function
					End If
				End If
			Next i
		Next j
		fGeraRegBenefAssMed = 0
		Exit Function
TrataErro: 
		' CR_TrataErros decides how to recover: 4 retries the failing statement, 5 continues with
		' the next one, and any other answer falls through to return -1.
		iFim = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
		Select Case iFim
			Case 4
				Resume 
			Case 5 'Resume Next
				Resume Next
		End Select
		fGeraRegBenefAssMed = -1
	End Function
	
	''' <summary>
	''' Writes one DTPSE line for vtRegBenef(i). The formatted value is handed back through sValor,
	''' and the fGravaDirf result is handed back through RsFun, a String that Option Strict Off
	''' converts implicitly.
	''' </summary>
	Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As String) As Short
		RegDirf01Tx = "DTPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"
		' A missing or invalid birth date still writes the separator, so the line keeps the same
		' number of fields.
		If Not VB6Methods.IsDate6(vtRegBenef(i).DataNasc) Then
			RegDirf01Tx = RegDirf01Tx & "|"
		Else
			' Month and day are zero-padded. For example, 5 March 1990 is written as "19900305".
			RegDirf01Tx = RegDirf01Tx & Year(vtRegBenef(i).DataNasc) & VB6Methods.Format6(Month(vtRegBenef(i).DataNasc), "0#", 0, 0) & VB6Methods.Format6(VB.Day(vtRegBenef(i).DataNasc), "0#", 0, 0) & "|"
		End If
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"
		' Uses the same 11+2 digit conversion as the holder value in fGeraRegBenefAssMed.
		sValor = VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0)
		sValor = VB.Left(sValor, 11) & VB.Right(sValor, 2)
		sValor = fFmtVlr13x2(sValor)
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		
		RsFun = fGravaDirf(RegDirf01Tx)
		If RsFun = -1 Then
			GeraDependente = -1
		Else
			GeraDependente = 0
		End If
	End Function
	
	'-----------------------------------------------------------------------------------------------
	
	Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
		Dim sMsgErr As String
		Dim iErro As Short
		On Error GoTo TrataErro
		'Operadora Seguros
		RegDirf01Tx = "OPSE|"
		' The operator's CNPJ comes from the current row of dsethea, so that recordset must
		' already be positioned on the right operator.
		RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"
		' When P_EmpPrest is not "000" (unified processing), the supplier name and ANS
		' registration are looked up under sCodEmp. Otherwise they are looked up under P_EmpPrest.
		If P_EmpPrest <> "000" Then 'Unificado
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor) & "|"
		Else 
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetNomeFornecedor(P_EmpPrest, pCodFornecedor) & "|"
		End If
		
		If P_EmpPrest <> "000" Then 'Unificado
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
		Else 
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetRegistroANSFornecedor(P_EmpPrest, pCodFornecedor) & "|"
		End If
		
		iErro = fGravaDirf(RegDirf01Tx)
		If iErro = -1 Then
			fGeraRegInfOperPlanoPrivAssMed = -1
			Exit Function
		End If
		fGeraRegInfOperPlanoPrivAssMed = 0
		Exit Function
TrataErro: 
		iErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
		Select Case iErro
			Case 4
				Resume 
			Case 5 'Resume Next
				Resume Next
		End Select
		fGeraRegInfOperPlanoPrivAssMed = -1
	End Function
	''' <summary>
	''' Reads parameter 30 of the current company to find the unified company, collects every
	''' company that points to it, and reads parameter 39 for each of their branches. Any missing or
	''' unknown entry shows a message and returns -1.
	''' </summary>
	Private Function fMontaProcUnif() As Short
		Dim sSql As String
		Dim rsParEmp As ADODB.Recordset
		Dim j, i, iResp As Short
		Dim vCNPJ, vNomeEmp As String
		
		On Error GoTo TrataErro
		
		'Identifica processamento unificado
		sSql = "SELECT * FROM PARAMETRO_EMPRESA " & "WHERE parEmpCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
		sSql = sSql & " AND parEmpNroSequencial = 30"
		sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"
		rsParEmp = HSIS.BDConexao.Execute(sSql, , 0)
		If Not rsParEmp.EOF Then
			If Not IsDBNull(rsParEmp.Fields("parEmpConteudoParam").Value) Then
				If Trim(rsParEmp.Fields("parEmpConteudoParam").Value) <> "" Then
					' The trimmed content of parameter 30 becomes sCodEmpUnif, which every later
					' query and name lookup relies on.
					sCodEmpUnif = Trim(rsParEmp.Fields("parEmpConteudoParam").Value)
					vNomeEmp = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
					If Trim(vNomeEmp) = "" Then
						VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
						fMontaProcUnif = -1
						GoTo Final
					End If
				Else
					VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
					fMontaProcUnif = -1
					GoTo Final
				End If
			Else
				VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
				fMontaProcUnif = -1
				GoTo Final
			End If
		Else
			VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Final
		End If
		
		'Busca Empresas Unificadas
		sSql = "SELECT * FROM PARAMETRO_EMPRESA " & "WHERE parEmpNroSequencial = 30"
		sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
		rsParEmp.Close()
		rsParEmp = Nothing
		rsParEmp = HSIS.BDConexao.Execute(sSql, , 0)
		j = 0
		Do While Not rsParEmp.EOF
			j = j + 1
			' tbEmpUnif is filled from index 1 and grows by one per row. Index 0 stays unused,
			' which matches the 1-based loop that builds the OR list below.
			ReDim Preserve tbEmpUnif(j)
			tbEmpUnif(j) = rsParEmp.Fields("parEmpCodEmpresa").Value
			rsParEmp.MoveNext()
		Loop 
		If j = 0 Then
			VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Final
		End If
		
		'Busca parametro de filial Rot. Anuais - nova codificação da parametrizão que indica se processa unificado
		sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
		' i is only a loop counter here. The parentheses keep the OR list apart from the AND
		' below, giving "(a OR b) AND parFilNroSequencial = 39". tbEmpUnif has at least one entry
		' at this point.
		For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
			If i = 1 Then
				sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
			Else
				sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
			End If
		Next i
		sSql = sSql & ")"
		sSql = sSql & " AND parFilNroSequencial = 39"
		sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
		rsParEmp.Close()
		rsParEmp = Nothing
		rsParEmp = HSIS.BDConexao.Execute(sSql, , 0)
		' Every branch row returned must have non-empty content that names an existing branch. The
		' first row that fails aborts the whole build.
		If Not rsParEmp.EOF Then
			j = 0
			Do While Not rsParEmp.EOF
				If Not IsDBNull(rsParEmp.Fields("parFilConteudoParam").Value) Then
					If Trim(rsParEmp.Fields("parFilConteudoParam").Value) <> "" Then
						' Only the branch number is passed to the name lookup, so the unified
						' company that parameter 39 refers to is set first, and oModObj keeps it.
						oModObj.CR_CodEmpresa = sCodEmpUnif
						vNomeEmp = oModObj.CR_fGetNomeFilial(rsParEmp.Fields("parFilConteudoParam").Value)
						If Trim(vNomeEmp) = "" Then
							VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica (" & "'" & rsParEmp.Fields("parFilCodEmpresa").Value & "'-" & rsParEmp.Fields("parFilNroFilial").Value & ")")
							fMontaProcUnif = -1
							GoTo Final
						End If
						j = j + 1
						' tbEmp, tbFil and tbFilUni are parallel and 1-based. Entry j holds the
						' company, the branch and the unified branch of the same parameter row.
						ReDim Preserve tbEmp(j)
						ReDim Preserve tbFil(j)
						ReDim Preserve tbFilUni(j)
						tbEmp(j) = rsParEmp.Fields("parFilCodEmpresa").Value
						tbFil(j) = rsParEmp.Fields("parFilNroFilial").Value
						tbFilUni(j) = rsParEmp.Fields("parFilConteudoParam").Value
					Else
						VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica (" & "'" & rsParEmp.Fields("parFilCodEmpresa").Value & "'-" & rsParEmp.Fields("parFilNroFilial").Value & ")")
						fMontaProcUnif = -1
						GoTo Final
					End If
				Else
					VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica (" & "'" & rsParEmp.Fields("parFilCodEmpresa").Value & "'-" & rsParEmp.Fields("parFilNroFilial").Value & ")")
					fMontaProcUnif = -1
					GoTo Final
				End If
				rsParEmp.MoveNext()
			Loop 
		Else
			VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Final
		End If
		' Reached only when every check passed. Each failure path jumps to Final with -1 already
		' set.
		fMontaProcUnif = 0
Final: 
		' Final is shared by the success path, the failure paths and the error handler, so the
		' recordset is always closed before returning.
		If Not rsParEmp Is Nothing Then rsParEmp.Close()
		rsParEmp = Nothing
		sSql = ""
		Exit Function
TrataErro: 
		iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
		Select Case iResp
			Case 4 'Retry
				Resume 
			Case 5 'Ignore
				Resume Next
		End Select
		fMontaProcUnif = -1
		' Resume Final keeps the cleanup for the error path, instead of leaving the recordset
		' open.
		Resume Final
	End Function
End Class
