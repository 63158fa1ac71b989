' Writes pipe-delimited record lines to the open output file ArqMagto and logs problem cases as
' occurrence records. Each record builder composes its text in a shared RegDirf variable and hands
' it to fGravaDirf, which trims and prints the line; the builder returns -1 when that call fails.
' fGeraReg3 only clears the vtDirf accumulator grid and vr_Tp2_Tot. fGravaOccor and
' fGravaOccorDepPAlim fill the shared oDrfOcor object, save it only when its key is not found, and
' set lgOcorr to 1. Every function sends errors to CR_TrataErros, where 4 retries the failing
' statement, 5 skips it, and any other answer returns -1.
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods

Partial Friend Class f76Dirf2016RRA
	Inherits VBLibrary.VB6Form
#Region " Windows Form Designer generated code "
#End Region
	
	'------------------------------------------------------------------------------------
	
	'UPGRADE_WARNING: Lower bound of array vtDirf was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-D669-47EF-AE05-E56879C57CB6"'
	
	'-----------------------------------------------------------------------------------------------
	Private Function fGeraReg3() As Short
		'-----------------------------------------------------------------------------------------------
		Dim lCodErr As Short
		
		On Error GoTo ErrorHandler
		' Resets the running total together with the grid, so values from an earlier pass cannot
		' carry into the next one.
		vr_Tp2_Tot = 0
		' Clears rows 1 to 13 and columns 1 to 260; index 0 of either dimension is left as it was
		' by these loops.
		For lCodErr = 1 To 13 'w150308
			Dim lCol As Short
			For lCol = 1 To 260
				vtDirf(lCodErr, lCol) = 0
			Next 
		Next 
		
		Exit Function
' Handler shape shared by every function here: code 4 resumes at the failing statement, code 5
' resumes after it, and any other code falls through to return -1.
ErrorHandler: 
		lCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg3 - " & cgcDecl)
		Select Case lCodErr
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraReg3 = -1
	End Function
	'-----------------------------------------------------------------------------------------------
	Private Function fGeraReg9() As Short
		'-----------------------------------------------------------------------------------------------
		Dim lCodErr, lRetFunc As Short
		On Error GoTo ErrorHandler
		' Builds the filler field with String6 from a length of 730 and the character "9", then
		' writes it out as one whole line.
		RegDirf99.Dir99Fill01 = String6(730, "9")
		RegDirf99Tx = RegDirf99.Dir99Fill01
		lRetFunc = fGravaDirf(RegDirf99Tx)
		If lRetFunc = -1 Then
			fGeraReg9 = -1
			Exit Function
		End If
		
		Exit Function
ErrorHandler: 
		lCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg9")
		Select Case lCodErr
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraReg9 = -1
	End Function
	'-----------------------------------------------------------------------------------------------
	Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short
		'-----------------------------------------------------------------------------------------------
		' Definição do Registro 01 - Identificação do Código de Receita
		Dim lCodErr, lRetFunc As Short
		On Error GoTo ErrorHandler
		' Produces a line of the form IDREC|code|, with the retention code passed through Format6
		' using a four-digit "0000" pattern.
		RegDirf01Tx = "IDREC|" & Format6(pCodRetencao, "0000") & "|"
		lRetFunc = fGravaDirf(RegDirf01Tx)
		If lRetFunc = -1 Then
			fGeraRegCodReceita = -1
			Exit Function
		End If
		
		Exit Function
ErrorHandler: 
		lCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - CódigoReceita")
		Select Case lCodErr
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraRegCodReceita = -1
	End Function
	'-----------------------------------------------------------------------------------------------
	Private Function fGeraRegFimDirf() As Short
		'-----------------------------------------------------------------------------------------------
		' Definição do Registro 
		Dim lCodErr, lRetFunc As Short
		On Error GoTo ErrorHandler
		' Closing marker line; it carries no data fields, only the tag and its trailing pipe.
		RegDirf01Tx = "FIMDirf|"
		lRetFunc = fGravaDirf(RegDirf01Tx)
		If lRetFunc = -1 Then
			fGeraRegFimDirf = -1
			Exit Function
		End If
		Exit Function
ErrorHandler: 
		lCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Registro Final")
		Select Case lCodErr
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraRegFimDirf = -1
	End Function
	'-----------------------------------------------------------------------------------------------
	Private Function fGeraRegIndPagPlanoPrivAssMed() As Short
		'-----------------------------------------------------------------------------------------------
		' Definição do Registro 01 - Identificador de Registro de Pagamentos a Plano Privado de Saúde
		Dim lRetFunc, lCodErr As Short
		On Error GoTo ErrorHandler
		' Header line with no fields of its own; the plan payment lines that follow are written by
		' other callers.
		RegDirf01Tx = "PSE|"
		lRetFunc = fGravaDirf(RegDirf01Tx)
		If lRetFunc = -1 Then
			fGeraRegIndPagPlanoPrivAssMed = -1
			Exit Function
		End If
		
		Exit Function
ErrorHandler: 
		lCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
		Select Case lCodErr
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraRegIndPagPlanoPrivAssMed = -1
	End Function
	'------------------------------------------------------------------------------------
	Private Function fGeraRegIndPagRRA() As Short
		'------------------------------------------------------------------------------------
		Dim lCpl_Tmp As String
		Dim lCodErr, lRetFunc As Short
		lCpl_Tmp = ""
		On Error GoTo ErrorHandler
		RegDirf01Tx = "RRA|"
		
		' Fields come from oDrfRRA in a fixed order, each closed by a pipe, so the order of these
		' appends is the field order in the output line.
		RegDirf01Tx = RegDirf01Tx & oDrfRRA.DeclPagador & "|"
		RegDirf01Tx = RegDirf01Tx & oDrfRRA.NroProcesso & "|"
		RegDirf01Tx = RegDirf01Tx & oDrfRRA.IdTpAdv & "|"
		RegDirf01Tx = RegDirf01Tx & oDrfRRA.InscrAdv & "|"
		RegDirf01Tx = RegDirf01Tx & oDrfRRA.NomeAdv & "|"
		' Joins the first 11 and the last 2 characters of the "00000000000.00" pattern, which
		' drops the separator; for example 1234.5 gives 00000001234.50 and then 0000000123450. The
		' split only lines up when the formatted value has exactly 11 integer digits and a
		' one-character separator.
		lCpl_Tmp = Strings.Left(Format6(oDrfRRA.VrPgAdv, "00000000000.00"), 11) & Strings.Right(Format6(oDrfRRA.VrPgAdv, "00000000000.00"), 2)
		' The 13-digit string is passed through fFmtVlr13x2 before it is appended as the last
		' field.
		lCpl_Tmp = fFmtVlr13x2(lCpl_Tmp)
		RegDirf01Tx = RegDirf01Tx & lCpl_Tmp & "|"
		
		lRetFunc = fGravaDirf(RegDirf01Tx)
		If lRetFunc = -1 Then
			fGeraRegIndPagRRA = -1
			Exit Function
		End If
		Exit Function
ErrorHandler: 
		lCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
		Select Case lCodErr
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraRegIndPagRRA = -1
	End Function
	'-----------------------------------------------------------------------------------------------
	Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short
		'-----------------------------------------------------------------------------------------------
		Dim lRegDirfTx As String
		lRegDirfTx = ""
		On Error GoTo ErrorHandler
		' Trim removes leading and trailing spaces, so callers may pass padded text without that
		' padding reaching the file.
		lRegDirfTx = Trim(pRegDirfTx)
		FilePrintLine6(ArqMagto, lRegDirfTx)
		fGravaDirf = 0
		Exit Function
ErrorHandler: 
		' The handler's answer is stored straight into the return value; on answer 5 the failed
		' print is skipped, execution continues at the next statement, and the function reports 0.
		fGravaDirf = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
		Select Case fGravaDirf
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGravaDirf = -1
		' Resume Exit_ clears the pending error while keeping the -1 result already set.
		Resume Exit_
Exit_: 
	End Function
	'------------------------------------------------------------------------------------
	Private Function fGravaOccor(ByVal pTpOrg As Short) As Short
		'------------------------------------------------------------------------------------
		Dim oOcor As oDirfOcorrencia
		Dim lCodErr As Short
		On Error GoTo ErrorHandler
		' Later field assignments go through oOcor, which is assigned from the shared oDrfOcor.
		oOcor = oDrfOcor
		' pTpOrg 1 reads the employee columns (fih prefix); any other value reads the external
		' beneficiary columns (beh prefix). A DBNull in any of these columns makes the CStr,
		' CShort or CInt conversion raise an error, which goes to the handler.
		If pTpOrg = 1 Then
			oOcor.CodEmpresa = CStr(dsethea.Fields("fihCodEmpresa").Value)
			oOcor.NroFilial = CShort(dsethea.Fields("fihNroFilial").Value)
			oOcor.CodRetencao = CStr(dsethea.Fields("tppCodRetencao").Value)
			oOcor.CodPessoa = CInt(dsethea.Fields("fihCodPessoa").Value)
		Else
			'Benef. Externo
			oOcor.CodEmpresa = CStr(dsethea.Fields("behCodEmpresa").Value)
			oOcor.NroFilial = CShort(dsethea.Fields("behNroFilial").Value)
			oOcor.CodRetencao = CStr(dsethea.Fields("behCodRetencao").Value)
			oOcor.CodPessoa = CInt(dsethea.Fields("behCodBenefExt").Value)
		End If
		' When BuscaChave finds the key, nothing is saved, but lgOcorr is still set and the result
		' is 0.
		If oOcor.BuscaChave Then
			lgOcorr = 1
			fGravaOccor = 0
			Exit Function
		Else
			If pTpOrg = 1 Then
				oOcor.CodTipoPessoa = CStr(dsethea.Fields("fihTipoPessoa").Value)
				oOcor.CodAgrupMatr = CStr(dsethea.Fields("fihCodAgrupMatr").Value)
				oOcor.NroMatrExterno = CInt(dsethea.Fields("fihNroMatrExterno").Value)
				oOcor.NomeBenef = CStr(dsethea.Fields("mteNomeExtenso").Value)
				oOcor.CodEmpresaAtu = CStr(dsethea.Fields("MteCodEmpresa").Value)
				oOcor.NroFilialAtu = CShort(dsethea.Fields("mteNroFilial").Value)
				oOcor.CodTipoPessoaAtu = CStr(dsethea.Fields("pesTipoPessoa").Value)
				oOcor.NroMatrExternoAtu = CInt(dsethea.Fields("mteNroMatrExterno").Value)
				' The occurrence text tells the two sources apart.
				oOcor.Ocorrencia = "CPF Inválido - Colaborador"
			Else
				' External beneficiaries have no person type or grouping, so those fields are
				' saved empty and the beneficiary code stands in for both registration numbers.
				oOcor.CodTipoPessoa = ""
				oOcor.CodAgrupMatr = ""
				oOcor.NroMatrExterno = CInt(dsethea.Fields("behCodBenefExt").Value)
				oOcor.NomeBenef = CStr(dsethea.Fields("behNomeBenef").Value)
				oOcor.CodEmpresaAtu = CStr(dsethea.Fields("behCodEmpresa").Value)
				oOcor.NroFilialAtu = CShort(dsethea.Fields("behNroFilial").Value)
				oOcor.CodTipoPessoaAtu = ""
				oOcor.NroMatrExternoAtu = CInt(dsethea.Fields("behCodBenefExt").Value)
				oOcor.Ocorrencia = "CPF Inválido - Benef.Externo"
			End If
			oOcor.Salva(1)
			' A true Retorno after Salva is treated as failure; lgOcorr is then not set.
			If oOcor.Retorno Then
				fGravaOccor = -1
				Exit Function
			End If
			oOcor = Nothing
		End If
		lgOcorr = 1
		fGravaOccor = 0
		
		Exit Function
ErrorHandler: 
		lCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Ocorrências DIRF")
		Select Case lCodErr
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGravaOccor = -1
		Resume Exit_
Exit_: 
	End Function
	'------------------------------------------------------------------------------------
	Private Function fGravaOccorDepPAlim(ByVal pMens As String)
		'------------------------------------------------------------------------------------
		Dim oOcor As oDirfOcorrencia
		Dim lCodErr As Short
		On Error GoTo ErrorHandler
		' All key and name values come from class-level fields (sCodEmp, filialAnt, codRetAnt,
		' codPesAnt, matrExtAnt, nomeAnt), so the caller must load them with the record to log
		' before calling.
		oOcor = oDrfOcor
		oOcor.CodEmpresa = sCodEmp
		oOcor.NroFilial = filialAnt
		oOcor.CodRetencao = codRetAnt
		oOcor.CodPessoa = codPesAnt
		' The same key check as fGravaOccor: an existing record only sets the flag and returns 0.
		If oOcor.BuscaChave Then
			lgOcorr = 1
			fGravaOccorDepPAlim = 0
			Exit Function
		Else
			oOcor.CodTipoPessoa = ""
			oOcor.CodAgrupMatr = ""
			oOcor.NroMatrExterno = CInt(matrExtAnt)
			oOcor.NomeBenef = nomeAnt
			oOcor.CodEmpresaAtu = sCodEmp
			oOcor.NroFilialAtu = CShort(filialAnt)
			oOcor.CodTipoPessoaAtu = ""
			oOcor.NroMatrExternoAtu = CInt(matrExtAnt)
			' The caller-supplied message becomes the occurrence text, so one routine serves every
			' message about this kind of record.
			oOcor.Ocorrencia = pMens
			oOcor.Salva(1)
			If oOcor.Retorno Then
				fGravaOccorDepPAlim = -1
				Exit Function
			End If
			oOcor = Nothing
		End If
		lgOcorr = 1
		fGravaOccorDepPAlim = 0
		
		Exit Function
ErrorHandler: 
		lCodErr = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Ocorrências DIRF Pensão Alimentícia")
		Select Case lCodErr
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		' After the -1 result is set, Resume Exit_ clears the error and leaves the function.
		fGravaOccorDepPAlim = -1
		Resume Exit_
Exit_: 
	End Function
	
End Class
