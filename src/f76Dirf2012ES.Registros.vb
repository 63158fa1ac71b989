Partial Friend Class f76Dirf2012ES
	Inherits VBLibrary.VB6Form


    '-------------------------------------------------------------------------------
    Private Function fGeraReg3() As Short

        On Error GoTo Trata_Erro

        'Se for Estimativa, zera o total e armazena 0 (zero)
        'nas primeiras 30 colunas das linhas 1 a 13
        If opSitEst(3).Value And vtSitEst(filial_ant) = "E" Then
            vr_Tp2_Tot = 0

            ' Only rows 1 to 13 and columns 1 to 30 are zeroed. Index 0 and columns past 30 keep
            ' their values. vtDirf must be at least 13 by 30, or the error handler runs.
            For i As Short = 1 To 13
                For j As Short = 1 To 30
                    vtDirf(i, j) = 0
                Next
            Next
        End If

        Exit Function

Trata_Erro:
        Dim iNextCRErrT = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
        ' A result of 4 retries the failing statement and 5 continues after it. Any other result
        ' falls through and returns -1.
        Select Case iNextCRErrT
            Case 4 : Resume
                 '------ Tratamento de erro nesta rotina apresenta interferência 
                 '------ no calculo do percentual de evolução, então deve retornar 
                 '------ sem saída forçada deste ponto (Liberar Execução)
            Case 5 : Resume Next
        End Select
        fGeraReg3 = -1

    End Function

    '------------------------------------------------------------------------------------
    Private Function fGeraReg9() As Short

        On Error GoTo Trata_Erro

        '--- Gera registro 99 - Finalizador
        RegDirf99.Dir99Fill01 = VBLibrary.VB6Methods.String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01
        If fGravaDirf(RegDirf99Tx) = -1 Then fGeraReg9 = -1 Else fGeraReg9 = 0
        Exit Function

Trata_Erro:
        Dim iNextCRErrT = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
        Select Case iNextCRErrT
            Case 4 : Resume
                 '------ Tratamento de erro nesta rotina apresenta interferência 
                 '------ no calculo do percentual de evolução, então deve retornar 
                 '------ sem saída forçada deste ponto (Liberar Execução)
            Case 5 : Resume Next
        End Select
        fGeraReg9 = -1

    End Function

    '------------------------------------------------------------------------------------
    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short

        On Error GoTo Trata_Erro

        ' Pads the code to four digits, so "561" gives "IDREC|0561|". Both branches return, so the
        ' handler below is reached only on error.
        RegDirf01Tx = "IDREC|" & VBLibrary.VB6Methods.Format6(pCodRetencao, "0000") & "|"
        If fGravaDirf(RegDirf01Tx) = -1 Then Return -1 Else Return 0

Trata_Erro:
        Dim iNextCRErrT = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
        Select Case iNextCRErrT
            Case 4 : Resume
                 '------ Tratamento de erro nesta rotina apresenta interferência 
                 '------ no calculo do percentual de evolução, então deve retornar 
                 '------ sem saída forçada deste ponto (Liberar Execução)
            Case 5 : Resume Next
        End Select
        Return -1

    End Function

    '------------------------------------------------------------------------------------
    Private Function fGeraRegFimDirf() As Short

        On Error GoTo Trata_Erro

        RegDirf01Tx = "FIMDirf|"
        If fGravaDirf(RegDirf01Tx) = -1 Then fGeraRegFimDirf = -1 Else fGeraRegFimDirf = 0
        Exit Function

Trata_Erro:
        Dim iNextCRErrT = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
        Select Case iNextCRErrT
            Case 4 : Resume
                 '------ Tratamento de erro nesta rotina apresenta interferência 
                 '------ no calculo do percentual de evolução, então deve retornar 
                 '------ sem saída forçada deste ponto (Liberar Execução)
            Case 5 : Resume Next
        End Select
        fGeraRegFimDirf = -1

    End Function

    '------------------------------------------------------------------------------------
    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short

        On Error GoTo Trata_Erro

        RegDirf01Tx = "PSE|"
        If fGravaDirf(RegDirf01Tx) = -1 Then fGeraRegIndPagPlanoPrivAssMed = -1 Else fGeraRegIndPagPlanoPrivAssMed = 0
        Exit Function

Trata_Erro:
        Dim iNextCRErrT = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
        Select Case iNextCRErrT
            Case 4 : Resume
                 '------ Tratamento de erro nesta rotina apresenta interferência 
                 '------ no calculo do percentual de evolução, então deve retornar 
                 '------ sem saída forçada deste ponto (Liberar Execução)
            Case 5 : Resume Next
        End Select
        fGeraRegIndPagPlanoPrivAssMed = -1

    End Function

    '------------------------------------------------------------------------------------
    'Grava uma linha no arquivo da DIRF
    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short

        Dim sDirfLinha As String = ""

        On Error GoTo Trata_Erro

        ' Leading and trailing spaces are dropped, so a line written here never starts or ends
        ' with blanks.
        sDirfLinha = Trim(pRegDirfTx)

        VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, sDirfLinha)
        fGravaDirf = 0
Siga:
        Exit Function

Trata_Erro:
        Dim iNextCRErrT = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
        Select Case iNextCRErrT
            Case 4 : Resume
             '------ Tratamento de erro nesta rotina apresenta interferência 
             '------ no calculo do percentual de evolução, então deve retornar 
             '------ sem saída forçada deste ponto (Liberar Execução)
            Case 5 : Resume Next
        End Select
        fGravaDirf = -1
        ' Resume Siga clears the pending error before the function leaves with -1.
        Resume Siga

    End Function

    '------------------------------------------------------------------------------------
    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

        Dim oDrfOcorr As oDirfOcorrencia

        On Error GoTo Trata_Erro

        oDrfOcorr = oDrfOcor

        ' A pTpOrg of 1 reads the employee columns (fih, mte, pes). Any other value reads the
        ' external beneficiary columns (beh). dsethea must already sit on the row being logged.
        If pTpOrg = 1 Then
            oDrfOcorr.CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
            oDrfOcorr.NroFilial = dsethea.Fields("fihNroFilial").Value
            oDrfOcorr.CodRetencao = dsethea.Fields("tppCodRetencao").Value
            oDrfOcorr.CodPessoa = dsethea.Fields("fihCodPessoa").Value
        Else
            oDrfOcorr.CodEmpresa = dsethea.Fields("behCodEmpresa").Value
            oDrfOcorr.NroFilial = dsethea.Fields("behNroFilial").Value
            oDrfOcorr.CodRetencao = dsethea.Fields("behCodRetencao").Value
            oDrfOcorr.CodPessoa = dsethea.Fields("behCodBenefExt").Value
        End If

        ' An occurrence already stored under this key is not saved again. lgOcorr is still set, so
        ' the caller knows an occurrence exists.
        If oDrfOcorr.BuscaChave() Then
            lgOcorr = 1
            Return 0
        Else
            If pTpOrg = 1 Then
                oDrfOcorr.CodTipoPessoa = dsethea.Fields("fihTipoPessoa").Value
                oDrfOcorr.CodAgrupMatr = dsethea.Fields("fihCodAgrupMatr").Value
                oDrfOcorr.NroMatrExterno = dsethea.Fields("fihNroMatrExterno").Value
                oDrfOcorr.NomeBenef = dsethea.Fields("mteNomeExtenso").Value
                oDrfOcorr.CodEmpresaAtu = dsethea.Fields("MteCodEmpresa").Value
                oDrfOcorr.NroFilialAtu = dsethea.Fields("mteNroFilial").Value
                oDrfOcorr.CodTipoPessoaAtu = dsethea.Fields("pesTipoPessoa").Value
                oDrfOcorr.NroMatrExternoAtu = dsethea.Fields("mteNroMatrExterno").Value
                oDrfOcorr.Ocorrencia = "CPF Inválido - Colaborador"
            Else
                ' External beneficiaries have no person type or grouping, so those fields are
                ' saved empty rather than read from the record.
                oDrfOcorr.CodTipoPessoa = ""
                oDrfOcorr.CodAgrupMatr = ""
                oDrfOcorr.NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
                oDrfOcorr.NomeBenef = dsethea.Fields("behNomeBenef").Value
                oDrfOcorr.CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
                oDrfOcorr.NroFilialAtu = dsethea.Fields("behNroFilial").Value
                oDrfOcorr.CodTipoPessoaAtu = ""
                oDrfOcorr.NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value
                oDrfOcorr.Ocorrencia = "CPF Inválido - Benef.Externo"
            End If

            oDrfOcorr.Salva(1)

            ' When the save fails, the function returns -1 without setting lgOcorr.
            If oDrfOcorr.Retorno <> 0 Then
                fGravaOccor = -1
                Exit Function
            End If

            oDrfOcorr = Nothing

            lgOcorr = 1
            fGravaOccor = 0
        End If
Siga:
        Exit Function

Trata_Erro:
        Dim iNextCRErrT = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
        Select Case iNextCRErrT
            Case 4 : Resume
             '------ Tratamento de erro nesta rotina apresenta interferência 
             '------ no calculo do percentual de evolução, então deve retornar 
             '------ sem saída forçada deste ponto (Liberar Execução)
            Case 5 : Resume Next
        End Select
        fGravaOccor = -1
        Resume Siga

    End Function
End Class
