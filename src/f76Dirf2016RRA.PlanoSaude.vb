' Builds the private health plan records of a DIRF file and maps the branches of a unified company
' group. The operator line (OPSE) comes first; the holder (TPSE) and dependent (DTPSE) lines
' follow. All three are built in the shared RegDirf01Tx and written by fGravaDirf, and
' reimbursements are fetched after each beneficiary line. fMontaProcUnif fills tbEmpUnif and the
' parallel arrays tbEmp, tbFil and tbFilUni from company parameter 30 and branch parameter 39.
' Each function returns 0 on success and -1 on failure.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports CR_URLCheck
Imports System.Collections.Generic
Imports ADODB
Imports CRToolBar80.CRTBAR
Imports System.Management
Imports System.IntPtr
Imports System.Windows.Forms
Partial Friend Class f76Dirf2016RRA
	Inherits VBLibrary.VB6Form
	
	Public WithEvents txNomeResp As VBLibrary.VB6TextBox
	Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents Frame4 As VBLibrary.VB6Frame
	Public WithEvents txeDataEvento As VBLibrary.VB6MaskEdBox
	Public WithEvents Label14 As VBLibrary.VB6Label
	Public WithEvents Frame6 As VBLibrary.VB6Frame
	Public WithEvents txeCpfRespEst As VBLibrary.VB6MaskEdBox
	Public WithEvents Label10 As VBLibrary.VB6Label
	Public WithEvents Label11 As VBLibrary.VB6Label
	Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
	Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
	Public WithEvents cmdGera As VBLibrary.VB6CommandButton
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents PL1 As CRPLst80.PL
	Public WithEvents Label15 As VBLibrary.VB6Label
	Public WithEvents Label1 As VBLibrary.VB6Label
	
	Private Function fGeraRegBenefAssMed() As Short
		
		Dim iAux As Short
		Dim iAtz As Short
		Dim RsFun As Short
		Dim sValor As String = ""
		Dim RegraTratErro As Short
		Dim DepStack As New Stack(Of Integer)

		On Error GoTo fGeraRegBenefAssMed_Err
		
		' Format6 gives 11 integer digits, a separator and 2 decimals. Taking the left 11 and the
		' right 2 drops the separator whatever character it is, so 1234.5 becomes "00000001234.50"
		' and then "0000000123450" before fFmtVlr13x2.
		sValor = VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0)
		sValor = Microsoft.VisualBasic.Left(sValor, 11) & Microsoft.VisualBasic.Right(sValor, 2)
		sValor = fFmtVlr13x2(sValor)
		
		' Element 1 of vtRegBenef is the holder, so this line is written before any dependent
		' line.
		RegDirf01Tx = "TPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		
		If fGravaDirf(RegDirf01Tx) = -1 Then
			fGeraRegBenefAssMed = -1
			Exit Function
		End If
		
		' Mode 1 is used for the holder here, and GeraDependente uses mode 2 for dependents.
		RsFun = fBuscaReembolsos(1, vtRegBenef(1).PrestadorCNPJ, vtRegBenef(1).CPFTitular, vtRegBenef(1).CPF, vtRegBenef(1).Nome, CStr(vtRegBenef(1).DataNasc))
		
		' Two passes over elements 2 onward put every dependent without a CPF before every
		' dependent with one. Each keeps its array order within its pass. The first failed write
		' stops the whole group.
		For iAtz = 1 To 2
			For iAux = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
				If iAtz = 1 And Trim(vtRegBenef(iAux).CPF) = "" Then
					If GeraDependente(iAux, sValor, RsFun) = -1 Then
						fGeraRegBenefAssMed = -1
						Exit Function
					End If
				ElseIf iAtz = 2 And Trim(vtRegBenef(iAux).CPF) <> "" Then
					If GeraDependente(iAux, sValor, RsFun) = -1 Then
						fGeraRegBenefAssMed = -1
						Exit Function
					End If
				End If
			Next
		Next 

		fGeraRegBenefAssMed = 0
		Exit Function

fGeraRegBenefAssMed_Err: 
		' Code 4 retries the failing statement and code 5 continues after it; any other code
		' returns -1.
		RegraTratErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
		Select Case RegraTratErro
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		fGeraRegBenefAssMed = -1
		
	End Function
	
	''' <summary>
	''' This has no error handler of its own, so a runtime error here goes to the caller's handler.
	''' i, sValor and RsFun are ByRef, so the caller's sValor and RsFun are overwritten. The
	''' holder's line has already been written by then.
	''' </summary>
	Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As Short) As Short
		
		RegDirf01Tx = "DTPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"
		
		If VB6Methods.IsDate6(vtRegBenef(i).DataNasc) = False Then
			RegDirf01Tx = RegDirf01Tx & "|"
		Else
			' The date becomes yyyymmdd with zero-padded month and day, so 5 March 1990 gives
			' "19900305". An invalid date leaves the field empty but keeps its separator.
			RegDirf01Tx = RegDirf01Tx & Year(vtRegBenef(i).DataNasc) & VB6Methods.Format6(Month(vtRegBenef(i).DataNasc), "0#", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.Day(vtRegBenef(i).DataNasc), "0#", 0, 0)
			RegDirf01Tx = RegDirf01Tx & "|"
		End If
		
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"
		
		' The conversion is the same as the holder's value.
		sValor = VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0)
		sValor = Microsoft.VisualBasic.Left(sValor, 11) & Microsoft.VisualBasic.Right(sValor, 2)
		sValor = fFmtVlr13x2(sValor)
		
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		
		' RsFun holds the write result first and then the reimbursement result. Only a write
		' failure makes this return -1.
		RsFun = fGravaDirf(RegDirf01Tx)
		If RsFun = -1 Then
			GeraDependente = -1
		Else
			
			RsFun = fBuscaReembolsos(2, vtRegBenef(i).PrestadorCNPJ, vtRegBenef(i).CPFTitular, vtRegBenef(i).CPF, vtRegBenef(i).Nome, CStr(vtRegBenef(i).DataNasc))
			
			GeraDependente = 0
		End If
	End Function
	
	Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
		
		Dim RegraTratErro As Short
		
		On Error GoTo fGeraRegInfOperAsistmedica_Err
		
		RegDirf01Tx = "OPSE|"
		' dsethea must already be on the operator's row. Its full CNPJ is the first field and is
		' also kept in sCnpjPrestadora.
		RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"
		
		' Verifica se a Empresa é 000
		If CR77Lib.P_EmpPrest <> "000" Then
			' When P_EmpPrest is not "000", the supplier is looked up under sCodEmp. Otherwise it
			' is looked up under "000" itself.
			RegDirf01Tx = RegDirf01Tx & (CR77Lib.oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor)) & "|"
		Else
			RegDirf01Tx = RegDirf01Tx & (CR77Lib.oModObj.CR_fGetNomeFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor)) & "|"
		End If
		
		' Verifica se a Empresa é 000
		If CR77Lib.P_EmpPrest <> "000" Then
			RegDirf01Tx = RegDirf01Tx & (CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor)) & "|"
		Else
			RegDirf01Tx = RegDirf01Tx & (CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor)) & "|"
		End If
		
		If fGravaDirf(RegDirf01Tx) = -1 Then
			fGeraRegInfOperPlanoPrivAssMed = -1
			Exit Function
		End If
		
		' The CNPJ is recorded only after the OPSE line has been written.
		sCnpjPrestadora = "" & dsethea.Fields("prsCGCCompleto").Value
		
		fGeraRegInfOperPlanoPrivAssMed = 0
		Exit Function

fGeraRegInfOperAsistmedica_Err: 
		RegraTratErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
		Select Case RegraTratErro
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		fGeraRegInfOperPlanoPrivAssMed = -1
		
	End Function
	
	Private Function fMontaProcUnif() As Short
		
		Dim sSQL As String = ""
		Dim Cont As Short
		Dim rdoFilhote As Recordset
		Dim sNomEmp As String = ""
		Dim sNomFil As String = ""
		Dim RegraTratErro As Short

		On Error GoTo fMontaProcUnificado_Err

		' Captura qual é a empresa satélite da Empresa Unificadora 'sCodEmp'
		' Pega a empresa definida no Parametro_Empresa 30
		sSQL = "SELECT * FROM PARAMETRO_EMPRESA"
		' Single quotes are doubled so the code stays a valid SQL literal. The same rule is used
		' in every query below.
		sSQL = sSQL & " WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
		sSQL = sSQL & " AND parEmpNroSequencial = 30"
		sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"

		rdoFilhote = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
		' A missing row, a null value and a blank value all end in the same error and return -1.
		If Not rdoFilhote.EOF Then
			If Not IsDBNull(rdoFilhote.Fields("parEmpConteudoParam").Value) Then
				If Trim(rdoFilhote.Fields("parEmpConteudoParam").Value) <> "" Then
					sCodEmpUnif = Trim(rdoFilhote.Fields("parEmpConteudoParam").Value)
					sNomEmp = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
					If Trim(sNomEmp) = "" Then
						VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
						fMontaProcUnif = -1
						GoTo fMontaProcUnificado_Fim
					End If
				Else
					VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
					fMontaProcUnif = -1
					GoTo fMontaProcUnificado_Fim
				End If
			Else
				VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
				fMontaProcUnif = -1
				GoTo fMontaProcUnificado_Fim
			End If
		Else
			VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo fMontaProcUnificado_Fim
		End If

		' Captura as empresas satélites da Empresa Unificadora 'sCodEmpUnif'
		' Pega todas as empresas cadastradas no Parametro_Empresa 30
		sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
		sSQL = sSQL & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
		rdoFilhote.Close()

		rdoFilhote = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
		Cont = 0
		While Not rdoFilhote.EOF
			Cont = Cont + 1
			ReDim Preserve tbEmpUnif(Cont)
			tbEmpUnif(Cont) = rdoFilhote.Fields("parEmpCodEmpresa").Value
			rdoFilhote.MoveNext()
		End While

		If Cont = 0 Then
			VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
		Else

			' Captura as filiais satélites da Empresa Unificadora 'sCodEmpUnif'
			sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"
			' With members A, B and C the filter reads (parFilCodEmpresa = 'A' OR parFilCodEmpresa
			' = 'B' OR parFilCodEmpresa = 'C') AND parFilNroSequencial = 39.
			For Cont = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If Cont = 1 Then
					sSQL = sSQL & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(Cont), "'", "''") & "'"
				Else
					sSQL = sSQL & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(Cont), "'", "''") & "'"
				End If
			Next
			sSQL = sSQL & ")"
			sSQL = sSQL & " AND parFilNroSequencial = 39"
			sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
			rdoFilhote.Close()
			rdoFilhote = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
			If Not rdoFilhote.EOF Then
				' Cont is reused and reset, so tbEmp, tbFil and tbFilUni stay parallel from index
				' 1. Each index pairs a member's branch with the unified branch it maps to.
				Cont = 0
				While Not rdoFilhote.EOF
					If Not IsDBNull(rdoFilhote.Fields("parFilConteudoParam").Value) Then
						If Trim(rdoFilhote.Fields("parFilConteudoParam").Value) <> "" Then
							' The branch that parameter 39 names is looked up under the unified
							' company. CR_CodEmpresa is shared and stays set to it.
							CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
							sNomFil = CR77Lib.oModObj.CR_fGetNomeFilial(rdoFilhote.Fields("parFilConteudoParam").Value)
							If Trim(sNomFil) = "" Then
								' The message title names the member company and branch whose
								' parameter 39 is bad. Processing stops at the first such row.
								VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rdoFilhote.Fields("parFilCodEmpresa").Value & "'-" & rdoFilhote.Fields("parFilNroFilial").Value & ")")
								fMontaProcUnif = -1
								GoTo fMontaProcUnificado_Fim
							Else
								Cont = Cont + 1
								ReDim Preserve tbEmp(Cont)
								ReDim Preserve tbFil(Cont)
								ReDim Preserve tbFilUni(Cont)
								tbEmp(Cont) = rdoFilhote.Fields("parFilCodEmpresa").Value
								tbFil(Cont) = rdoFilhote.Fields("parFilNroFilial").Value
								tbFilUni(Cont) = rdoFilhote.Fields("parFilConteudoParam").Value
							End If
						Else
							VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rdoFilhote.Fields("parFilCodEmpresa").Value & "'-" & rdoFilhote.Fields("parFilNroFilial").Value & ")")
							fMontaProcUnif = -1
							GoTo fMontaProcUnificado_Fim
						End If
					Else
						VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rdoFilhote.Fields("parFilCodEmpresa").Value & "'-" & rdoFilhote.Fields("parFilNroFilial").Value & ")")
						fMontaProcUnif = -1
						GoTo fMontaProcUnificado_Fim
					End If
					rdoFilhote.MoveNext()
				End While
			Else
				VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
				fMontaProcUnif = -1
				GoTo fMontaProcUnificado_Fim
			End If

			' Success is set only when every branch row had a valid mapping.
			fMontaProcUnif = 0
		End If

fMontaProcUnificado_Fim:
		' Every exit, including errors, comes through here, so the recordset is closed whether or
		' not a query had opened it.
		If Not rdoFilhote Is Nothing AndAlso rdoFilhote.State <> ADODB.ObjectStateEnum.adStateClosed Then
			rdoFilhote.Close()
		End If
		rdoFilhote = Nothing
		sSQL = ""

		Exit Function

fMontaProcUnificado_Err:
		RegraTratErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
		Select Case RegraTratErro
			Case 4
				Resume
			Case 5
				Resume Next
		End Select

		fMontaProcUnif = -1
		' The error path resumes at the cleanup label, so the recordset is still released.
		Resume fMontaProcUnificado_Fim
	End Function
End Class
