' Writes the text lines of a DIRF output file and logs occurrences for records read from dsethea.
' Each generator builds one line in a shared text variable and passes it to fGravaDirf, which
' trims it and prints it to ArqMagto, so that file must be open first. Every function returns 0 on
' success and -1 on failure. All of them send errors to oErr.CR_TrataErros, where a result of 4
' retries the failing statement and 5 continues after it.
Partial Friend Class f76Dirf2014ES
	Inherits VBLibrary.VB6Form
	'éééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééé
	'   f76Dirf2014ES - DIRF
	'
	' Finalidade: Declaração do IRRF
	' Parametros: Nenhum
	' Retorno...: Nenhum
	'
	'éééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééééé
	
	
	Private Function fGeraReg3() As Short
		Dim vErr As Short
		Dim i As Short
		Dim j As Short
		
		On Error GoTo Trata_Erro
		
		' Clears the total and the whole 13 by 40 vtDirf array to zero. Nothing is written to the
		' file here.
		vr_Tp2_Tot = 0
		
		For i = 1 To 13
			For j = 1 To 40
				vtDirf(i, j) = 0
			Next 
		Next 
		
		fGeraReg3 = 0
		Exit Function
		
Trata_Erro: 
		vErr = oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
		Select Case vErr
			Case 4 : Resume 
			Case 5 : Resume Next
		End Select
		
		fGeraReg3 = -1
	End Function
	
	Private Function fGeraReg9() As Short
		
		On Error GoTo Trata_Erro
		
		' Builds a line of 730 '9' characters. It has no spaces, so the Trim in fGravaDirf leaves
		' it whole.
		RegDirf99.Dir99Fill01 = VBLibrary.VB6Methods.String6(730, "9")
		
		RegDirf99Tx = RegDirf99.Dir99Fill01
		
		
		If fGravaDirf(RegDirf99Tx) = -1 Then
			fGeraReg9 = -1
			Exit Function
		End If
		
		fGeraReg9 = 0
		Exit Function
		
Trata_Erro: 
		Dim vErr As Short
		vErr = oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Geração DIRF - Reg9")
		Select Case vErr
			Case 4 : Resume 
			Case 5 : Resume Next
		End Select
		
		fGeraReg9 = -1
	End Function
	
	Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short
		
		On Error GoTo Trata_Erro
		
		' Mask 0000 left-pads a numeric code to four digits, so 561 gives IDREC|0561|.
		RegDirf01Tx = "IDREC|" & VBLibrary.VB6Methods.Format6(pCodRetencao, "0000", 0, 0) & "|"
		
		If fGravaDirf(RegDirf01Tx) = -1 Then
			fGeraRegCodReceita = -1
			Exit Function
		End If
		
		fGeraRegCodReceita = 0
		Exit Function
		
Trata_Erro: 
		Dim vErr As Short
		vErr = oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
		Select Case vErr
			Case 4 : Resume 
			Case 5 : Resume Next
		End Select
		
		fGeraRegCodReceita = -1
	End Function
	
	Private Function fGeraRegFimDirf() As Short
		
		On Error GoTo Trata_Erro
		
		' A fixed line with no data fields after the tag.
		RegDirf01Tx = "FIMDirf|"
		
		If fGravaDirf(RegDirf01Tx) = -1 Then
			fGeraRegFimDirf = -1
			Exit Function
		End If
		
		fGeraRegFimDirf = 0
		Exit Function
		
Trata_Erro: 
		Dim vErr As Short
		vErr = oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
		Select Case vErr
			Case 4 : Resume 
			Case 5 : Resume Next
		End Select
		
		fGeraRegFimDirf = -1
	End Function
	
	Private Function fGeraRegIndPagPlanoPrivAssMed() As Short
		
		On Error GoTo Trata_Erro
		
		' Writes only the PSE| tag, with no fields after it.
		RegDirf01Tx = "PSE|"
		
		If fGravaDirf(RegDirf01Tx) = -1 Then
			fGeraRegIndPagPlanoPrivAssMed = -1
			Exit Function
		End If
		
		fGeraRegIndPagPlanoPrivAssMed = 0
		Exit Function
		
Trata_Erro: 
		Dim vErr As Short
		vErr = oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
		Select Case vErr
			Case 4 : Resume 
			Case 5 : Resume Next
		End Select
		
		fGeraRegIndPagPlanoPrivAssMed = -1
	End Function
	
	Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short
		Dim Tx As String
		
		Tx = ""
		On Error GoTo Trata_Erro
		
		' Trim drops leading and trailing spaces, so a blank field at either end of a line is
		' lost.
		Tx = Trim(pRegDirfTx)
		
		VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, Tx)
		
		fGravaDirf = 0
		
Sair: 
		Exit Function
		
Trata_Erro: 
		Dim vErr As Short
		vErr = oErr.CR_TrataErros(Err().Number, Err().Description, 0, "Gravação DIRF")
		Select Case vErr
			Case 4 : Resume 
			' With 5 the next statement is fGravaDirf = 0, so a skipped print is reported as
			' success.
			Case 5 : Resume Next
		End Select
		fGravaDirf = -1
		
		' Resume Sair clears the active error before leaving with -1.
		Resume Sair
	End Function
	
	
	Private Function fGravaOccor(ByRef pTpOrg As Short) As Short
		
		On Error GoTo Trata_Erro
		
		With oDrfOcor
			' A pTpOrg of 1 reads the key from the fih and tpp columns. Any other value reads it
			' from the beh columns.
			If pTpOrg = 1 Then
				.CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
				.NroFilial = dsethea.Fields("fihNroFilial").Value
				.CodRetencao = dsethea.Fields("tppCodRetencao").Value
				.CodPessoa = dsethea.Fields("fihCodPessoa").Value
			Else
				.CodEmpresa = dsethea.Fields("behCodEmpresa").Value
				.NroFilial = dsethea.Fields("behNroFilial").Value
				.CodRetencao = dsethea.Fields("behCodRetencao").Value
				.CodPessoa = dsethea.Fields("behCodBenefExt").Value
			End If
			
			' When BuscaChave returns True, nothing is saved, but lgOcorr is still set to 1 and 0
			' is returned.
			If .BuscaChave() Then
				lgOcorr = 1
				fGravaOccor = 0
				Exit Function
			Else
				If pTpOrg = 1 Then
					.CodTipoPessoa = dsethea.Fields("fihTipoPessoa").Value
					.CodAgrupMatr = dsethea.Fields("fihCodAgrupMatr").Value
					.NroMatrExterno = dsethea.Fields("fihNroMatrExterno").Value
					.NomeBenef = dsethea.Fields("mteNomeExtenso").Value
					
					.CodEmpresaAtu = dsethea.Fields("MteCodEmpresa").Value
					.NroFilialAtu = dsethea.Fields("mteNroFilial").Value
					.CodTipoPessoaAtu = dsethea.Fields("pesTipoPessoa").Value
					.NroMatrExternoAtu = dsethea.Fields("mteNroMatrExterno").Value
					
					.Ocorrencia = "CPF Inválido - Colaborador"
				Else
					' The beh branch stores empty strings where it has no column, and
					' behCodBenefExt fills both NroMatrExterno fields.
					.CodTipoPessoa = ""
					.CodAgrupMatr = ""
					.NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
					.NomeBenef = dsethea.Fields("behNomeBenef").Value
					
					.CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
					.NroFilialAtu = dsethea.Fields("behNroFilial").Value
					.CodTipoPessoaAtu = ""
					.NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value
					
					.Ocorrencia = "CPF Inválido - Benef.Externo"
				End If
				.Salva(1)
				
				' A true Retorno after Salva(1) returns -1 and leaves lgOcorr unchanged.
				If .Retorno Then
					fGravaOccor = -1
					Exit Function
				End If
			End If
		End With 
		
		lgOcorr = 1
		
		fGravaOccor = 0
		
Sair: 
		Exit Function
		
Trata_Erro: 
		Dim vErr As Short
		vErr = oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Ocorrências DIRF")
		Select Case vErr
			Case 4 : Resume 
			Case 5 : Resume Next
		End Select
		
		fGravaOccor = -1
		Resume Sair
	End Function
End Class
