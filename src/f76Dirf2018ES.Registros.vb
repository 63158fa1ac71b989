' Writes the lines of a DIRF text file and records per-person occurrence entries for this form.
' Each record builder puts a fixed or formatted text into a shared form field and hands it to
' fGravaDirf, which trims it and prints it as one line to the already open file ArqMagto. The two
' occurrence writers fill the shared oDrfOcor object, either from the current dsethea row or from
' the form's ...Ant fields. They skip the save when the key already exists, and both paths set
' lgOcorr to 1. Every routine returns 0 on success and -1 on failure, with errors sent to
' oErr.CR_TrataErros.
Option Strict Off
Option Explicit On

Imports VBA
Imports VB = VBLibrary.ComVBConsts
Imports vb2017.vbObjetos
Imports VBLibrary.VB6Methods
Imports CR77Lib

Partial Friend Class f76Dirf2018ES
    Inherits VBLibrary.VB6Form

    ' definições das rotinas
    Private Function fGeraReg3() As Short

        On Error GoTo erro_geral

        vr_Tp2_Tot = 0

        ' Zeroes each vtDirf cell with indices 1 to 13 by 1 to 40; any row or column 0 keeps its
        ' value. Nothing is written to the file here.
        For ii As Short = 1 To 13
            For i As Short = 1 To 40
                vtDirf(ii, i) = 0
            Next
        Next

        Return 0

erro_geral:
        ' A handler result of 4 retries the failing statement and 5 skips it; any other result
        ' makes the function return -1.
        Select Case oErr.CR_TrataErros((Err().Number), ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        Return -1

    End Function

    Private Function fGeraReg9() As Short
        Dim lResult As Short

        On Error GoTo erro_geral

        ' The record is 730 nines. fGravaDirf trims only spaces, so all 730 characters reach the
        ' file.
        RegDirf99.Dir99Fill01 = String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01

        lResult = fGravaDirf((RegDirf99Tx))
        ' A -1 from fGravaDirf is passed straight up so the caller can stop the generation.
        If lResult = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If

        Return 0

erro_geral:
        Select Case oErr.CR_TrataErros((Err().Number), ErrorToString(), 0, "Geração DIRF - Reg9")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGeraReg9 = -1
    End Function

    Private Function fGeraRegCodReceita(ByVal pCodRetencao As String) As Short
        Dim lResult As Short

        On Error GoTo erro_geral

        ' acha registros do codigo da receita

        RegDirf01Tx = "IDREC|" & Format6(pCodRetencao, "0000", 0, 0) & "|"

        lResult = fGravaDirf((RegDirf01Tx))
        If lResult = -1 Then
            fGeraRegCodReceita = -1
            Exit Function
        End If

        Return 0

erro_geral:
        Select Case oErr.CR_TrataErros((Err().Number), ErrorToString(), 0, "Geração DIRF - CódigoReceita")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGeraRegCodReceita = -1
    End Function

    Private Function fGeraRegFimDirf() As Short
        Dim lResult As Short

        On Error GoTo erro_geral

        RegDirf01Tx = "FIMDirf|"

        lResult = fGravaDirf((RegDirf01Tx))
        If lResult = -1 Then
            fGeraRegFimDirf = -1
            Exit Function
        End If

        Return 0

erro_geral:
        Select Case oErr.CR_TrataErros((Err().Number), ErrorToString(), 0, "Geração DIRF - Registro Final")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGeraRegFimDirf = -1
    End Function

    Private Function fGeraRegIndPagPlanoPrivAssMed() As Short
        Dim lResult As Short

        On Error GoTo erro_geral

        RegDirf01Tx = "PSE|"

        lResult = fGravaDirf((RegDirf01Tx))
        If lResult = -1 Then
            fGeraRegIndPagPlanoPrivAssMed = -1
            Exit Function
        End If

        Return 0

erro_geral:
        Select Case oErr.CR_TrataErros((Err().Number), ErrorToString(), 0, "Geração DIRF - Ind. Pagto Plano Privado Ass. Médica")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGeraRegIndPagPlanoPrivAssMed = -1
    End Function

    Private Function fGravaDirf(ByVal pRegDirfTx As String) As Short
        Dim strWork As String

        ' finaliza a linha
        strWork = ""
        On Error GoTo erro_geral

        ' Leading and trailing spaces are removed before the text is printed as one line.
        strWork = Trim(pRegDirfTx)

        VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, strWork)

        fGravaDirf = 0

saida:
        Exit Function

erro_geral:
        Select Case oErr.CR_TrataErros((Err().Number), Err().Description, 0, "Gravação DIRF")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        ' After an unhandled error the result is -1, and Resume saida clears the error state and
        ' leaves through the normal exit.
        fGravaDirf = -1
        Resume saida
    End Function

    Private Function fGravaOccorDepPAlim(ByVal pMens As String) As Object
        Dim oOcorrencia As oDirfOcorrencia
        On Error GoTo erro_geral
        ' The key comes from sCodEmp and the form fields filialAnt, codRetAnt and codPesAnt, not
        ' from the recordset.
        oOcorrencia = oDrfOcor
        ' verifica se existe a chave
        oOcorrencia.CodEmpresa = sCodEmp ' empresa
        oOcorrencia.NroFilial = filialAnt
        oOcorrencia.CodRetencao = codRetAnt
        oOcorrencia.CodPessoa = codPesAnt

        ' An existing key adds no second entry, but lgOcorr is still set and 0 returned, so a
        ' duplicate counts as recorded.
        If oOcorrencia.BuscaChave() Then
            lgOcorr = 1
            fGravaOccorDepPAlim = 0
            Exit Function
        End If

        ' Person type and grouping stay blank, and matrExtAnt fills both the registration and the
        ' current registration.
        oOcorrencia.CodTipoPessoa = ""
        oOcorrencia.CodAgrupMatr = ""
        oOcorrencia.NroMatrExterno = matrExtAnt
        oOcorrencia.NomeBenef = nomeAnt
        oOcorrencia.CodEmpresaAtu = sCodEmp
        oOcorrencia.NroFilialAtu = filialAnt
        oOcorrencia.CodTipoPessoaAtu = ""
        oOcorrencia.NroMatrExternoAtu = matrExtAnt
        oOcorrencia.Ocorrencia = pMens
        ' grava
        oOcorrencia.Salva(1)
        ' A true Retorno means the save failed; -1 is returned and lgOcorr is left unchanged.
        If oOcorrencia.Retorno Then
            fGravaOccorDepPAlim = -1
            Exit Function
        End If

        oOcorrencia = Nothing
        lgOcorr = 1
        fGravaOccorDepPAlim = 0

saida:
        Exit Function

erro_geral:
        Select Case oErr.CR_TrataErros((Err().Number), ErrorToString(), 0, "Ocorrências DIRF Pensão Alimentícia")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGravaOccorDepPAlim = -1
        Resume saida

    End Function

    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short
        Dim oOcorrencia As oDirfOcorrencia

        On Error GoTo erro_geral

        oOcorrencia = oDrfOcor
        ' chave do registro
        If pTpOrg = 1 Then
            oOcorrencia.CodEmpresa = CStr(dsethea.Fields("fihCodEmpresa").Value)
            oOcorrencia.NroFilial = CShort(dsethea.Fields("fihNroFilial").Value)
            oOcorrencia.CodRetencao = CStr(dsethea.Fields("tppCodRetencao").Value)
            ' CStr, CShort and CInt raise an error on a null or non-numeric field, which sends
            ' control to erro_geral.
            oOcorrencia.CodPessoa = CInt(dsethea.Fields("fihCodPessoa").Value)
        Else
            oOcorrencia.CodEmpresa = CStr(dsethea.Fields("behCodEmpresa").Value)
            oOcorrencia.NroFilial = CShort(dsethea.Fields("behNroFilial").Value)
            oOcorrencia.CodRetencao = CStr(dsethea.Fields("behCodRetencao").Value)
            oOcorrencia.CodPessoa = CInt(dsethea.Fields("behCodBenefExt").Value)
        End If

        ' verifica se existe a chave
        If oOcorrencia.BuscaChave() Then
            lgOcorr = 1
            fGravaOccor = 0
            Exit Function
        End If

        If pTpOrg = 1 Then
            ' The current-company, branch, person-type and registration values come from the mte
            ' and pes columns of the same row, so they can differ from the fih key values.
            oOcorrencia.CodTipoPessoa = CStr(dsethea.Fields("fihTipoPessoa").Value)
            oOcorrencia.CodAgrupMatr = CStr(dsethea.Fields("fihCodAgrupMatr").Value)
            oOcorrencia.NroMatrExterno = CInt(dsethea.Fields("fihNroMatrExterno").Value)
            oOcorrencia.NomeBenef = CStr(dsethea.Fields("mteNomeExtenso").Value)
            oOcorrencia.CodEmpresaAtu = CStr(dsethea.Fields("MteCodEmpresa").Value)
            oOcorrencia.NroFilialAtu = CShort(dsethea.Fields("mteNroFilial").Value)
            oOcorrencia.CodTipoPessoaAtu = CStr(dsethea.Fields("pesTipoPessoa").Value)
            oOcorrencia.NroMatrExternoAtu = CInt(dsethea.Fields("mteNroMatrExterno").Value)
            oOcorrencia.Ocorrencia = "CPF Inválido - Colaborador"
        Else
            oOcorrencia.CodTipoPessoa = ""
            oOcorrencia.CodAgrupMatr = ""
            ' behCodBenefExt serves as the person code, the registration and the current
            ' registration for an external beneficiary.
            oOcorrencia.NroMatrExterno = CInt(dsethea.Fields("behCodBenefExt").Value)
            oOcorrencia.NomeBenef = CStr(dsethea.Fields("behNomeBenef").Value)
            oOcorrencia.CodEmpresaAtu = CStr(dsethea.Fields("behCodEmpresa").Value)
            oOcorrencia.NroFilialAtu = CShort(dsethea.Fields("behNroFilial").Value)
            oOcorrencia.CodTipoPessoaAtu = ""
            oOcorrencia.NroMatrExternoAtu = CInt(dsethea.Fields("behCodBenefExt").Value)
            oOcorrencia.Ocorrencia = "CPF Inválido - Benef.Externo"
        End If

        ' grava
        oOcorrencia.Salva(1)
        ' A true Retorno after Salva means failure; the function returns -1 without setting
        ' lgOcorr.
        If oOcorrencia.Retorno Then
            fGravaOccor = -1
            Exit Function
        End If

        oOcorrencia = Nothing
        lgOcorr = 1
        fGravaOccor = 0

saida:
        Exit Function

erro_geral:
        Select Case oErr.CR_TrataErros((Err().Number), ErrorToString(), 0, "Ocorrências DIRF")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGravaOccor = -1
        Resume saida
    End Function

End Class
