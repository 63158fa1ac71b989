' Builds the health-plan records of the DIRF text output: an OPSE line for a plan operator and,
' for a holder, a TPSE line followed by DTPSE lines for the holder's dependents. Each record is
' pipe-delimited and handed to fGravaDirf. Records are assembled in the shared RegDirf01Tx buffer,
' so each one is written before the next is started. Beneficiary data comes from vtRegBenef, with
' the holder at index 1 and dependents from index 2. An eERRO (-1) result from fGravaDirf stops
' generation and is passed back to the caller, while 0 means success.
Partial Friend Class f76Dirf2015ES
	Inherits VBLibrary.VB6Form
	Private Const eERRO As Short = -1

	Public WithEvents Label7 As VBLibrary.VB6Label
	Public WithEvents Label6 As VBLibrary.VB6Label
	Public WithEvents Label8 As VBLibrary.VB6Label
	Public WithEvents Label9 As VBLibrary.VB6Label
	Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents Frame6 As VBLibrary.VB6Frame
	Public WithEvents txeCpfRespEst As VBLibrary.VB6MaskEdBox
	Public WithEvents Label10 As VBLibrary.VB6Label
	Public WithEvents Label11 As VBLibrary.VB6Label
	Public WithEvents Frame4 As VBLibrary.VB6Frame
	Public WithEvents txeDataEvento As VBLibrary.VB6MaskEdBox
	Public WithEvents Label14 As VBLibrary.VB6Label
	Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
	Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
	Public WithEvents cmdGera As VBLibrary.VB6CommandButton
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents PL1 As CRPLst80.PL
	Public WithEvents Label15 As VBLibrary.VB6Label
	Public WithEvents Shape1 As VBLibrary.VB6Shape
	Public WithEvents Label1 As VBLibrary.VB6Label

	'Declaração de variáveis do módulo
	'-------------------------------------------------------------------------------------------------
	'Geração dos registros de BENEFICIÁRIOS DE PLANO PRIVADO ASSISTÊNCIA MÉDICA - TPSE / DTPSE
	'-------------------------------------------------------------------------------------------------
	Private Function fGeraRegBenefAssMed() As Short
		Dim i As Short
		Dim iGrava As Short
		Dim iAux As Short
		Dim iErro As Short
		
		Dim stVlr As String
		
        Dim st_Benef As New Stack(Of Integer)
		
		On Error GoTo TrataErro
		fGeraRegBenefAssMed = 0							'0 = NÃO ERRO, INICIALIZA SUCESSO

		' Format6 with "00000000000.00" yields 11 integer digits, a separator and 2 decimals;
		' joining Left 11 and Right 2 drops the separator, so 1234.5 gives "00000001234.50" and
		' then "0000000123450" before fFmtVlr13x2 is applied.
		stVlr = Strings.Left(Format6(vtRegBenef(1).Valor, "00000000000.00"), 11) & Strings.Right(Format6(vtRegBenef(1).Valor, "00000000000.00"), 2)
		stVlr = fFmtVlr13x2(stVlr)
		
		RegDirf01Tx = "TPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & stVlr & "|"
		iGrava = fGravaDirf((RegDirf01Tx))
		If iGrava = eERRO Then
			fGeraRegBenefAssMed = eERRO
			Exit Function
		End If
		
		'DEPENDENTES DO TITULAR
		'Variavel iAux identifica se estou gerando os dependentes sem CPF (1) ou com CPF (2)
		'Na posição (1) do array estão os dados do Titular
		
		For iAux = 1 To 2
			For i = 2 To UBound6(vtRegBenef, 1)
				If iAux = 1 And Trim(vtRegBenef(i).CPF) = "" Then
					' GeraDependente takes stVlr and iGrava ByRef, so after this call they hold
					' that dependent's value and write result, not the holder's.
					If GeraDependente(i, stVlr, iGrava) = eERRO Then
						fGeraRegBenefAssMed = eERRO
						Exit Function
					End If
				ElseIf iAux = 2 And Trim(vtRegBenef(i).CPF) <> "" Then 
					If GeraDependente(i, stVlr, iGrava) = eERRO Then
						fGeraRegBenefAssMed = eERRO
						Exit Function
					End If
				End If
			Next i
		Next iAux
		Exit Function
TrataErro: 
		' A handler result of 4 retries the failing statement and 5 continues after it; any other
		' result falls through and returns eERRO.
		iErro = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
		Select Case iErro
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraRegBenefAssMed = eERRO
	End Function
	''' <summary>
	''' Writes one DTPSE record (CPF, birth date, name, relationship, value) for vtRegBenef(i); it
	''' returns 0 or eERRO, and it also passes the formatted value and the write result back through
	''' the ByRef parameters.
	''' </summary>
	Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As String) As Short
		RegDirf01Tx = "DTPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"
		' When the birth date is not a valid date, the field is left empty but its separator is
		' still written, so the field count stays fixed.
		If Not IsDate6(vtRegBenef(i).DataNasc) Then
			RegDirf01Tx = RegDirf01Tx & "|"
		Else
			' Only month and day are zero-padded, giving yyyymmdd; 5 March 2010 becomes
			' "20100305".
			RegDirf01Tx = RegDirf01Tx & Year(vtRegBenef(i).DataNasc) & Format6(Month(vtRegBenef(i).DataNasc), "0#") & Format6(Day(vtRegBenef(i).DataNasc), "0#")
			RegDirf01Tx = RegDirf01Tx & "|"
		End If
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"
		sValor = Strings.Left(Format6(vtRegBenef(i).Valor, "00000000000.00"), 11) & Strings.Right(Format6(vtRegBenef(i).Valor, "00000000000.00"), 2)
		sValor = fFmtVlr13x2(sValor)
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		RsFun = fGravaDirf((RegDirf01Tx))
		If RsFun = eERRO Then
			GeraDependente = eERRO
		Else
			GeraDependente = 0
		End If
	End Function
	
	'-------------------------------------------------------------------------------------------------
	'Geração do registro da Operadora de Plano Privado de Assistência Médica - OPSE
	'-------------------------------------------------------------------------------------------------
	Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
		
		Dim iRetorno As Short
		Dim iErro As Short
		
		On Error GoTo TrataErro
		fGeraRegInfOperPlanoPrivAssMed = 0							'0 = NÃO ERRO, INICIALIZA SUCESSO
		
		RegDirf01Tx = "OPSE|"
		' The operator is identified by the complete CGC field of the current dsethea record.
		RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"
		' When P_EmpPrest is not "000", the supplier lookup uses sCodEmp; otherwise it uses
		' P_EmpPrest itself. The ANS registration lookup below makes the same choice.
		If P_EmpPrest <> "000" Then
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor) & "|"
		Else
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetNomeFornecedor(P_EmpPrest, pCodFornecedor) & "|"
		End If
		If P_EmpPrest <> "000" Then
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
		Else
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetRegistroANSFornecedor(P_EmpPrest, pCodFornecedor) & "|"
		End If
		iRetorno = fGravaDirf((RegDirf01Tx))
		If iRetorno = eERRO Then
			fGeraRegInfOperPlanoPrivAssMed = eERRO
			Exit Function
		End If
		Exit Function
TrataErro: 
		iErro = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
		Select Case iErro
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraRegInfOperPlanoPrivAssMed = eERRO
	End Function
	
End Class
