' Writes the text records of a DIRF declaration file and logs invalid-CPF occurrences. Each record
' builder puts a line in a shared field and passes it to fGravaDirf, which trims it and prints it
' to the open file ArqMagto. The builders return 0 on success and -1 when that write fails or the
' error handler gives up. fGeraReg3 writes nothing; it resets the shared vtDirf accumulator and
' the vr_Tp2_Tot total. The two occurrence writers key oDrfOcor, skip saving when BuscaChave finds
' the key already, and set lgOcorr to 1 once the occurrence exists. Errors go through
' CR_TrataErros: a result of 4 retries the failing line, 5 skips it, and anything else returns -1.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Partial Friend Class f76Dirf2017ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Zeroes vtDirf rows 1 to 13 and columns 1 to 40, so cells at index 0, if the array has them,
    ''' keep their values. On success it reaches Fim without assigning a result, so it returns the
    ''' Short default of 0.
    ''' </summary>
    Private Function fGeraReg3() As Short
        On Error GoTo Trata_Erro

        vr_Tp2_Tot = 0


        Dim linha As Short
        Dim coluna As Short
        linha = 1
        Do While linha <= 13
            coluna = 1
            Do While coluna <= 40
                vtDirf(linha, coluna) = 0
                coluna = coluna + 1
            Loop
            linha = linha + 1
        Loop

        GoTo Fim

Trata_Erro:
        ' The context text includes cgcDecl, so the logged error names the declarant being
        ' processed.
        Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg3 = -1
        Exit Function

Fim:

    End Function
    Private Function fGeraReg9() As Short
        On Error GoTo Trata_Erro

        ' The trailer is built by String6 with 730 and "9" and copied to RegDirf99Tx, which is the
        ' text actually written.
        RegDirf99.Dir99Fill01 = String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01
        If fGravaDirf(RegDirf99Tx) = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If

        fGeraReg9 = 0
        Exit Function

Trata_Erro:
        Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg9 = -1

    End Function

    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short
        On Error GoTo Trata_Erro

        ' The retention code is formatted with the mask "0000" and enclosed between pipes, so a
        ' code of 561 should give "IDREC|0561|".
        RegDirf01Tx = "IDREC|" & Format6(pCodRetencao, "0000", 0, 0) & "|"

        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraRegCodReceita = -1
            Exit Function
        End If

        fGeraRegCodReceita = 0
        Exit Function

Trata_Erro:
        Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegCodReceita = -1

    End Function

    Private Function fGeraRegFimDirf() As Short

        On Error GoTo Trata_Erro

        ' The closing marker is only the literal tag and a pipe, with no data fields.
        RegDirf01Tx = "FIMDirf|"

        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraRegFimDirf = -1
            Exit Function
        End If

        fGeraRegFimDirf = 0
        Exit Function

Trata_Erro:
        Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegFimDirf = -1

    End Function

    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short

        On Error GoTo Trata_Erro

        ' Writes the PSE tag alone; any detail lines for it come from other builders.
        RegDirf01Tx = "PSE|"

        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraRegIndPagPlanoPrivAssMed = -1
            Exit Function
        End If

        fGeraRegIndPagPlanoPrivAssMed = 0
        Exit Function

Trata_Erro:
        Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegIndPagPlanoPrivAssMed = -1

    End Function

    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short
        Dim reg As String = ""
        On Error GoTo Trata_Erro
        ' Trimming strips leading and trailing spaces, so padding left in a record never reaches
        ' the file.
        reg = Trim(pRegDirfTx)
        FilePrintLine6(ArqMagto, reg)

        fGravaDirf = 0
        Exit Function

Trata_Erro:
        Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, VB.Err.Description, 0, "Gravação DIRF")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaDirf = -1
        ' Resume Fim clears the pending error and leaves through Fim, keeping the -1 result.
        Resume Fim

Fim:

    End Function
    ''' <summary>
    ''' Uses the previous-row values (filialAnt, codRetAnt, codPesAnt, matrExtAnt, nomeAnt), so it
    ''' must run while they still describe the beneficiary being reported. It has no declared return
    ''' type, so its 0 or -1 comes back as Object.
    ''' </summary>
    Private Function fGravaOccorDepPAlim(ByVal pMens As String)

        On Error GoTo Trata_Erro

        With oDrfOcor
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = codRetAnt
            .CodPessoa = codPesAnt
            ' A key that already exists means the occurrence is logged, so nothing is saved, but
            ' lgOcorr is still raised.
            If .BuscaChave() Then
                lgOcorr = 1
                fGravaOccorDepPAlim = 0
                Exit Function
            End If

            .CodTipoPessoa = ""
            .CodAgrupMatr = ""
            .NroMatrExterno = matrExtAnt
            .NomeBenef = nomeAnt

            .CodEmpresaAtu = sCodEmp
            .NroFilialAtu = filialAnt
            .CodTipoPessoaAtu = ""
            .NroMatrExternoAtu = matrExtAnt
            .Ocorrencia = pMens

            .Salva(1)
            ' A true Retorno after Salva counts as failure; lgOcorr is then left unchanged.
            If .Retorno Then
                fGravaOccorDepPAlim = -1
                Exit Function
            End If
        End With

        lgOcorr = 1
        fGravaOccorDepPAlim = 0

Fim:
        Exit Function
Trata_Erro:
        Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Ocorrências DIRF Pensão Alimentícia")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaOccorDepPAlim = -1
        Resume Fim
    End Function

    ''' <summary>
    ''' pTpOrg 1 reads the collaborator columns of the current dsethea row; any other value reads
    ''' the external-beneficiary columns. pTpOrg is passed ByRef but never changed.
    ''' </summary>
    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

        On Error GoTo Trata_Erro

        With oDrfOcor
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
            ' Exits with the default result 0 when the key exists, so a repeat occurrence is not
            ' an error.
            If .BuscaChave() Then
                lgOcorr = 1
                Exit Function
            End If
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
                .CodTipoPessoa = ""
                .CodAgrupMatr = ""
                ' The external beneficiary code fills both the person key and the external
                ' registration number.
                .NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
                .NomeBenef = dsethea.Fields("behNomeBenef").Value

                .CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
                .NroFilialAtu = dsethea.Fields("behNroFilial").Value
                .CodTipoPessoaAtu = ""
                .NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value
                .Ocorrencia = "CPF Inválido - Benef.Externo"
            End If

            .Salva(1)
            If .Retorno Then
                fGravaOccor = -1
                Exit Function
            End If
        End With
        ' Success also returns the default 0, since the result is never set on this path.
        lgOcorr = 1

Fim:
        Exit Function
Trata_Erro:
        Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaOccor = -1
        Resume Fim
    End Function
End Class
