' Builds the lines of a pipe-delimited DIRF output file and logs per-beneficiary problems to an
' occurrence table. Each generator composes one line in a shared text field (RegDirf01Tx or
' RegDirf99Tx) and passes it to fGravaDirf, which trims it and appends it to the open ArqMagto
' file, so the order of calls is the order of lines. fGeraReg3 writes nothing; it only clears the
' vtDirf grid and the vr_Tp2_Tot total. Every function returns 0 on success and -1 on failure, and
' sends errors to oErr.CR_TrataErros, whose reply 5 skips the failing line, 4 retries it, and
' anything else yields -1.
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods

Partial Friend Class f76Dirf2015RRA
	Inherits VBLibrary.VB6Form

	'------------------------------------------------------------------------------------------------
	'------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------


    Private Function fGeraReg3() As Short


        '------------------------------------------
        ' Zera o vetor de acumuladores e totalizadores
        '------------------------------------------
        On Error GoTo L2

        ' Clears the accumulators so values left by a previous call do not carry over; only rows 1
        ' to 13 and columns 1 to 120 of vtDirf are reset.
        vr_Tp2_Tot = 0
        For lnLin As Short = 1 To 13
            For lnCol As Short = 1 To 120
                vtDirf(lnLin, lnCol) = 0
            Next lnCol
        Next lnLin

        ' Return leaves before the handler label, so a successful run never falls into the error
        ' code below.
        Return 0

L2:
        ' cgcDecl is appended to the context text handed to the error handler.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
            Case 5 : Resume Next
            Case 4 : Resume
        End Select
        ' Reached only when the handler answers neither 5 nor 4.
        fGeraReg3 = -1

    End Function


    Private Function fGeraReg9() As Short

        '------------------------------------------------------------------
        ' Gera o Reg.9. Marca Final de arquivos
        ' otTipoArq = 1 , Informe dos Rendimentos - Receita Federal - DIRF
        '------------------------------------------------------------------

        On Error GoTo L0

        ' String6 is called with 730 and "9" to build the closing record; because fGravaDirf
        ' trims, a fill of non-space characters keeps its full length when written.
        RegDirf99.Dir99Fill01 = String6(730, "9")

        RegDirf99Tx = RegDirf99.Dir99Fill01

        If fGravaDirf(RegDirf99Tx) = -1 Then fGeraReg9 = -1 : Exit Function

        fGeraReg9 = 0

        Exit Function

L0:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
            Case 5 : Resume Next
            Case 4 : Resume
        End Select
        fGeraReg9 = -1

    End Function

    ' ------------------------------------------------
    ' 1 Título - Código de Receita
    ' ------------------------------------------------

    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short '(10)

        '------------------------------------------------------------------
        ' Gera o Registro de codígo de receita.
        ' Parâmetros: pCodRetencao - código da receita a ser gerado no arquivo.
        '------------------------------------------------------------------
        On Error GoTo L0

        ' The 0000 mask pads the code to four digits, so a code of 561 yields IDREC|0561|.
        RegDirf01Tx = "IDREC|" & Format6(pCodRetencao, "0000", 0, 0) & "|"
        If fGravaDirf(RegDirf01Tx) = -1 Then ' grava o registro ao arquivo
            fGeraRegCodReceita = -1
            Exit Function
        End If

        fGeraRegCodReceita = 0

        Exit Function

L0:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
            Case 5 : Resume Next
            Case 4 : Resume
        End Select
        fGeraRegCodReceita = -1

    End Function


    Private Function fGeraRegFimDirf() As Short

        '------------------------------------------------------------------
        ' Gera o Reg de final de arquivo DIRF
        '------------------------------------------------------------------

        On Error GoTo L0

        ' RegDirf01Tx is shared with the other generators, so the previous record text is simply
        ' overwritten by this literal trailer.
        RegDirf01Tx = "FIMDirf|"
        If fGravaDirf(RegDirf01Tx) = -1 Then fGeraRegFimDirf = -1 : Exit Function

        fGeraRegFimDirf = 0

        Exit Function

L0:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
            Case 5 : Resume Next
            Case 4 : Resume
        End Select
        fGeraRegFimDirf = -1

    End Function

    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short

        '------------------------------------------------------------------
        ' Gera um registro inicial para beneficários que pagaram assistência médica
        '------------------------------------------------------------------

        On Error GoTo L0

        ' The record is only the PSE| marker and carries no fields of its own.
        RegDirf01Tx = "PSE|"
        If fGravaDirf(RegDirf01Tx) = -1 Then fGeraRegIndPagPlanoPrivAssMed = -1 : Exit Function

        fGeraRegIndPagPlanoPrivAssMed = 0

        Exit Function

L0:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
            Case 5 : Resume Next
            Case 4 : Resume
        End Select
        fGeraRegIndPagPlanoPrivAssMed = -1

    End Function

    Private Function fGeraRegIndPagRRA() As Short

        '------------------------------------------------------------------
        ' Gera o registro RRA
        '------------------------------------------------------------------

        On Error GoTo L0

        ' Each of the five oDrfRRA values is followed by a pipe, so an empty value still leaves an
        ' empty field; DeclPagador X with an empty NroProcesso gives RRA|X||… .
        RegDirf01Tx = "RRA|"
        RegDirf01Tx += oDrfRRA.DeclPagador & "|"
        RegDirf01Tx += oDrfRRA.NroProcesso & "|"
        RegDirf01Tx += oDrfRRA.IdTpAdv & "|"
        RegDirf01Tx += oDrfRRA.InscrAdv & "|"
        RegDirf01Tx += oDrfRRA.NomeAdv & "|"

        If fGravaDirf(RegDirf01Tx) = -1 Then fGeraRegIndPagRRA = -1 : Exit Function

        fGeraRegIndPagRRA = 0

        Exit Function

L0:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
            Case 5 : Resume Next
            Case 4 : Resume
        End Select
        fGeraRegIndPagRRA = -1

    End Function

    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short

        '------------------------------------------------------------------
        ' Grava o registro acumulado no arquivo magnético único
        ' ARQMAGTO
        '------------------------------------------------------------------

        Dim DirfLn As String = ""

        On Error GoTo L1

        ' Trim drops leading and trailing spaces, so any blank padding a caller builds is lost
        ' before the line is written.
        DirfLn = Trim(pRegDirfTx)
        FilePrintLine6(ArqMagto, DirfLn)

        fGravaDirf = 0
        Exit Function

L1:
        Select Case oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
            Case 5 : Resume Next
            Case 4 : Resume
        End Select
        fGravaDirf = -1
        ' Resume L0 clears the active error and exits through the empty label with -1 kept as the
        ' result.
        Resume L0
L0:
    End Function

    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

        'Cria uma ocorrencia
        On Error GoTo L1

        ' pTpOrg 1 takes the key from the fih-prefixed columns of the current dsethea row; any
        ' other value takes it from the beh-prefixed columns.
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

            ' When an occurrence with this key already exists, nothing is saved again, yet lgOcorr
            ' is still set to 1 exactly as after a new save.
            If .BuscaChave() Then
                lgOcorr = 1
                fGravaOccor = 0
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
                ' The beh path has no type or grouping columns, so those fields are blanked, and
                ' behCodBenefExt fills CodPessoa, NroMatrExterno and NroMatrExternoAtu alike.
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

            ' Salva reports its outcome through Retorno; any nonzero value returns -1 and leaves
            ' lgOcorr unchanged.
            .Salva(1)
            If .Retorno <> 0 Then fGravaOccor = -1 : Exit Function

        End With

        lgOcorr = 1

        fGravaOccor = 0

        Exit Function

L1:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
            Case 5 : Resume Next
            Case 4 : Resume
        End Select
        fGravaOccor = -1
        ' As in fGravaDirf, Resume L0 clears the error and exits with -1 as the result.
        Resume L0
L0:
    End Function

End Class
