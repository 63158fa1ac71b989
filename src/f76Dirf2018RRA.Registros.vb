' Writes the pipe-delimited lines of a DIRF output file for RRA declarations, and logs invalid-CPF
' occurrences. Each fGeraReg routine builds one line in RegDirf01Tx or RegDirf99Tx, from literals
' or from oDrfRRA, and passes it to fGravaDirf. fGravaDirf trims the line and prints it to
' ArqMagto, so that file must be open before any generator runs. fGeraReg3 resets the vtDirf
' accumulator grid, and the two fGravaOccor routines store at most one occurrence per key through
' oDrfOcor and set lgOcorr. Every routine returns 0 on success and -1 on failure, and sends
' runtime errors to oErr.CR_TrataErros.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary

Partial Friend Class f76Dirf2018RRA
    Inherits VB6Form

	'Recordset para ser usado na execução das queries de seleção de dados


	'---------------------------------------------------------------------

	'---------------------------------------------------------------------
	'---------------------------------------------------------------------
	'---------------------------------------------------------------------
	'Variáveis para montagem do CSV
    '---------------------------------------------------------------------

	Private Function fGeraReg3() As Short
        On Error GoTo TrataErro

        ' Clears the running total and every cell of vtDirf for indices 1 to 13 by 1 to 260, which
        ' is 13 × 260 = 3380 cells, so sums from an earlier pass cannot carry into the next one.
        vr_Tp2_Tot = 0
        Dim v As Short
        Dim T As Short

		For v = 1 To 13 'meses
			For T = 1 To 260 'códigos de receita
				vtDirf(v, T) = 0
			Next T
		Next v
		
		fGeraReg3 = 0
		Exit Function
		
TrataErro: 
		Dim resposta As Short
        '*** 20-05-2018 Ajuste na chamada da rotina, incluindo origem e último parâmetro passado ***
        resposta = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
		' CR_TrataErros chooses the recovery. A 4 re-runs the failing statement, a 5 continues
		' after it, and any other answer falls through to return -1. Every routine below uses the
		' same pattern.
		Select Case resposta
			Case 4
                Resume
			Case 5
                Resume Next
		End Select
		fGeraReg3 = -1
    End Function

    '*** 20-05-2018 - Substituindo rotina fGeraReg9Dpdt() pela rotina abaixo ***
    Private Function fGeraReg9() As Short

        On Error GoTo TrataErro

        ' The trailer is one filler line, the value String6 builds from 730 and "9". It is stored
        ' in RegDirf99.Dir99Fill01 and copied to the text that is written.
        RegDirf99.Dir99Fill01 = VB6Methods.String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01

        Dim resp As Short

        ' Only a -1 from fGravaDirf counts as failure here and in the other generators.
        resp = fGravaDirf(RegDirf99Tx)
        If resp = -1 Then
            fGeraReg9 = -1
        Else
            fGeraReg9 = 0
        End If
        Exit Function
TrataErro:

        Dim resposta As Short
        resposta = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
        Select Case resposta
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg9 = -1

    End Function

    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short
        On Error GoTo TrataErro

        ' The mask 0000 pads the retention code to four digits, so 561 gives IDREC|0561|. The
        ' trailing pipe closes the last field, as in the other records.
        RegDirf01Tx = "IDREC|" & VB6Methods.Format6(pCodRetencao, "0000", 0, 0) & "|"
        Dim resp As Short
        resp = fGravaDirf(RegDirf01Tx)
        If resp = -1 Then
            fGeraRegCodReceita = -1
        Else
            fGeraRegCodReceita = 0
        End If
        Exit Function

TrataErro:

        Dim resposta As Short
        resposta = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - CódigoReceita")
        Select Case resposta
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegCodReceita = -1
    End Function


    Private Function fGeraRegFimDirf() As Short

        On Error GoTo TrataErro
        ' This end marker carries no data fields.
        RegDirf01Tx = "FIMDirf|"
        Dim resp As Short '22-05-2018 
        '--------------------------------------------------
        resp = fGravaDirf(RegDirf01Tx) '22-05-2018 
        If resp = -1 Then
            fGeraRegFimDirf = -1
        Else
            fGeraRegFimDirf = 0
        End If
        '--------------------------------------------------
        Exit Function
TrataErro:

        Dim resposta As Short
        resposta = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Registro Final")
        Select Case resposta
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegFimDirf = -1

    End Function

    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short
        On Error GoTo TrataErro
        ' Only the PSE tag is written, with no data fields.
        RegDirf01Tx = "PSE|"

        Dim resp As Short
        resp = fGravaDirf(RegDirf01Tx)
        If resp = -1 Then
            fGeraRegIndPagPlanoPrivAssMed = -1
        Else
            fGeraRegIndPagPlanoPrivAssMed = 0
        End If
        Exit Function
TrataErro:

        Dim resposta As Short
        resposta = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
        Select Case resposta
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegIndPagPlanoPrivAssMed = -1


    End Function

    Private Function fGeraRegIndPagRRA() As Short
        Dim w As String = ""

        On Error GoTo TrataErro

        ' Fields go out in the order DeclPagador, NroProcesso, IdTpAdv, InscrAdv, NomeAdv,
        ' VrPgAdv, each followed by a pipe. The two numeric fields pass through CStr, and the text
        ' fields are appended as they are.
        RegDirf01Tx = "RRA|"
        RegDirf01Tx += CStr(oDrfRRA.DeclPagador) & "|"
        RegDirf01Tx += oDrfRRA.NroProcesso & "|"
        RegDirf01Tx += CStr(oDrfRRA.IdTpAdv) & "|"
        RegDirf01Tx += oDrfRRA.InscrAdv & "|"
        RegDirf01Tx += oDrfRRA.NomeAdv & "|"

        ' The value is formatted twice with an 11.2 mask, and the left 11 and right 2 characters
        ' are joined, which drops the decimal separator. For example, 1234.5 becomes
        ' 00000001234.50, then 00000001234 & 50 = 0000000123450. fFmtVlr13x2 then reshapes that
        ' 13-character string.
        w = VB.Left(VB6Methods.Format6(oDrfRRA.VrPgAdv, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfRRA.VrPgAdv, "00000000000.00", 0, 0), 2)
        w = fFmtVlr13x2(w)
        RegDirf01Tx += w & "|"

        '*** 20-05-2018 - Incluindo o processamento ***
        Dim resp As Short

        resp = fGravaDirf(RegDirf01Tx)
        If resp = -1 Then
            fGeraRegIndPagRRA = -1
        Else
            fGeraRegIndPagRRA = 0
        End If
        Exit Function

TrataErro:

        Dim resposta As Short
        resposta = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
        Select Case resposta
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegIndPagRRA = -1



    End Function
    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short
        Dim vLinha As String = ""

        On Error GoTo TrataErro

        ' Trim removes leading and trailing spaces, so a line keeps its built length only if it
        ' has none at either end. Each call writes exactly one line.
        vLinha = Trim(pRegDirfTx)
        VB6FileMethods.FilePrintLine6(ArqMagto, vLinha)
        fGravaDirf = 0
        Exit Function

TrataErro:
        Dim resposta As Short
        resposta = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
        Select Case resposta
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        ' When the handler neither retries nor skips, the function returns -1. Resume Exit_Renamed
        ' clears the pending error before the function leaves.
        fGravaDirf = -1
        Resume Exit_Renamed

Exit_Renamed:

    End Function

    Private Function fGravaOccor(ByVal pTpOrg As Short) As Short

        '*** 15-10-2014 - ADO ***

        On Error GoTo TrataErro
        With oDrfOcor
            ' A pTpOrg of 1 reads the collaborator columns (fih, mte, pes). Any other value reads
            ' the external beneficiary columns (beh). dsethea must already sit on the row being
            ' logged.
            If pTpOrg = 1 Then
                .CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
                .NroFilial = dsethea.Fields("fihNroFilial").Value
                .CodRetencao = dsethea.Fields("tppCodRetencao").Value 'Retorna a Codigo da retenção dependendo da variável passada pela rotina
                .CodPessoa = dsethea.Fields("fihCodPessoa").Value
            Else
                .CodEmpresa = dsethea.Fields("behCodEmpresa").Value
                .NroFilial = dsethea.Fields("behNroFilial").Value
                .CodRetencao = dsethea.Fields("behCodRetencao").Value
                .CodPessoa = dsethea.Fields("behCodBenefExt").Value
            End If
            ' If BuscaChave finds this company, branch, retention code and person already logged,
            ' nothing is saved, so each key is recorded at most once. lgOcorr is still set to 1.
            If .BuscaChave Then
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
                ' External beneficiaries have no person type or registration group, so those
                ' fields stay blank. The behCodBenefExt code fills both registration-number
                ' fields.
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

            ' A true Retorno after Salva(1) is treated as a failed save. The routine then returns
            ' -1 and leaves lgOcorr as it was.
            .Salva(1)
            If .Retorno Then
                fGravaOccor = -1
                Exit Function
            End If
        End With
        ' lgOcorr = 1 means an occurrence is on file for this key, whether it was stored now or
        ' earlier.
        lgOcorr = 1 'Não zera a quantidade de folhas utilizada.
        fGravaOccor = 0

        Exit Function
TrataErro:
        Dim resposta As Short
        resposta = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
        Select Case resposta
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGravaOccor = -1
        Resume Exit_Renamed
Exit_Renamed:
    End Function

    'rotina adcionada para inserir ocorrência referente ao pensão alimentícia. 07/04/2020
    Private Function fGravaOccorDepPAlim(ByVal pMens As String)
        On Error GoTo TrataErro

        ' The key and names come from module variables that hold the previous person (sCodEmp,
        ' filialAnt, codRetAnt, codPesAnt, matrExtAnt, nomeAnt), not from dsethea. They must be
        ' set before this call, and pMens supplies the occurrence text.
        With oDrfOcor
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = codRetAnt
            .CodPessoa = codPesAnt
            If .BuscaChave Then
                lgOcorr = 1 'apenas evitar chamada desnecessária a rotina
                fGravaOccorDepPAlim = 0
                Exit Function
            End If

            ' Type and group fields stay blank, as for an external beneficiary.
            .CodTipoPessoa = ""
            .CodAgrupMatr = ""
            .NroMatrExterno = matrExtAnt
            .NomeBenef = nomeAnt
            .CodEmpresaAtu = sCodEmp
            .NroFilialAtu = filialAnt
            .CodTipoPessoaAtu = ""
            .NroMatrExternoAtu = matrExtAnt
            .Ocorrencia = pMens
            ' The save and the Retorno check follow the same rule as in fGravaOccor.
            .Salva(1)
            If .Retorno Then
                fGravaOccorDepPAlim = -1
                Exit Function
            End If
        End With
        lgOcorr = 1 'Não zera a quantidade de folhas utilizada.
        fGravaOccorDepPAlim = 0
        Exit Function

TrataErro:

        Dim resposta As Short

        resposta = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF Pensão Alimentícia")
        Select Case resposta
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaOccorDepPAlim = -1
        Resume Exit_Renamed
Exit_Renamed:

    End Function
End Class
