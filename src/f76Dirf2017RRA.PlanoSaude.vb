' Builds pipe-delimited health-plan lines for a DIRF output file: an "OPSE" line for the plan
' operator, then a "TPSE" line for the holder followed by one "DTPSE" line per dependent. Each
' line is assembled in the shared field RegDirf01Tx and passed to fGravaDirf. The beneficiary code
' reads vtRegBenef, with the holder at index 1 and dependents from index 2 on. After each
' beneficiary line, fBuscaReembolsos is called with 1 for the holder or 2 for a dependent. Each
' function returns 0 on success and -1 when a write reports True or error handling gives up.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBRUN
Partial Friend Class f76Dirf2017RRA
	Inherits VBLibrary.VB6Form
	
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
	Public WithEvents Label1 As VBLibrary.VB6Label
	
	''' <summary>
	''' Returns 0 once the holder and all dependents are written, or -1 as soon as any write fails.
	''' </summary>
	Private Function fGeraRegBenefAssMed() As Short
		
		Dim i As Short
		Dim dsefun As New Stack(Of Integer)
		Dim sValor As String
        Dim RsFun As Short
        Dim errs As Short
        Dim cont As Short

		sValor = ""
		On Error GoTo TrataErro
		
		' Keeps the 11 integer digits and 2 decimals but drops the separator, so 1234.5 becomes
		' "00000001234" & "50" = "0000000123450".
		sValor = Strings.Left(VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2)
		
		sValor = fFmtVlr13x2(sValor)
		RegDirf01Tx = "TPSE|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & sValor & "|"

        RsFun = fGravaDirf(RegDirf01Tx)
		' fGravaDirf returning True (-1) means the write failed.
		If RsFun = True Then GoTo ExitRot
        RsFun = CShort(fBuscaReembolsos(1, vtRegBenef(1).PrestadorCNPJ,
                        vtRegBenef(1).CPFTitular,
                        vtRegBenef(1).CPF,
                        vtRegBenef(1).Nome,
                        CStr(vtRegBenef(1).DataNasc)))


		' The first pass writes dependents whose CPF is blank and the second writes those that
		' have one, so blank-CPF dependents always come first.
		For cont = 1 To 2
			For i = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1) ' OS TITULARES SÃO COLOCADOS NO INICIO
                If (cont = 1 And [Trim](vtRegBenef(i).CPF) = "") Then

                    If GeraDependente(i, sValor, RsFun) = -1 Then GoTo ExitRot

                ElseIf (cont = 2 And [Trim](vtRegBenef(i).CPF) <> "") Then

                    If GeraDependente(i, sValor, RsFun) = -1 Then GoTo ExitRot

                End If

			Next 
		Next 
		
		fGeraRegBenefAssMed = 0
		Exit Function
TrataErro: 
		
		' CR_TrataErros returns the user's choice: Retry reruns the failing statement, Ignore
		' skips it, and any other choice falls through to ExitRot.
		errs = oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
		Select Case errs
			Case vbRetry
				Resume 
			Case vbIgnore
				Resume Next 
		End Select
ExitRot: 
		fGeraRegBenefAssMed = -1
		Exit Function
	End Function
	''' <summary>
	''' All three parameters are ByRef, so the caller's sValor and RsFun are overwritten. Returns -1
	''' only when the write fails. The return value of fBuscaReembolsos does not affect the result.
	''' </summary>
	Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As Short) As Short
		
		RegDirf01Tx = "DTPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"
		' An invalid birth date leaves the field empty. A valid one is written as YYYYMMDD, so 7
		' March 1985 becomes "19850307".
		If Not VB6Methods.IsDate6(vtRegBenef(i).DataNasc) Then
			RegDirf01Tx = RegDirf01Tx & "|"
		Else
			RegDirf01Tx = RegDirf01Tx & Year(vtRegBenef(i).DataNasc) & VB6Methods.Format6(Month(vtRegBenef(i).DataNasc), "0#", 0, 0) & VB6Methods.Format6(Day(vtRegBenef(i).DataNasc), "0#", 0, 0)
			RegDirf01Tx = RegDirf01Tx & "|"
		End If
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"
		
		sValor = Strings.Left(VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2)
		
		sValor = fFmtVlr13x2(sValor)
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		
		RsFun = fGravaDirf(RegDirf01Tx)
		If RsFun = True Then
			GeraDependente = -1 : Exit Function
		End If
		
		RsFun = fBuscaReembolsos(2, vtRegBenef(i).PrestadorCNPJ, vtRegBenef(i).CPFTitular, vtRegBenef(i).CPF, vtRegBenef(i).Nome, CStr(vtRegBenef(i).DataNasc))
		GeraDependente = False
		
	End Function
	
	''' <summary>
	''' Returns 0 after writing the operator line, and -1 if the write fails or error handling falls
	''' through.
	''' </summary>
	Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
		Dim errs As Short
		
		On Error GoTo TrataErro
		
		RegDirf01Tx = "OPSE|"
		RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"
		
		' When P_EmpPrest is not "000", the supplier lookups use sCodEmp. Otherwise they use "000"
		' itself.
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
		
		Dim RsFun As Short
		RsFun = fGravaDirf(RegDirf01Tx)
		If RsFun = True Then
			fGeraRegInfOperPlanoPrivAssMed = -1 : Exit Function
		End If
		
        ' sCnpjPrestadora is set only after a successful write.
        sCnpjPrestadora = "" & dsethea.Fields("prsCGCCompleto").Value

        fGeraRegInfOperPlanoPrivAssMed = 0
        Exit Function
TrataErro:
		errs = oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
		Select Case errs
			Case vbRetry
				Resume 
			Case vbIgnore
				Resume Next 
		End Select
' Reached only by falling through from the error handler.
ExitRot: 
		fGeraRegInfOperPlanoPrivAssMed = -1
	End Function
End Class
