' Writes the lines of a DIRF output file and logs invalid-CPF occurrences. Each record generator
' builds one text line in a shared buffer (RegDirf01Tx or RegDirf99Tx) and passes it to
' fGravaDirf, which writes it to the already open ArqMagto. fGeraReg3 writes nothing and only
' zeroes the shared accumulators. fGravaOccor reads the current row of dsethea and stores an
' occurrence through oDrfOcor. Every function returns 0 on success or -1 on failure, and each one
' sends errors through oErr.CR_TrataErros.
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports CR77Lib

Partial Friend Class f76Dirf2013ES
    Inherits VB6Form

    ''' <summary>
    ''' Sets vr_Tp2_Tot to zero and zeroes every cell of vtDirf in rows 1 to 13 and columns 1 to 40,
    ''' so the next accumulation starts from zero.
    ''' </summary>
    Private Function fGeraReg3() As Short
        Dim lRet As Short
        Dim col As Short

        On Error GoTo TrataErro

        vr_Tp2_Tot = 0

        For lRet = 1 To 13
            For col = 1 To 40
                vtDirf(lRet, col) = 0

            Next col
        Next lRet
        Return 0

TrataErro:
        ' This handler pattern repeats in every function here. A result of 4 retries the failing
        ' statement, 5 continues after it, and any other value falls through so the function
        ' returns -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg3 = -1
    End Function

    Private Function fGeraReg9() As Short

        On Error GoTo TrataErro

        ' The closing record is 730 "9" characters, all placed in the Dir99Fill01 field before the
        ' text is copied out for writing.
        RegDirf99.Dir99Fill01 = String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01

        'Gravar Registro99
        If fGravaDirf(RegDirf99Tx) = -1 Then
            fGeraReg9 = -1
        Else
            Return 0
        End If
        Exit Function

TrataErro:
        Dim xx As Short
        xx = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
        Select Case xx
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg9 = -1
    End Function
    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short

        On Error GoTo TrataErro

        ' The "0000" mask left-pads the retention code to four digits, so a code of 561 produces
        ' the line IDREC|0561|.
        RegDirf01Tx = "IDREC|" & Format6(pCodRetencao, "0000", 0, 0) & "|"

        'Gravar Registro01
        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraRegCodReceita = -1
        Else
            Return 0
        End If
        Exit Function

TrataErro:
        Dim xx As Short
        xx = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
        Select Case xx
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegCodReceita = -1
    End Function
    Private Function fGeraRegFimDirf() As Short

        On Error GoTo TrataErro

        ' A fixed trailer line with no data fields.
        RegDirf01Tx = "FIMDirf|"

        'Gravar Registro01
        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraRegFimDirf = -1
        Else
            Return 0
        End If
        Exit Function

TrataErro:
        Dim xx As Short
        xx = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
        Select Case xx
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegFimDirf = -1
    End Function
    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short

        On Error GoTo TrataErro

        ' A bare marker line with no fields. Any detail lines for the section must be written
        ' after it by the caller.
        RegDirf01Tx = "PSE|"

        'Gravar Registro01
        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraRegIndPagPlanoPrivAssMed = -1
        Else
            Return 0
        End If
        Exit Function

TrataErro:
        Dim xx As Short
        xx = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
        Select Case xx
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegIndPagPlanoPrivAssMed = -1
    End Function
    ''' <summary>
    ''' Every record generator writes through this function, one line per call. ArqMagto must
    ''' already be open for output.
    ''' </summary>
    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short
        Dim k As Short
        Dim sLinhaArqTx As String = ""

        On Error GoTo TrataErro

        ' Trim removes leading and trailing spaces before the line is printed. Spaces inside the
        ' line are kept.
        sLinhaArqTx = Trim(pRegDirfTx)

        FilePrintLine6(ArqMagto, sLinhaArqTx)

        fGravaDirf = 0
Saida:
        Exit Function
TrataErro:
        k = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
        Select Case k
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        ' Resume Saida is needed here: it clears the error state before the function returns -1.
        fGravaDirf = -1
        ' Resume Saida leaves the handler so the error is cleared before the function returns -1.
        Resume Saida
    End Function

    ''' <summary>
    ''' Records an "invalid CPF" occurrence for the current dsethea row. It returns 0 when the
    ''' occurrence is stored or already exists, and -1 if saving fails.
    ''' </summary>
    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short
        Dim k As Short

        Dim vOcor As oDirfOcorrencia

        On Error GoTo TrataErro
    
        vOcor = oDrfOcor
    
        ' A pTpOrg of 1 reads the employee columns with the fih prefix. Any other value reads the
        ' external-beneficiary columns with the beh prefix.
        If pTpOrg = 1 Then 'Colaborador
            vOcor.CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
            vOcor.NroFilial = dsethea.Fields("fihNroFilial").Value
            vOcor.CodRetencao = dsethea.Fields("tppCodRetencao").Value
            vOcor.CodPessoa = dsethea.Fields("fihCodPessoa").Value
        Else 'Beneficiários Externos
            vOcor.CodEmpresa = dsethea.Fields("behCodEmpresa").Value
            vOcor.NroFilial = dsethea.Fields("behNroFilial").Value
            vOcor.CodRetencao = dsethea.Fields("behCodRetencao").Value
            vOcor.CodPessoa = dsethea.Fields("behCodBenefExt").Value
        End If
    
        ' When BuscaChave finds this company, branch, retention code and person key, nothing is
        ' saved, so repeated calls do not create duplicates. lgOcorr is still set to 1.
        If vOcor.BuscaChave Then
            lgOcorr = 1
            fGravaOccor = 0
            Exit Function
        End If
    
        If pTpOrg = 1 Then 'Colaborador
            vOcor.CodTipoPessoa = dsethea.Fields("fihTipoPessoa").Value
            vOcor.CodAgrupMatr = dsethea.Fields("fihCodAgrupMatr").Value
            vOcor.NroMatrExterno = dsethea.Fields("fihNroMatrExterno").Value
            vOcor.NomeBenef = dsethea.Fields("mteNomeExtenso").Value
            vOcor.CodEmpresaAtu = dsethea.Fields("MteCodEmpresa").Value
            vOcor.NroFilialAtu = dsethea.Fields("mteNroFilial").Value
            vOcor.CodTipoPessoaAtu = dsethea.Fields("pesTipoPessoa").Value
            vOcor.NroMatrExternoAtu = dsethea.Fields("mteNroMatrExterno").Value
            vOcor.Ocorrencia = "CPF Inválido - Colaborador"
        Else 'Beneficiários Externos
            ' External beneficiaries have no person type or matricula group, so these fields are
            ' stored as empty strings. The beneficiary code doubles as the matricula.
            vOcor.CodTipoPessoa = ""
            vOcor.CodAgrupMatr = ""
            vOcor.NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
            vOcor.NomeBenef = dsethea.Fields("behNomeBenef").Value
            vOcor.CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
            vOcor.NroFilialAtu = dsethea.Fields("behNroFilial").Value
            vOcor.CodTipoPessoaAtu = ""
            vOcor.NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value
            vOcor.Ocorrencia = "CPF Inválido - Benef.Externo"
        End If
    
        vOcor.Salva(1)
    
        ' When Salva reports a non-zero Retorno, the function returns -1 and leaves lgOcorr
        ' unchanged.
        If vOcor.Retorno <> 0 Then
            fGravaOccor = -1
            Exit Function
        End If
        vOcor = Nothing
        ' lgOcorr is set to 1 only on these success paths, after an occurrence is saved or found.
        lgOcorr = 1
        fGravaOccor = 0
Saida:
        Exit Function
TrataErro:
        k = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
        Select Case k
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaOccor = -1
        Resume Saida
    End Function
End Class
