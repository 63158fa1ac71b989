' Writes the lines of the DIRF output file and logs invalid-CPF occurrences for the form. Each
' record builder puts its text into a shared form-level buffer (RegDirf01Tx or RegDirf99Tx) and
' passes it to fGravaDirf, which trims it and prints it as one line to the already open file
' ArqMagto. fGeraReg3 writes nothing: it only resets the accumulators used for a beneficiary
' record, and fGravaOccor stores an occurrence built from the current dsethea row. Every function
' returns 0 on success and -1 on failure, and sends runtime errors to oErr.CR_TrataErros, whose
' answer selects retry, ignore or failure.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f76Dirf2015ES
	Inherits VB6Form


    '**********************************************************************************
    'Nome.............: fGeraReg3
    'Descrição........: Geração dos dados de origem para a DIRF (Registro de Beneficiário)
    '**********************************************************************************
    Private Function fGeraReg3() As Short
        On Error GoTo Trata_Erro

        Dim lNameFile As String
        Dim Ctptot, Ctpcol, Ctpben, w_tpv As String

        ' Skips the reset when option 3 of opSitEst is selected and the vtSitEst entry at
        ' filial_ant is "E"; the function still returns 0, so the caller carries on normally.
        If (opSitEst(3).Value) And vtSitEst(filial_ant) = "E" Then
            GoTo Exit_OKGeraReg3
        End If

        ' Clears the running total and rows 1 to 13 by columns 1 to 40 of vtDirf, so that amounts
        ' accumulated earlier do not leak into the next record; any index 0 slots are left as they
        ' were.
        vr_Tp2_Tot = 0

        Dim aw_i As Short
        For aw_i = 1 To 13 'ano completo
            Dim aw_ic As Short
            For aw_ic = 1 To 40 'campos
                vtDirf(aw_i, aw_ic) = 0
            Next aw_ic
        Next aw_i

Exit_OKGeraReg3:
        fGeraReg3 = 0
        Exit Function

Trata_Erro:
        Dim lResult As Short
        lResult = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
        ' The handler's result sets the outcome: 4 re-runs the statement that failed, 5 continues
        ' after it, and any other value falls through so the function returns -1.
        Select Case lResult
            Case 4
                Resume 'Retry
            Case 5
                Resume Next 'Ignore
        End Select
        fGeraReg3 = -1
    End Function
	
    '**********************************************************************************
    'Nome.............: fGeraReg9
    'Descrição........: Geração dos dados de origem para a DIRF (Registro de Final de Receita)
    '**********************************************************************************
    Private Function fGeraReg9() As Short
        On Error GoTo Trata_Erro

        Dim lNameFile As String
        Dim lResult As Short

        ' Builds the record as 730 repetitions of the character 9; because it has no spaces, the
        ' trim in fGravaDirf leaves it unchanged.
        RegDirf99.Dir99Fill01 = VB6Methods.String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01

        ' A -1 from fGravaDirf is passed straight up, so the caller sees the failure without a
        ' second error report from this function.
        lResult = fGravaDirf(RegDirf99Tx)
        If lResult = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If

Exit_OKGeraReg9:
        fGeraReg9 = 0
        Exit Function
Trata_Erro:
        Dim aw_ret As Short
        aw_ret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
        Select Case aw_ret
            Case 4
                Resume 'Retry
            Case 5
                Resume Next 'Ignore
        End Select
        fGeraReg9 = -1
    End Function
	
    '**********************************************************************************
    'Descrição........: Geração dos dados de origem para a DIRF (Registro de Fim da DIRF)
    '**********************************************************************************
    Private Function fGeraRegFimDirf() As Short
        On Error GoTo Trata_Erro

        Dim lNameFile As String
        Dim lResult As Short

        ' RegDirf01Tx is a form-level buffer that the PSE and IDREC writers also use, so its
        ' content holds only until the next writer overwrites it.
        RegDirf01Tx = "FIMDirf" & "|"

        lResult = fGravaDirf(RegDirf01Tx)
        If lResult = -1 Then
            fGeraRegFimDirf = -1
            Exit Function
        End If

Exit_OKGeraReg10:
        fGeraRegFimDirf = 0
        Exit Function
Trata_Erro:
        Dim aw_ret As Short
        aw_ret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
        Select Case aw_ret
            Case 4
                Resume 'Retry
            Case 5
                Resume Next 'Ignore
        End Select
        fGeraRegFimDirf = -1
    End Function

    '**********************************************************************************
    'Descrição........: Geração do indicador de pagamento em relação a plano de saude
    '**********************************************************************************
    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short
        On Error GoTo Trata_Erro

        Dim lNameFile As String
        Dim lResult As Short

        ' Emits the fixed PSE marker line on its own; this function writes no other data with it.
        RegDirf01Tx = "PSE" & "|"

        lResult = fGravaDirf(RegDirf01Tx)
        If lResult = -1 Then
            fGeraRegIndPagPlanoPrivAssMed = -1
            Exit Function
        End If

Exit_OKGeraReg12:
        fGeraRegIndPagPlanoPrivAssMed = 0
        Exit Function
Trata_Erro:
        Dim aw_ret As Short
        aw_ret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
        Select Case aw_ret
            Case 4
                Resume 'Retry
            Case 5
                Resume Next
        End Select
        fGeraRegIndPagPlanoPrivAssMed = -1
    End Function

    '*******************************************************************************************
    'Descição.........: Função que gera o registro codigo de receita para a DIRF
    '*******************************************************************************************
    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short
        On Error GoTo Trata_Erro
        Dim lResult As Short

        ' The retention code is formatted with the four-digit 0000 mask and wrapped in pipes, so a
        ' code of "5000" produces the line IDREC|5000|.
        RegDirf01Tx = "IDREC" & "|" & VB6Methods.Format6(pCodRetencao, "0000", 0, 0) & "|"

        lResult = fGravaDirf(RegDirf01Tx)
        If lResult = -1 Then
            fGeraRegCodReceita = -1
            Exit Function
        End If

Exit_OKGeraReg01:
        fGeraRegCodReceita = 0
        Exit Function
Trata_Erro:
        Dim aw_ret As Short
        aw_ret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
        Select Case aw_ret
            Case 4
                Resume 'Retry
            Case 5
                Resume Next
        End Select
        fGeraRegCodReceita = -1
    End Function
    '**********************************************************************************
    'Nome.............: fGravaDirf
    'Descrição........: Função responsável por gravar os regsitro na Dirf. O arquivo Dirf
    '                   será gravado linha a linha, sendo que cada registro gerado
    '                   para a Dirf representa uma linha no arquivo.
    '**********************************************************************************
    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short
        On Error GoTo Trata_Erro

        Dim fFimRegTx As String
        fFimRegTx = ""

        ' Trim removes leading and trailing spaces, so any blank padding at the very start or end
        ' of a record is lost, while spaces inside the record stay.
        fFimRegTx = VB.Trim(pRegDirfTx)

Grava:
        ' ArqMagto must be an open file number before any writer runs; each call appends exactly
        ' one line to it.
        VB6FileMethods.FilePrintLine6(ArqMagto, fFimRegTx)

        ' This line is also reached after an ignored error through Resume Next, so a write failure
        ' that was ignored still reports success.
        fGravaDirf = 0
Exit_OK:
        Exit Function
Trata_Erro:
        Dim aw_ret As Short
        aw_ret = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
        Select Case aw_ret
            Case 4
                Resume 'Retry
            Case 5
                Resume Next 'Ignore
        End Select
        fGravaDirf = -1
        ' Resume Exit_OK clears the pending error before the function leaves with -1.
        Resume Exit_OK
    End Function

    '**********************************************************************************
    'Nome.............: fGravaOccor
    'Descrição........: Função que grava as Ocorrências, caso haja
    '**********************************************************************************
    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short
        On Error GoTo Trata_Erro

        ' dsethea must be positioned on the row being reported; pTpOrg 1 reads the fih, mte and
        ' pes columns, and any other value reads the beh columns of an external beneficiary.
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

            ' When an occurrence with this key already exists, nothing is saved, but the flag is
            ' still set. Duplicate occurrences are avoided while the caller still learns that
            ' occurrences exist.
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
                ' External beneficiaries have no person type or grouping here, so those fields are
                ' stored empty and the external beneficiary code is used as the registration
                ' number.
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

            ' Salva reports through Retorno; a nonzero value returns -1 and leaves lgOcorr as it
            ' was.
            Call .Salva(1)
            If Not .Retorno = 0 Then
                fGravaOccor = -1
                Exit Function
            End If
        End With

        ' This function only ever sets lgOcorr to 1, so after a successful call it signals that at
        ' least one occurrence was recorded or already existed.
        lgOcorr = 1
        fGravaOccor = 0
Exit_OK:
        Exit Function
Trata_Erro:
        Dim aw_ret As Short
        aw_ret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
        Select Case aw_ret
            Case 4
                Resume 'Retry
            Case 5
                Resume Next 'Ignore
        End Select
        fGravaOccor = -1
        Resume Exit_OK
    End Function

End Class
