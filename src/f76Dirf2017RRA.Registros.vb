' Writes the pipe-delimited DIRF lines for the RRA declaration and logs data problems as
' occurrence records. Each record builder puts one text line (IDREC, PSE, RRA, FIMDirf or the
' String6 filler) in a shared buffer and hands it to fGravaDirf. That writer trims the line and
' prints it to ArqMagto, which must already be open, and any -1 it returns is passed straight back
' up. fGeraReg3 only clears the shared totals. The two occurrence writers fill the shared oDrfOcor
' from the current dsethea row or from the saved previous-beneficiary values, and set lgOcorr once
' an occurrence exists.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2017RRA
	Inherits VBLibrary.VB6Form
	
#Region "Carrega Registro 2 e 9"
   ''' <summary>
   ''' Nothing assigns the Short result on the normal path, so it returns 0 on success only because
   ''' that is the default value.
   ''' </summary>
   Private Function fGeraReg3() As Short
      Dim i As Short
      Dim k As Short
      On Error GoTo Erro_Geracao
      
      vr_Tp2_Tot = 0
      
      ' Zeroes every cell of vtDirf from 1..13 by 1..260 so a new run starts clean. If vtDirf is
      ' dimensioned smaller, the index error goes to the handler.
      For i = 1 To 13
         For k = 1 To 260
            vtDirf(i, k) = 0
         Next k
      Next i
      
      
      Exit Function
Erro_Geracao: 
      ' CR_TrataErros picks the recovery. 4 retries the failing statement with Resume, 5 skips it
      ' with Resume Next, and any other answer falls through to return -1. Every function below
      ' uses the same pattern.
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg3 - " & cgcDecl)
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGeraReg3 = -1
      Exit Function
   End Function
	
	
   Private Function fGeraReg9() As Short
      On Error GoTo Erro_Geracao
      ' The closing record is only the String6(730, "9") filler. Like every other line it goes out
      ' through fGravaDirf, so it is trimmed too.
      RegDirf99.Dir99Fill01 = String6(730, "9")
      RegDirf99Tx = RegDirf99.Dir99Fill01
      If fGravaDirf(RegDirf99Tx) = -1 Then
         fGeraReg9 = -1
         Exit Function
      End If
      
      fGeraReg9 = 0
      Exit Function
Erro_Geracao: 
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg9")
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGeraReg9 = -1
      Exit Function
   End Function

   Private Function fGeraRegCodReceita(pCodRetencao As String) As Short
      On Error GoTo Erro_Geracao
		
      ' The "0000" mask pads the retention code to four digits, so 561 becomes IDREC|0561|.
      RegDirf01Tx = "IDREC|" & Format6(pCodRetencao, "0000", 0, 0) & "|"
      If fGravaDirf(RegDirf01Tx) = -1 Then
         fGeraRegCodReceita = -1
         Exit Function
      End If
		
      fGeraRegCodReceita = 0
      Exit Function
Erro_Geracao: 
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - CódigoReceita")
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGeraRegCodReceita = -1
      Exit Function
   End Function
	
	
   Private Function fGeraRegFimDirf() As Short
      On Error GoTo Erro_Geracao
		
      ' This line takes no data, and nothing here checks that it is written after every other
      ' record.
      RegDirf01Tx = "FIMDirf|"
      If fGravaDirf(RegDirf01Tx) = -1 Then
         fGeraRegFimDirf = -1
         Exit Function
      End If
		
      fGeraRegFimDirf = 0
      Exit Function
Erro_Geracao: 
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Registro Final")
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGeraRegFimDirf = -1
      Exit Function
   End Function
	
	
   Private Function fGeraRegIndPagPlanoPrivAssMed() As Short
      On Error GoTo Erro_Geracao
		
      ' A fixed line with no data fields; each call writes the same text.
      RegDirf01Tx = "PSE|"
      If fGravaDirf(RegDirf01Tx) = -1 Then
         fGeraRegIndPagPlanoPrivAssMed = -1
         Exit Function
      End If
		
      fGeraRegIndPagPlanoPrivAssMed = 0
      Exit Function
Erro_Geracao: 
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGeraRegIndPagPlanoPrivAssMed = -1
      Exit Function
   End Function
	
   Private Function fGeraRegIndPagRRA() As Short
      Dim b As String
      b = ""
      On Error GoTo Erro_Geracao
		
      RegDirf01Tx = "RRA|"
      ' Fields are joined in a fixed order, each followed by a pipe, and are written exactly as
      ' oDrfRRA holds them.
      RegDirf01Tx = RegDirf01Tx & oDrfRRA.DeclPagador & "|"
      RegDirf01Tx = RegDirf01Tx & oDrfRRA.NroProcesso & "|"
      RegDirf01Tx = RegDirf01Tx & oDrfRRA.IdTpAdv & "|"
      RegDirf01Tx = RegDirf01Tx & oDrfRRA.InscrAdv & "|"
      RegDirf01Tx = RegDirf01Tx & oDrfRRA.NomeAdv & "|"
		
      ' Strips the decimal separator whatever character the locale uses. For example, 1234.5
      ' formats as 00000001234.50; the left 11 characters give 00000001234 and the right 2 give
      ' 50. So b becomes 0000000123450 before fFmtVlr13x2 is applied.
      b = VB.Left(Format6(oDrfRRA.VrPgAdv, "00000000000.00", 0, 0), 11) & VB.Right(Format6(oDrfRRA.VrPgAdv, "00000000000.00", 0, 0), 2)
      b = fFmtVlr13x2(b)
      RegDirf01Tx = RegDirf01Tx & b & "|"
		
      If fGravaDirf(RegDirf01Tx) = -1 Then
         fGeraRegIndPagRRA = -1
         Exit Function
      End If
      fGeraRegIndPagRRA = 0
      Exit Function
Erro_Geracao: 
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGeraRegIndPagRRA = -1
      Exit Function
   End Function
	
   Private Function fGravaDirf(pRegDirfTx As String) As Short
      Dim r As String
      r = ""
      On Error GoTo Erro_Trata
      ' Trim drops leading and trailing spaces, so padding at either end of a record never reaches
      ' the file.
      r = Trim(pRegDirfTx)
      VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, r)
      fGravaDirf = 0
      Exit Function
         
Erro_Trata: 
      Select Case oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGravaDirf = -1
      ' Resuming to the label clears the active error before the function leaves with -1.
      Resume Grv_fim
Grv_fim: 
   End Function
	
   Private Function fGravaOccor(pTpOrg As Short) As Short
      On Error GoTo Erro_Geracao
		
      Dim oOcor As oDirfOcorrencia
      ' Company, branch, retention code and person are set before BuscaChave. BuscaChave takes no
      ' arguments, so it can only use what is already on the object.
      oOcor = oDrfOcor
		
      ' A pTpOrg of 1 reads the employee columns (fih, mte, pes). Any other value reads the
      ' external beneficiary columns (beh), so the dsethea row must come from the matching query.
      If pTpOrg = 1 Then
         oOcor.CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
         oOcor.NroFilial = dsethea.Fields("fihNroFilial").Value
         oOcor.CodRetencao = dsethea.Fields("tppCodRetencao").Value
         oOcor.CodPessoa = dsethea.Fields("fihCodPessoa").Value
      Else
         oOcor.CodEmpresa = dsethea.Fields("behCodEmpresa").Value
         oOcor.NroFilial = dsethea.Fields("behNroFilial").Value
         oOcor.CodRetencao = dsethea.Fields("behCodRetencao").Value
         oOcor.CodPessoa = dsethea.Fields("behCodBenefExt").Value
			
      End If
      ' An occurrence already stored under this key is not saved again. The function still sets
      ' lgOcorr and returns 0, so repeated calls for one person add no second row.
      If oOcor.BuscaChave Then
         lgOcorr = 1
         fGravaOccor = 0
         Exit Function
      Else
         If pTpOrg = 1 Then
            oOcor.CodTipoPessoa = dsethea.Fields("fihTipoPessoa").Value
            oOcor.CodAgrupMatr = dsethea.Fields("fihCodAgrupMatr").Value
            oOcor.NroMatrExterno = dsethea.Fields("fihNroMatrExterno").Value
            oOcor.NomeBenef = dsethea.Fields("mteNomeExtenso").Value
            oOcor.CodEmpresaAtu = dsethea.Fields("MteCodEmpresa").Value
            oOcor.NroFilialAtu = dsethea.Fields("mteNroFilial").Value
            oOcor.CodTipoPessoaAtu = dsethea.Fields("pesTipoPessoa").Value
            oOcor.NroMatrExternoAtu = dsethea.Fields("mteNroMatrExterno").Value
            oOcor.Ocorrencia = "CPF Inválido - Colaborador"
         Else
            ' External beneficiaries have no person type or grouping, so those fields are blank.
            ' The beneficiary code fills both external registration fields.
            oOcor.CodTipoPessoa = ""
            oOcor.CodAgrupMatr = ""
            oOcor.NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
            oOcor.NomeBenef = dsethea.Fields("behNomeBenef").Value
            oOcor.CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
            oOcor.NroFilialAtu = dsethea.Fields("behNroFilial").Value
            oOcor.CodTipoPessoaAtu = ""
            oOcor.NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value
            oOcor.Ocorrencia = "CPF Inválido - Benef.Externo"
         End If
         ' A true Retorno after Salva(1) counts as a failed save: the function returns -1 without
         ' setting lgOcorr.
         oOcor.Salva(1)
         If oOcor.Retorno Then
            fGravaOccor = -1
            Exit Function
         End If
      End If
		
      oOcor = Nothing
		
      lgOcorr = 1
      fGravaOccor = 0
      Exit Function
Erro_Geracao: 
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Ocorrências DIRF")
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGravaOccor = -1
      Resume Grv_fim
Grv_fim: 
   End Function

   ''' <summary>
   ''' Works like fGravaOccor, but takes the key and name from the module-level values saved for the
   ''' previous beneficiary and the message text from the caller. It is declared without a type, so
   ''' its 0 or -1 comes back as Object.
   ''' </summary>
   Private Function fGravaOccorDepPAlim(pMens As String)
      On Error GoTo Erro_Geracao
		
      Dim oOcor As oDirfOcorrencia
		
      oOcor = oDrfOcor
      oOcor.CodEmpresa = sCodEmp
      oOcor.NroFilial = filialAnt
      oOcor.CodRetencao = codRetAnt
      oOcor.CodPessoa = codPesAnt
      If oOcor.BuscaChave Then
         lgOcorr = 1
         fGravaOccorDepPAlim = 0
         Exit Function
      Else
         oOcor.CodTipoPessoa = ""
         oOcor.CodAgrupMatr = ""
         oOcor.NroMatrExterno = matrExtAnt
         oOcor.NomeBenef = nomeAnt
         oOcor.CodEmpresaAtu = sCodEmp
         oOcor.NroFilialAtu = filialAnt
         oOcor.CodTipoPessoaAtu = ""
         oOcor.NroMatrExternoAtu = matrExtAnt
         oOcor.Ocorrencia = pMens
         ' The caller's pMens becomes the occurrence text, so one routine serves every dependent
         ' or alimony message.
         oOcor.Salva(1)
         If oOcor.Retorno Then
            fGravaOccorDepPAlim = -1
            Exit Function
         End If
      End If
		
      oOcor = Nothing
		
      lgOcorr = 1
      fGravaOccorDepPAlim = 0
      Exit Function
Erro_Geracao: 
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Ocorrências DIRF Pensão Alimentícia")
         Case Is = 4
            Resume
         Case Is = 5
            Resume Next
      End Select
      fGravaOccorDepPAlim = -1
      Resume Grv_fim
Grv_fim: 
   End Function
#End Region
End Class
