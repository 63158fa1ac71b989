' Writes the record lines of a DIRF declaration to the open output file ArqMagto and logs
' invalid-CPF occurrences. Each record builder puts its text in a shared record field and passes
' it to fGravaDirf, which trims it and prints it as one line; a -1 from the writer is passed back
' to the caller. fGeraReg3 writes nothing and only clears the vr_Tp2_Tot total and the vtDirf
' accumulator. Every routine hands errors to CR_TrataErros, whose answer decides whether to retry
' the failing line, skip it, or return -1. fGravaOccor reads the current row of dsethea, so that
' recordset must already be positioned on the person concerned.
Imports VBLibrary
Imports CR77Lib.oErr

Partial Friend Class f76Dirf2010ES
	Inherits VB6Form


    Private Function fGeraReg3() As Short

        On Error GoTo Trata_Erro

        ' Clears the running total and every cell of the 13-by-30 vtDirf table, so the next
        ' accumulation starts from zero.
        vr_Tp2_Tot = 0

        For i_cont_i As Short = 1 To 13
            For i_cont_j As Short = 1 To 30
                vtDirf(i_cont_i, i_cont_j) = 0
            Next
        Next

        Return 0

Trata_Erro:

        Dim iRetorno As Short
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
        ' A return of 4 re-executes the line that failed and 5 continues after it. Any other value
        ' falls through to the -1 result.
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Return -1
    End Function
    Private Function fGeraReg9() As Short

        On Error GoTo Trata_Erro

        ' String6 builds 730 "9" characters. The same text goes into the filler field and into the
        ' line sent to the file.
        RegDirf99.Dir99Fill01 = VB6Methods.String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01

        Dim piRetorno As Short

        piRetorno = fGravaDirf(RegDirf99Tx)
        ' A write failure is passed back as -1 without further handling here.
        If piRetorno = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If

        Return 0

Trata_Erro:

        Dim iRetorno As Short
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Return -1
    End Function
    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short

        On Error GoTo Trata_Erro

        ' The "0000" mask pads the retention code to four digits, so "561" gives the line
        ' "IDREC|0561|".
        RegDirf01Tx = "IDREC|" & VB6Methods.Format6(pCodRetencao, "0000", 0, 0) & "|"

        Dim piRetorno As Short

        piRetorno = fGravaDirf(RegDirf01Tx)
        If piRetorno = -1 Then
            fGeraRegCodReceita = -1
            Exit Function
        End If

        Return 0

Trata_Erro:

        Dim iRetorno As Short
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Return -1
    End Function
    Private Function fGeraRegFimDirf() As Short

        On Error GoTo Trata_Erro

        ' A fixed text with no data fields after the separator.
        RegDirf01Tx = "FIMDirf|"

        Dim piRetorno As Short

        piRetorno = fGravaDirf(RegDirf01Tx)
        If piRetorno = -1 Then
            fGeraRegFimDirf = -1
            Exit Function
        End If

        Return 0

Trata_Erro:

        Dim iRetorno As Short
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Return -1
    End Function
    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short

        On Error GoTo Trata_Erro

        ' Marker line carrying only the "PSE" identifier and its separator.
        RegDirf01Tx = "PSE|"

        Dim piRetorno As Short

        piRetorno = fGravaDirf(RegDirf01Tx)
        If piRetorno = -1 Then
            fGeraRegIndPagPlanoPrivAssMed = -1
            Exit Function
        End If

        Return 0

Trata_Erro:

        Dim iRetorno As Short
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Return -1
    End Function
    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short
        Dim piRetorno As Short
        Dim vTexto As String = ""

        On Error GoTo Trata_Erro

        ' Trim drops leading and trailing spaces, so any padding at either end of a record is not
        ' written.
        vTexto = Trim(pRegDirfTx)

        ' Appends the text plus a line terminator to ArqMagto, which must already be open for
        ' output.
        VB6FileMethods.FilePrintLine6(ArqMagto, vTexto)

        fGravaDirf = 0
        Exit Function

Trata_Erro:
        piRetorno = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
        Select Case piRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaDirf = -1
        ' Resume Trata_Saida clears the error state and leaves with the -1 already set.
        Resume Trata_Saida
Trata_Saida:
    End Function
    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

        On Error GoTo Trata_Erro

        ' When pTpOrg is 1, fih, mte and pes columns are read (collaborator). Any other value
        ' reads beh columns (external beneficiary).
        With oDrfOcor

            If pTpOrg = 1 Then
                .CodEmpresa = CStr(dsethea.Fields("fihCodEmpresa").Value)
                .NroFilial = CShort(dsethea.Fields("fihNroFilial").Value)
                .CodRetencao = CStr(dsethea.Fields("tppCodRetencao").Value)
                .CodPessoa = CInt(dsethea.Fields("fihCodPessoa").Value)
            Else
                .CodEmpresa = CStr(dsethea.Fields("behCodEmpresa").Value)
                .NroFilial = CShort(dsethea.Fields("behNroFilial").Value)
                .CodRetencao = CStr(dsethea.Fields("behCodRetencao").Value)
                .CodPessoa = CInt(dsethea.Fields("behCodBenefExt").Value)
            End If

            ' If an occurrence with this company, branch, retention code and person key already
            ' exists, nothing new is saved. lgOcorr is still set, so the caller sees an occurrence
            ' as recorded.
            If .BuscaChave Then
                lgOcorr = 1
                fGravaOccor = 0
                Exit Function
            End If

            If pTpOrg = 1 Then
                .CodTipoPessoa = CStr(dsethea.Fields("fihTipoPessoa").Value)
                .CodAgrupMatr = CStr(dsethea.Fields("fihCodAgrupMatr").Value)
                .NroMatrExterno = CInt(dsethea.Fields("fihNroMatrExterno").Value)

                .NomeBenef = CStr(dsethea.Fields("mteNomeExtenso").Value)
                .CodEmpresaAtu = CStr(dsethea.Fields("MteCodEmpresa").Value)
                .NroFilialAtu = CShort(dsethea.Fields("mteNroFilial").Value)
                .CodTipoPessoaAtu = CStr(dsethea.Fields("pesTipoPessoa").Value)
                .NroMatrExternoAtu = CInt(dsethea.Fields("mteNroMatrExterno").Value)
                .Ocorrencia = "CPF Inválido - Colaborador"
            Else
                ' External beneficiaries have no person type or grouping, so these stay empty. The
                ' beneficiary code fills both registration-number fields.
                .CodTipoPessoa = ""
                .CodAgrupMatr = ""
                .NroMatrExterno = CInt(dsethea.Fields("behCodBenefExt").Value)
                .NomeBenef = CStr(dsethea.Fields("behNomeBenef").Value)
                .CodEmpresaAtu = CStr(dsethea.Fields("behCodEmpresa").Value)
                .NroFilialAtu = CShort(dsethea.Fields("behNroFilial").Value)
                .CodTipoPessoaAtu = ""
                .NroMatrExternoAtu = CInt(dsethea.Fields("behCodBenefExt").Value)
                .Ocorrencia = "CPF Inválido - Benef.Externo"
            End If

            .Salva(1)
            ' A nonzero Retorno after Salva returns -1 and leaves lgOcorr unchanged.
            If .Retorno <> 0 Then
                fGravaOccor = -1
                Exit Function
            End If

        End With

        ' lgOcorr becomes 1 only after a successful save or when the key already exists.
        lgOcorr = 1
        fGravaOccor = 0
        Exit Function

Trata_Erro:
        Dim iRetorno As Short
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaOccor = -1
        Resume Trata_Saida
Trata_Saida:
    End Function
End Class
