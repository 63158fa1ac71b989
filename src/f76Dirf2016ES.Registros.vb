' Builds the fixed records of the DIRF output file and logs per-person problems found while
' generating it. Each record builder puts a pipe-delimited or fixed-width line in a shared
' form-level buffer (RegDirf01Tx or RegDirf99Tx) and passes it to fGravaDirf, which trims the text
' and appends it as one line to file number ArqMagto. The two occurrence writers fill the shared
' oDrfOcor object, either from the current row of the dsethea recordset or from the module-level
' previous-person values. They save it only when its key is not already stored, and they set
' lgOcorr to 1. Functions report 0 for success and -1 for failure, and errors go through
' CR77Lib.oErr.CR_TrataErros: result 4 retries the failing statement, 5 continues with the next
' one, and any other result falls through to the -1 return.
Partial Friend Class f76Dirf2016ES
    Inherits VBLibrary.VB6Form

    '********************************************************************************************************************************
    'Módulo de Geração de Arquivo para a DECLARAÇÂO DE IMPOSTO DE RENDA DE RETENÇÃO NA FONTE - DIRF
    '******************************************************************************************************************************** 




    '-----------------------------------Fim variáveis externas---------------------------------------------

    Private Function fGeraReg3() As Short
        ' Resets the per-branch accumulators before a new branch is totalled: vr_Tp2_Tot is set to
        ' zero and every cell of vtDirf from (1,1) to (13,40) is cleared. No success value is
        ' assigned, so on success the function returns the Short default of 0.
        Dim vr_exist_trb_ant As Double
        Dim j As Short
        Dim i As Short
        Dim erro As Short

        On Error GoTo Rotina_Erro

        vr_exist_trb_ant = 0



        If opSitEst(3).Value = True And vtSitEst(filial_ant) = "E" Then
            vr_exist_trb_ant = 0
        End If

        vr_Tp2_Tot = 0

        For i = 1 To 13
            For j = 1 To 40
                vtDirf(i, j) = 0
            Next j
        Next i

        Exit Function


' A result of 4 re-runs the statement that failed and 5 resumes after it; any other result reaches
' the -1 return below.
Rotina_Erro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg3 = -1

    End Function


    Private Function fGeraReg9() As Short
        Dim erro As Short
        Dim retorno As Short

        On Error GoTo Rotina_Erro

        ' The terminator record is 730 characters, all "9". It is copied from the record structure
        ' into the text buffer that is actually written.
        RegDirf99.Dir99Fill01 = VBLibrary.VB6Methods.String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01


        ' A -1 from fGravaDirf is passed straight back so the caller can stop generation.
        retorno = fGravaDirf(RegDirf99Tx)

        If retorno = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If

        fGeraReg9 = 0
        Exit Function

Rotina_Erro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9 = -1


    End Function


    ''' <summary>
    ''' Writes the income-code header line. The mask "0000" pads the code to four digits, so a code
    ''' of 561 produces the line IDREC|0561|.
    ''' </summary>
    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short

        Dim erro As Short
        Dim retorno As Short

        On Error GoTo Rotina_Erro

        RegDirf01Tx = "IDREC" & "|" & VBLibrary.VB6Methods.Format6(pCodRetencao, "0000", 0, 0) & "|"

        retorno = fGravaDirf(RegDirf01Tx)

        If retorno = -1 Then
            fGeraRegCodReceita = -1
            Exit Function
        End If

        fGeraRegCodReceita = 0
        Exit Function

Rotina_Erro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegCodReceita = -1

    End Function

    ''' <summary>
    ''' Writes the closing line FIMDirf|, which ends with a trailing separator like the other
    ''' pipe-delimited records.
    ''' </summary>
    Private Function fGeraRegFimDirf() As Short
        Dim erro As Short
        Dim retorno As Short

        On Error GoTo Rotina_Erro

        RegDirf01Tx = "FIMDirf" & "|"

        retorno = fGravaDirf(RegDirf01Tx)

        If retorno = -1 Then
            fGeraRegFimDirf = -1
            Exit Function
        End If

        fGeraRegFimDirf = 0
        Exit Function

Rotina_Erro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegFimDirf = -1

    End Function


    ''' <summary>
    ''' Writes the single-field marker line PSE| with no data, so the caller decides where in the
    ''' record sequence it appears.
    ''' </summary>
    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short
        Dim erro As Short
        Dim retorno As Short

        On Error GoTo Rotina_Erro

        RegDirf01Tx = "PSE" & "|"

        retorno = fGravaDirf(RegDirf01Tx)

        If retorno = -1 Then
            fGeraRegIndPagPlanoPrivAssMed = -1
            Exit Function
        End If

        fGeraRegIndPagPlanoPrivAssMed = 0
        Exit Function

Rotina_Erro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegIndPagPlanoPrivAssMed = -1

    End Function

    ''' <summary>
    ''' Every record goes out through this function. The text is trimmed of leading and trailing
    ''' spaces and printed as one line to file number ArqMagto, so that file must be open for output
    ''' before any record builder runs.
    ''' </summary>
    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short

        Dim erro As Short
        Dim dirf_str As String

        dirf_str = ""

        On Error GoTo Rotina_Erro

        dirf_str = Trim(pRegDirfTx)
        VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, dirf_str)

        fGravaDirf = 0
        Exit Function

Rotina_Erro:
        ' This handler passes Err.Description to the error routine, while the other handlers pass
        ' ErrorToString().
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGravaDirf = -1
        ' The function sets -1 and then resumes to Exit_Function, which clears the pending error
        ' before leaving, so the failure is seen only through the return value.
        Resume Exit_Function

Exit_Function:

        Exit Function

    End Function

    ''' <summary>
    ''' Logs the message pMens against the person last processed. The record is keyed by sCodEmp,
    ''' filialAnt, codRetAnt and codPesAnt.
    ''' </summary>
    Private Function fGravaOccorDepPAlim(ByVal pMens As String)

        Dim erro As Short

        On Error GoTo Rotina_Erro

        Dim oOcor As oDirfOcorrencia
        oOcor = oDrfOcor

        oOcor.CodEmpresa = sCodEmp
        oOcor.NroFilial = filialAnt
        oOcor.CodRetencao = codRetAnt
        oOcor.CodPessoa = codPesAnt

        ' When an occurrence with this key already exists, nothing is saved. lgOcorr is still set
        ' to 1 and the call counts as success.
        If oOcor.BuscaChave Then
            lgOcorr = 1
            fGravaOccorDepPAlim = 0
            Exit Function
        Else

            ' The type and grouping fields stay empty, and the "current" fields repeat the key
            ' values, because only the module-level previous values are available here.
            oOcor.CodTipoPessoa = ""
            oOcor.CodAgrupMatr = ""
            oOcor.NroMatrExterno = matrExtAnt
            oOcor.NomeBenef = nomeAnt
            oOcor.CodEmpresaAtu = sCodEmp
            oOcor.NroFilialAtu = filialAnt
            oOcor.CodTipoPessoaAtu = ""
            oOcor.NroMatrExternoAtu = matrExtAnt

            oOcor.Ocorrencia = pMens
            ' Salva(1) stores the record. A non-zero Retorno afterwards returns -1 without setting
            ' lgOcorr.
            oOcor.Salva(1)
            If oOcor.Retorno <> 0 Then
                fGravaOccorDepPAlim = -1
                Exit Function
            End If
            oOcor = Nothing
            lgOcorr = 1
        End If


        fGravaOccorDepPAlim = 0

        Exit Function

Rotina_Erro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF Pensão Alimentícia")
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGravaOccorDepPAlim = -1
        Resume Exit_Function

Exit_Function:

        Exit Function
    End Function

    ''' <summary>
    ''' Logs an invalid-CPF occurrence for the current row of dsethea. A pTpOrg of 1 reads the
    ''' employee columns (fih, mte and pes prefixes). Any other value reads the external-beneficiary
    ''' columns (beh prefix), where behCodBenefExt serves as the person code and as both
    ''' registration numbers.
    ''' </summary>
    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

        Dim erro As Short

        On Error GoTo Rotina_Erro

        Dim oOcor As oDirfOcorrencia
        oOcor = oDrfOcor


        If pTpOrg = 1 Then 'Funcionário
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

        ' Uses the same duplicate rule as fGravaOccorDepPAlim: if the key already exists, lgOcorr
        ' is set and 0 is returned without writing.
        If oOcor.BuscaChave Then
            lgOcorr = 1
            fGravaOccor = 0
            Exit Function
        Else

            If pTpOrg = 1 Then 'Funcionário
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

            ' If the save fails, -1 is returned and lgOcorr is left as it was.
            oOcor.Salva(1)
            If oOcor.Retorno <> 0 Then
                fGravaOccor = -1
                Exit Function
            End If
            oOcor = Nothing
            lgOcorr = 1
        End If


        fGravaOccor = 0

        Exit Function

Rotina_Erro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGravaOccor = -1
        Resume Exit_Function

Exit_Function:

        Exit Function
    End Function
End Class
