' Builds pipe-delimited DIRF text records for private health plans, writes each one through
' fGravaDirf, and loads the company and branch mapping used for unified processing.
' fGeraRegBenefAssMed writes a TPSE record for the holder in vtRegBenef(1), then calls
' GeraDependente to write one DTPSE record per dependent. fGeraRegInfOperPlanoPrivAssMed writes
' one OPSE record for an operator. fMontaProcUnif uses company parameter 30 and branch parameter
' 39 to fill tbEmpUnif, tbEmp, tbFil and tbFilUni. Every record is assembled in the shared
' RegDirf01Tx, and each function returns 0 on success or -1 on failure.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Friend Class f76Dirf2010ES
	Inherits VBLibrary.VB6Form
	Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents Frame6 As VB6Frame
	Public WithEvents txeCpfRespEst As VB6MaskEdBox
	Public WithEvents Label10 As VB6Label
	Public WithEvents Label11 As VB6Label
	Public WithEvents Frame4 As VB6Frame
	Public WithEvents txeDataEvento As VB6MaskEdBox
	Public WithEvents Label14 As VB6Label
	Public WithEvents CMDialog1_old As VB6CommonDialog
	Public WithEvents cmdRelEsp As VB6CommandButton
	Public WithEvents cmdGera As VB6CommandButton
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents PL1 As CRPLst80.PL
	Public WithEvents Shape1 As VB6Shape
	Public WithEvents Label1 As VB6Label
	
	Private Function fGeraRegBenefAssMed() As Short
		Dim i As Short
		Dim j As Short
		Dim vlDirf As String
		Dim vlOperDirf As Short
		Dim bTemBenef As Boolean
		Dim iTamDependentes As Short
		Dim k As Short
		Dim varDepe As New Stack(Of Integer)
		Dim sCpf As String
		
		Dim sValor As String
		
		On Error GoTo TrataErro
		
		' The mask pads the value to eleven integer digits and two decimals, and the separator is
		' then dropped. For example, 1234.5 gives "00000001234" plus "50", which is
		' "0000000123450". Taking the right two characters avoids depending on which decimal
		' separator the locale uses.
		sValor = VB.Left(VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2)
		sValor = fFmtVlr13x2(sValor)
		
		' The holder record holds the TPSE tag, CPF, the name passed through fElimEsp and the
		' value, with each field closed by "|".
		RegDirf01Tx = "TPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		
		vlOperDirf = fGravaDirf(RegDirf01Tx)
		
		' A -1 from fGravaDirf stops generation, so no dependent records are written after a
		' failed holder record.
		If vlOperDirf = -1 Then
			fGeraRegBenefAssMed = -1
			Exit Function
		End If
		
		' Index 1 is the holder, so dependents start at 2. The first pass writes dependents with a
		' blank CPF and the second writes those with a CPF, so each dependent is written exactly
		' once. For example, if entry 2 has a CPF and entry 3 does not, entry 3 is written before
		' entry 2.
		For k = 1 To 2
			For i = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
				If k = 1 And Trim(vtRegBenef(i).CPF) = "" Then
					' sValor and vlOperDirf are passed ByRef, so GeraDependente overwrites them
					' with the dependent's value and the write result.
					If GeraDependente(i, sValor, vlOperDirf) = -1 Then
						fGeraRegBenefAssMed = -1
						Exit Function
					End If
					
				ElseIf k = 2 And Trim(vtRegBenef(i).CPF) <> "" Then
					If GeraDependente(i, sValor, vlOperDirf) = -1 Then
						fGeraRegBenefAssMed = -1
						Exit Function
					End If
					
				End If
			Next 
		Next 
		
		fGeraRegBenefAssMed = 0
		
Exit Function

TrataErro: 
		' If the handler returns 4, the failing statement runs again. If it returns 5, execution
		' continues after that statement. Any other result makes the function return -1.
		j = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
		Select Case j
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		
		fGeraRegBenefAssMed = -1
	End Function
	
	''' <summary>
	''' The DTPSE record holds the CPF, the birth date, the name, RelDepend and the value. A birth
	''' date that is not a valid date leaves its field empty.
	''' </summary>
	Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As String) As Short
		RegDirf01Tx = "DTPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"
		
		If Not VB6Methods.IsDate6(vtRegBenef(i).DataNasc) Then
			RegDirf01Tx = RegDirf01Tx & "|"
			
		Else
			' The date is written as yyyymmdd, so 5 March 1990 becomes "19900305".
			RegDirf01Tx = RegDirf01Tx & Year(CDate(vtRegBenef(i).DataNasc)) & VB6Methods.Format6(Month(CDate(vtRegBenef(i).DataNasc)), "0#", 0, 0) & VB6Methods.Format6(Day(CDate(vtRegBenef(i).DataNasc)), "0#", 0, 0)
			RegDirf01Tx = RegDirf01Tx & "|"
		End If
		
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"
		
		sValor = VB.Left(VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2)
		sValor = fFmtVlr13x2(sValor)
		
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		
		' The numeric result is stored as text in the caller's variable and converted back to test
		' for -1.
		RsFun = CStr(fGravaDirf(RegDirf01Tx))
		If (CDbl(RsFun) = -1) Then
			GeraDependente = -1
		Else
			GeraDependente = 0
		End If
	End Function
	
	''' <summary>
	''' The OPSE record holds the full CGC from dsethea, followed by the supplier name and ANS
	''' registration looked up for pCodFornecedor.
	''' </summary>
	Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
		Dim vlDirf As String
		Dim vlOperDirf As Short
		Dim Err_Grava As Short
		
		On Error GoTo TrataErro
		
		RegDirf01Tx = "OPSE|"
		RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"
		
		' When P_EmpPrest is not "000", the lookup uses sCodEmp. Otherwise it passes P_EmpPrest
		' itself, which is "000".
		If CR77Lib.P_EmpPrest <> "000" Then
			RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor) & "|"
		Else
			RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetNomeFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor) & "|"
		End If
		
		If CR77Lib.P_EmpPrest <> "000" Then
			RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
		Else
			RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor) & "|"
		End If
		
		vlOperDirf = fGravaDirf(RegDirf01Tx)
		
		If vlOperDirf = -1 Then
			fGeraRegInfOperPlanoPrivAssMed = -1
			Exit Function
		End If
		
		fGeraRegInfOperPlanoPrivAssMed = 0
		
Exit Function

TrataErro: 
		Err_Grava = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
		Select Case Err_Grava
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		
		fGeraRegInfOperPlanoPrivAssMed = -1
	End Function
	
	''' <summary>
	''' Each extra value becomes an input adVarChar parameter of up to 255 characters, converted
	''' with CStr. The values fill the "?" placeholders in the order given, and the executed
	''' recordset is returned.
	''' </summary>
	Private Function fAbreConsulta(ByVal sSql As String, ByVal ParamArray vValores() As Object) As ADODB.Recordset
		Dim cmdSql As New ADODB.Command
		Dim vValor As Object
		
		cmdSql.ActiveConnection = CR77LibLogin.HSIS.BDConexao
		cmdSql.CommandText = sSql
		For Each vValor In vValores
			cmdSql.Parameters.Append(cmdSql.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, CStr(vValor)))
		Next
		fAbreConsulta = cmdSql.Execute()
	End Function
	
	Private Function fMontaProcUnif() As Short
		Dim sSql As String
		Dim ie As Short
		Dim ie1 As Short
		Dim rsParEmp As ADODB.Recordset
		Dim sEmpNome As String
		Dim sFilNome As String
		Dim Err_Grava As Short
		Dim vEmpUnif As New List(Of Object)
		sSql = ""
		
		On Error GoTo TrataErro
		
		' Reads parameter 30 of the logged-in company. Its content names the unified company,
		' which is stored in sCodEmpUnif.
		sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = ?"
		sSql = sSql & " AND parEmpNroSequencial = 30"
		sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"
		rsParEmp = fAbreConsulta(sSql, CR77LibLogin.HSIS.CodEmpresa)
		
		If Not (rsParEmp.EOF) Then
			
			If (Not IsDBNull(rsParEmp.Fields("parEmpConteudoParam").Value)) Then
				
				If Trim(rsParEmp.Fields("parEmpConteudoParam").Value) <> "" Then
					sCodEmpUnif = Trim(rsParEmp.Fields("parEmpConteudoParam").Value)
					sEmpNome = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
					
					' An empty name means no company matches the parameter's content, so
					' processing stops.
					If Trim(sEmpNome) = "" Then
						VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
						fMontaProcUnif = -1
						GoTo Exit_fMontaProcUnif
					End If
				Else
					VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
					fMontaProcUnif = -1
					GoTo Exit_fMontaProcUnif
				End If
			Else
				VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
				fMontaProcUnif = -1
				GoTo Exit_fMontaProcUnif
			End If
		Else
			VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Exit_fMontaProcUnif
		End If
		
		
		' Lists every company whose parameter 30 points to the same unified company, including the
		' current one.
		sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
		sSql = sSql & " AND parEmpConteudoParam = ?"
		rsParEmp.Close()
		rsParEmp = Nothing
		rsParEmp = fAbreConsulta(sSql, sCodEmpUnif)
		
		ie1 = 0
		Do While Not rsParEmp.EOF
			ie1 = ie1 + 1
			' tbEmpUnif is used from index 1, and index 0 stays unused. It grows by one element
			' per row.
			ReDim Preserve tbEmpUnif(ie1)
			
			tbEmpUnif(ie1) = rsParEmp.Fields("parEmpCodEmpresa").Value
			rsParEmp.MoveNext()
		Loop 
		
		
		If ie1 = 0 Then
			VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Exit_fMontaProcUnif
		End If
		
		sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
		' Adds one placeholder per company and collects the values in the same order. Two
		' companies give "(parFilCodEmpresa = ? OR parFilCodEmpresa = ?)".
		For ie = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
			If ie = 1 Then
				sSql = sSql & " (parFilCodEmpresa = ?"
			Else
				sSql = sSql & " OR parFilCodEmpresa = ?"
			End If
			vEmpUnif.Add(tbEmpUnif(ie))
		Next 
		sSql = sSql & ")"
		sSql = sSql & " AND parFilNroSequencial = 39"
		sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
		rsParEmp.Close()
		rsParEmp = Nothing
		' Passing the array to the ParamArray supplies its elements as separate parameter values.
		rsParEmp = fAbreConsulta(sSql, vEmpUnif.ToArray())
		
		If Not (rsParEmp.EOF) Then
			
			ie1 = 0
			Do While Not rsParEmp.EOF
				
				' A single row with a null or blank parameter 39 aborts the whole setup, even if
				' earlier rows were valid.
				If Not IsDBNull(rsParEmp.Fields("parFilConteudoParam").Value) Then
					
					If Trim(rsParEmp.Fields("parFilConteudoParam").Value) <> "" Then
						
						' The branch-name lookup takes only the branch number, so the unified
						' company, whose branch parameter 39 names, is set on the shared object first.
						CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
						sFilNome = CR77Lib.oModObj.CR_fGetNomeFilial(rsParEmp.Fields("parFilConteudoParam").Value)
						
						If Trim(sFilNome) = "" Then
							VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsParEmp.Fields("parFilCodEmpresa").Value & "'-" & rsParEmp.Fields("parFilNroFilial").Value & ")")
							fMontaProcUnif = -1
							GoTo Exit_fMontaProcUnif
						End If
						
						' The three arrays stay parallel from index 1. Entry n maps company
						' tbEmp(n), branch tbFil(n) to the unified branch tbFilUni(n).
						ie1 = ie1 + 1
						ReDim Preserve tbEmp(ie1)
						ReDim Preserve tbFil(ie1)
						ReDim Preserve tbFilUni(ie1)
						
						tbEmp(ie1) = CStr(rsParEmp.Fields("parFilCodEmpresa").Value)
						tbFil(ie1) = CShort(rsParEmp.Fields("parFilNroFilial").Value)
						tbFilUni(ie1) = CShort(rsParEmp.Fields("parFilConteudoParam").Value)
						
					Else
						VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsParEmp.Fields("parFilCodEmpresa").Value & "'-" & rsParEmp.Fields("parFilNroFilial").Value & ")")
						fMontaProcUnif = -1
						GoTo Exit_fMontaProcUnif
					End If
					
				Else
					VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsParEmp.Fields("parFilCodEmpresa").Value & "'-" & rsParEmp.Fields("parFilNroFilial").Value & ")")
					fMontaProcUnif = -1
					GoTo Exit_fMontaProcUnif
				End If
				
				rsParEmp.MoveNext()
			Loop
			
		Else
			VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Exit_fMontaProcUnif
		End If
		
		
		fMontaProcUnif = 0
		
Exit_fMontaProcUnif: 
		' Both the success path and every validation failure reach this point, so the recordset is
		' closed on each exit.
		If Not rsParEmp Is Nothing Then rsParEmp.Close()
		rsParEmp = Nothing
		sSql = ""
		Exit Function
		
TrataErro: 
		Err_Grava = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
		Select Case Err_Grava
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		fMontaProcUnif = -1
		' After an unhandled error the function returns -1 and still runs the recordset cleanup.
		Resume Exit_fMontaProcUnif
	End Function
End Class
