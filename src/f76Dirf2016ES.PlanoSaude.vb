' Builds the health-plan lines of a pipe-delimited DIRF export: an OPSE line for the plan
' operator, a TPSE line for the policyholder and a DTPSE line per dependent, each passed to
' fGravaDirf. Each builder assembles its line in the shared RegDirf01Tx buffer before writing it.
' Beneficiary data comes from vtRegBenef, where index 1 is the holder and higher indexes are
' dependents. Functions return 0 on success and -1 when a write fails or the error handler gives
' up.
Imports VBLibrary


Partial Friend Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form
	
	Public WithEvents txTel As VBLibrary.VB6TextBox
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
	Public WithEvents Shape1 As VBLibrary.VB6Shape
	Public WithEvents Label1 As VBLibrary.VB6Label
	
	Private Function fGeraRegBenefAssMed() As Short
		'====================================================
		' Objetivo: gerar o registro dos beneficiarios 63- BPSE
		Dim vlIdxListaReg As New Stack(Of Integer)
		
		Dim i As Short
		Dim j As Short
		Dim iErro As Short
		Dim RsFun As Short
		
		Dim vlValor As String = ""
		
		On Error GoTo TrataErro
		
		' gera registro bpse para o titular
		vlValor = Strings.Left(VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2)
		vlValor = fFmtVlr13x2(vlValor)
		
		RegDirf01Tx = "TPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & vlValor & "|"
		
		RsFun = fGravaDirf(RegDirf01Tx)
		
		If RsFun = -1 Then
			fGeraRegBenefAssMed = -1
			Exit Function
		End If
		
		' Busca as faturas exclusivas do titular
		RsFun = fBuscaReembolsos(1, vtRegBenef(1).PrestadorCNPJ, vtRegBenef(1).CPFTitular, vtRegBenef(1).CPF, vtRegBenef(1).Nome, vtRegBenef(1).DataNasc)
		
		' Makes two passes over the dependents, starting at index 2. The first pass writes those
		' with a blank CPF and the second those with one, so CPF-less dependents always come
		' first. With only the holder in the array, the inner loop does not run.
		For j = 1 To 2
			For i = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1) 'pula titular
				' Grava os dependentes que não são titulares
				If j = 1 And Trim(vtRegBenef(i).CPF) = "" Then
					If GeraDependente(i, vlValor, RsFun) = -1 Then
						fGeraRegBenefAssMed = -1
						Exit Function
					End If
				ElseIf j = 2 And Trim(vtRegBenef(i).CPF) <> "" Then 
					If GeraDependente(i, vlValor, RsFun) = -1 Then
						fGeraRegBenefAssMed = -1
						Exit Function
					End If
				End If
			Next 
		Next 
		
		fGeraRegBenefAssMed = 0
		Exit Function
		
TrataErro: 
		iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
		Select Case iErro
			Case 4 'retomar no comando que ocasionou erro
				Resume 
			Case 5 'retomar no comando seguinte ao que ocasionou o erro
				Resume Next
		End Select
		
		' Reached when the handler answers with anything other than 4 or 5.
		fGeraRegBenefAssMed = -1
	End Function
	
	
	''' <summary>
	''' Writes one DTPSE line for dependent i. sValor and RsFun are ByRef and come back holding the
	''' dependent's formatted amount and the fBuscaReembolsos result. With no handler of its own, a
	''' runtime error falls to the caller's TrataErro. Only a failed write returns -1.
	''' </summary>
	Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As Short) As Short
		RegDirf01Tx = "DTPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"
		
		' An invalid or empty birth date leaves the field blank. A valid date is written as year,
		' month and day, with month and day zero-padded, so 5 March 2010 gives 20100305.
		If Not VB6Methods.IsDate6(vtRegBenef(i).DataNasc) Then
			RegDirf01Tx = RegDirf01Tx & "|"
		Else
			RegDirf01Tx = RegDirf01Tx & Year(vtRegBenef(i).DataNasc) & VB6Methods.Format6(Month(vtRegBenef(i).DataNasc), "0#", 0, 0) & VB6Methods.Format6(Day(vtRegBenef(i).DataNasc), "0#", 0, 0)
			RegDirf01Tx = RegDirf01Tx & "|"
		End If
		
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"
		
		'formata o valor para geração
		sValor = Strings.Left(VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2)
		sValor = fFmtVlr13x2(sValor)
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		
		RsFun = fGravaDirf(RegDirf01Tx)
		If RsFun = -1 Then
			GeraDependente = -1
		Else
			RsFun = fBuscaReembolsos(2, vtRegBenef(i).PrestadorCNPJ, vtRegBenef(i).CPFTitular, vtRegBenef(i).CPF, vtRegBenef(i).Nome, vtRegBenef(i).DataNasc)
			GeraDependente = 0
		End If
	End Function
	
	''' <summary>
	''' Writes the OPSE line: the operator CNPJ from dsethea's prsCGCCompleto field, then the
	''' supplier name and ANS registration for pCodFornecedor.
	''' </summary>
	Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
		'====================================================
		' Objetivo: gerar o registro da operadora com a sequencia 64- OPSE
		Dim iErro As Short
		
		On Error GoTo TrataErro
		
		RegDirf01Tx = "OPSE|"
		RegDirf01Tx &= dsethea.Fields("prsCGCCompleto").Value & "|"
		' When P_EmpPrest is not 000, both lookups use sCodEmp; otherwise they pass P_EmpPrest
		' itself.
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
		
		Dim RsFun As Short
		RsFun = fGravaDirf(RegDirf01Tx)
		If RsFun = -1 Then
			fGeraRegInfOperPlanoPrivAssMed = -1
			Exit Function
		End If
		
		fGeraRegInfOperPlanoPrivAssMed = 0
		Exit Function
TrataErro: 
		iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
		Select Case iErro
			Case 4 'retomar no comando que ocasionou erro
				Resume 
			Case 5 'retomar no comando seguinte ao que ocasionou o erro
				Resume Next
		End Select
		fGeraRegInfOperPlanoPrivAssMed = -1
	End Function
End Class
