' Builds the fixed-width lines of the ArqMagto output file and records occurrences for invalid
' CPFs. fGeraReg3 and fGeraReg9 each assemble a record's text into a shared buffer (RegDirf03Tx,
' RegDirf99Tx) and pass only a type number to fGravaDirf. fGravaDirf picks the buffer that matches
' that number, so the buffer must be filled before the call. State shared across calls: vr_Tp2_Tot
' is raised by fGravaDirf for each type 2 line, then read and cleared by fGeraReg3. vtDirf holds
' the amounts that fGeraReg3 writes and then zeroes. Errors go to CR_TrataErros, and any failure
' returns -1.
Imports ADODB
Imports VBLibrary

Partial Friend Class f76Dirf2007Retr
  Inherits VB6Form

  ''' <summary>
  ''' Writes the type 3 totals line for the group that just ended (cdret_ant, filial_ant), then
  ''' clears the accumulators so the next group starts from zero. It returns 0 on success or on a
  ''' skip, and -1 when the write fails or the error handler gives any answer other than 4 or 5.
  ''' </summary>
  Private Function fGeraReg3() As Short

    On Error GoTo erro_fGeraReg3

    ' No type 3 record is written when option 2 is selected. None is written either when option 3
    ' is selected and the branch in filial_ant has situation "E". The totals are still cleared at
    ' zeraAcum in both cases.
    If opSitEst(2).Value Or _
       (opSitEst(3).Value And vtSitEst(filial_ant) = "E") Then
      GoTo zeraAcum
    End If

    With RegDirf03
      ' vrNrSeq is the running line sequence and must be advanced before Dir03NumSeq is formatted.
      ' vrRegDisq is advanced in step with it.
      vrRegDisq += 1
      vrNrSeq += 1
      .Dir03NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
      .Dir03Tipo.Value = "3"
      .Dir03Cgc.Value = VB6Methods.Format6(cgcDecl, "00000000000000", 0, 0)
      ' The zero mask pads on the left, so a retention code of 561 becomes "0561".
      .Dir03CodRet.Value = VB6Methods.Format6(cdret_ant, "0000", 0, 0)
      ' vr_Tp2_Tot holds the type 2 lines written by fGravaDirf since the last reset at zeraAcum.
      .Dir03TotReg02.Value = VB6Methods.Format6(vr_Tp2_Tot, "00000000", 0, 0)
      .Dir03Fill02.Value = Space(67)

      ' Each of the 39 amounts is taken from row 1 to 13 and column 1 to 3 of vtDirf. The first 13
      ' and the last 2 characters of the masked text are kept, which drops the separator. If
      ' Format6 yields "0000000001234.50" for 1234.5, the field becomes "000000000123450", 15
      ' digits with the decimals implied.
      .Dir03Rend01.Value = Strings.Left(VB6Methods.Format6((vtDirf(1, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(1, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc01.Value = Strings.Left(VB6Methods.Format6((vtDirf(1, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(1, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF01.Value = Strings.Left(VB6Methods.Format6((vtDirf(1, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(1, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend02.Value = Strings.Left(VB6Methods.Format6((vtDirf(2, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(2, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc02.Value = Strings.Left(VB6Methods.Format6((vtDirf(2, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(2, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF02.Value = Strings.Left(VB6Methods.Format6((vtDirf(2, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(2, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend03.Value = Strings.Left(VB6Methods.Format6((vtDirf(3, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(3, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc03.Value = Strings.Left(VB6Methods.Format6((vtDirf(3, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(3, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF03.Value = Strings.Left(VB6Methods.Format6((vtDirf(3, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(3, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend04.Value = Strings.Left(VB6Methods.Format6((vtDirf(4, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(4, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc04.Value = Strings.Left(VB6Methods.Format6((vtDirf(4, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(4, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF04.Value = Strings.Left(VB6Methods.Format6((vtDirf(4, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(4, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend05.Value = Strings.Left(VB6Methods.Format6((vtDirf(5, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(5, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc05.Value = Strings.Left(VB6Methods.Format6((vtDirf(5, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(5, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF05.Value = Strings.Left(VB6Methods.Format6((vtDirf(5, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(5, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend06.Value = Strings.Left(VB6Methods.Format6((vtDirf(6, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(6, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc06.Value = Strings.Left(VB6Methods.Format6((vtDirf(6, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(6, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF06.Value = Strings.Left(VB6Methods.Format6((vtDirf(6, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(6, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend07.Value = Strings.Left(VB6Methods.Format6((vtDirf(7, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(7, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc07.Value = Strings.Left(VB6Methods.Format6((vtDirf(7, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(7, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF07.Value = Strings.Left(VB6Methods.Format6((vtDirf(7, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(7, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend08.Value = Strings.Left(VB6Methods.Format6((vtDirf(8, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(8, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc08.Value = Strings.Left(VB6Methods.Format6((vtDirf(8, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(8, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF08.Value = Strings.Left(VB6Methods.Format6((vtDirf(8, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(8, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend09.Value = Strings.Left(VB6Methods.Format6((vtDirf(9, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(9, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc09.Value = Strings.Left(VB6Methods.Format6((vtDirf(9, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(9, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF09.Value = Strings.Left(VB6Methods.Format6((vtDirf(9, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(9, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend10.Value = Strings.Left(VB6Methods.Format6((vtDirf(10, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(10, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc10.Value = Strings.Left(VB6Methods.Format6((vtDirf(10, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(10, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF10.Value = Strings.Left(VB6Methods.Format6((vtDirf(10, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(10, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend11.Value = Strings.Left(VB6Methods.Format6((vtDirf(11, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(11, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc11.Value = Strings.Left(VB6Methods.Format6((vtDirf(11, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(11, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF11.Value = Strings.Left(VB6Methods.Format6((vtDirf(11, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(11, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend12.Value = Strings.Left(VB6Methods.Format6((vtDirf(12, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(12, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc12.Value = Strings.Left(VB6Methods.Format6((vtDirf(12, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(12, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF12.Value = Strings.Left(VB6Methods.Format6((vtDirf(12, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(12, 3)), "0000000000000.00", 0, 0), 2)

      .Dir03Rend13.Value = Strings.Left(VB6Methods.Format6((vtDirf(13, 1)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(13, 1)), "0000000000000.00", 0, 0), 2)
      .Dir03Dedc13.Value = Strings.Left(VB6Methods.Format6((vtDirf(13, 2)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(13, 2)), "0000000000000.00", 0, 0), 2)
      .Dir03IRRF13.Value = Strings.Left(VB6Methods.Format6((vtDirf(13, 3)), "0000000000000.00", 0, 0), 13) & _
         Strings.Right(VB6Methods.Format6((vtDirf(13, 3)), "0000000000000.00", 0, 0), 2)

      ' The widths add up to 730: 8+1+14+4+8+67 = 102, plus 39 amounts of 15 (585) = 687, plus 42
      ' + 1. This holds only if every amount is exactly 15 characters.
      .Dir03Fill03.Value = Space(42)
      .Dir03Fill04.Value = "9"

      ' The order of concatenation sets the line layout: header fields, then Rend, Dedc and IRRF
      ' for each month from 01 to 13, then the fillers. Reordering these lines moves fields within
      ' the record.
      RegDirf03Tx = .Dir03NumSeq.Value & .Dir03Tipo.Value
      RegDirf03Tx &= .Dir03Cgc.Value & .Dir03CodRet.Value
      RegDirf03Tx &= .Dir03TotReg02.Value & .Dir03Fill02.Value
      RegDirf03Tx &= .Dir03Rend01.Value
      RegDirf03Tx &= .Dir03Dedc01.Value & .Dir03IRRF01.Value
      RegDirf03Tx &= .Dir03Rend02.Value & .Dir03Dedc02.Value
      RegDirf03Tx &= .Dir03IRRF02.Value & .Dir03Rend03.Value
      RegDirf03Tx &= .Dir03Dedc03.Value & .Dir03IRRF03.Value
      RegDirf03Tx &= .Dir03Rend04.Value & .Dir03Dedc04.Value
      RegDirf03Tx &= .Dir03IRRF04.Value & .Dir03Rend05.Value
      RegDirf03Tx &= .Dir03Dedc05.Value & .Dir03IRRF05.Value
      RegDirf03Tx &= .Dir03Rend06.Value & .Dir03Dedc06.Value
      RegDirf03Tx &= .Dir03IRRF06.Value & .Dir03Rend07.Value
      RegDirf03Tx &= .Dir03Dedc07.Value & .Dir03IRRF07.Value
      RegDirf03Tx &= .Dir03Rend08.Value & .Dir03Dedc08.Value
      RegDirf03Tx &= .Dir03IRRF08.Value & .Dir03Rend09.Value
      RegDirf03Tx &= .Dir03Dedc09.Value & .Dir03IRRF09.Value
      RegDirf03Tx &= .Dir03Rend10.Value & .Dir03Dedc10.Value
      RegDirf03Tx &= .Dir03IRRF10.Value & .Dir03Rend11.Value
      RegDirf03Tx &= .Dir03Dedc11.Value & .Dir03IRRF11.Value
      RegDirf03Tx &= .Dir03Rend12.Value & .Dir03Dedc12.Value
      RegDirf03Tx &= .Dir03IRRF12.Value & .Dir03Rend13.Value
      RegDirf03Tx &= .Dir03Dedc13.Value & .Dir03IRRF13.Value
      RegDirf03Tx &= .Dir03Fill03.Value & .Dir03Fill04.Value
      Dim iTipoRegistro As Short = 3

      ' On failure the function returns at once and skips zeraAcum, so vr_Tp2_Tot and vtDirf keep
      ' the group's values.
      If fGravaDirf(iTipoRegistro) = -1 Then
        fGeraReg3 = -1
        Exit Function
      End If

    End With

zeraAcum:

    ' The count is cleared only after the type 3 line is written, so each type 3 line reports the
    ' type 2 lines of its own group.
    vr_Tp2_Tot = 0

    Dim vrLinha As Short, vrColuna As Short
    ' All columns from 1 to 7 are zeroed, although only columns 1 to 3 are written above.
    For vrLinha = 1 To 13
      For vrColuna = 1 To 7
        vtDirf(vrLinha, vrColuna) = 0
      Next vrColuna
    Next vrLinha

    Exit Function

erro_fGeraReg3:

    ' Answer 4 retries the failing statement and answer 5 carries on with the next one. Any other
    ' answer falls through and returns -1.
    Dim Resp As Short = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg3 - " & cgcDecl)
    Select Case Resp
      Case 4  '-Retry
        Resume
      Case 5  '-Ignore
        Resume Next
    End Select

    fGeraReg3 = -1

  End Function

  ''' <summary>
  ''' Writes the closing line: 730 "9" characters. It uses no sequence number and touches no
  ''' counters. It returns -1 if fGravaDirf fails or the error handler gives an answer other than 4
  ''' or 5.
  ''' </summary>
  Private Function fGeraReg9() As Short

    On Error GoTo erro_fGeraReg9

    With RegDirf99
      .Dir99Fill01.Value = VB6Methods.String6(730, "9")
    End With

    RegDirf99Tx = RegDirf99.Dir99Fill01.Value

    Dim iTipo9 As Short = 9

    If fGravaDirf(iTipo9) = -1 Then
      fGeraReg9 = -1
      Exit Function
    End If

    Exit Function

erro_fGeraReg9:

    Dim Resp As Short = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg9")
    Select Case Resp
      Case 4  '-Retry
        Resume
      Case 5  '-Ignore
        Resume Next
    End Select

    fGeraReg9 = -1

  End Function

  ''' <summary>
  ''' pTpReg selects which prepared buffer is written: 1, 2, 3 or 9. Any other value writes nothing
  ''' and returns 0. Only type 2 raises vr_Tp2_Tot.
  ''' </summary>
  Private Function fGravaDirf(ByRef pTpReg As Short) As Short

    ' Each buffer is copied into this 730-character holder before it is printed as one line of
    ' ArqMagto.
    Dim vrLinhaTx As New VB6FixedString(730)

    On Error GoTo erro_fGravaDirf

    Select Case pTpReg
      Case 1
        vrLinhaTx.Value = RegDirf01Tx
        VB6FileMethods.FilePrintLine6(ArqMagto, vrLinhaTx.Value)
      Case 2
        vrLinhaTx.Value = RegDirf02Tx
        VB6FileMethods.FilePrintLine6(ArqMagto, vrLinhaTx.Value)
        ' The count goes up after the print. If the print raises and the answer is 5, Resume Next
        ' lands on this increment, so the line is counted even though it was not written.
        vr_Tp2_Tot += 1
      Case 3
        vrLinhaTx.Value = RegDirf03Tx
        VB6FileMethods.FilePrintLine6(ArqMagto, vrLinhaTx.Value)
      Case 9
        vrLinhaTx.Value = RegDirf99Tx
        VB6FileMethods.FilePrintLine6(ArqMagto, vrLinhaTx.Value)
    End Select

Saida:
    Exit Function

erro_fGravaDirf:

    ' Answer 4 retries the failing statement and 5 continues after it. Any other answer returns -1
    ' through Saida. A successful write returns 0, the default.
    Dim Resp As Short = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
    Select Case Resp
      Case 4  '-Retry
        Resume
      Case 5  '-Ignore
        Resume Next
    End Select

    fGravaDirf = -1
    Resume Saida

  End Function

  ''' <summary>
  ''' Saves an invalid-CPF occurrence built from the current dsethea row, unless one already exists
  ''' for the same key. lgOcorr is set to 1 when a matching key is found or the save succeeds. It
  ''' returns -1 when Retorno reports a save failure or the error handler gives an answer other than
  ''' 4 or 5.
  ''' </summary>
  Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

    On Error GoTo erro_fGravaOccor

    With oDrfOcor

      ' When pTpOrg is 1 the key comes from the employee columns (fih…, tppCodRetencao). Any other
      ' value uses the external-beneficiary columns (beh…). dsethea must already be positioned on
      ' the row being processed.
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

      ' A true BuscaChave means the key is already stored. The function returns 0 with lgOcorr set
      ' and saves nothing.
      If .BuscaChave Then
        lgOcorr = 1
        fGravaOccor = 0
        Exit Function
      End If

      ' The descriptive fields are filled only for a new key. For external beneficiaries the
      ' person-type and grouping fields are empty, and behCodBenefExt is used as the matriculation
      ' number.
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
        .NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
        .NomeBenef = dsethea.Fields("behNomeBenef").Value
        .CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
        .NroFilialAtu = dsethea.Fields("behNroFilial").Value
        .CodTipoPessoaAtu = ""
        .NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value
        .Ocorrencia = "CPF Inválido - Benef.Externo"
      End If

      ' If Retorno is true after Salva, the function returns -1 and leaves lgOcorr unchanged.
      .Salva(1)

      If .Retorno Then
        fGravaOccor = -1
        Exit Function
      End If

    End With

    lgOcorr = 1

Saida:
    Exit Function

erro_fGravaOccor:

    ' This handler reads answers 4 and 5 the same way as the others in this class. Any other
    ' answer returns -1 through Saida.
    Dim Resp As Short = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Ocorrências DIRF")
    Select Case Resp
      Case 4  '-Retry
        Resume
      Case 5  '-Ignore
        Resume Next
    End Select

    fGravaOccor = -1
    Resume Saida

  End Function

End Class
