Imports VB6 = Microsoft.VisualBasic.Strings
Imports VBLibrary.ModFuncoesSIC
Imports VBLibrary.ModFuncoes
Imports VBLibrary.VB6Files
Imports VBLibrary.VBRUN
Imports VBLibrary.Compatibility.VB6Support
Imports CR77Lib.ModSQL
Imports CR77Lib.ModObj
Imports CR77Lib.ModEmp
Partial Friend Class f76Dirf2016RRA
  Inherits VBLibrary.VB6Form

  ''' <summary>
  ''' Writes every return line for the beneficiary held in oDrf, one fGravaDirf call per line, in
  ''' the fixed order of the blocks below. Returns 0 when the branch is skipped or all writes are
  ''' done, and -1 when a write returns -1 or the error prompt is not answered with Retry or Ignore.
  ''' RegDirf02 and RegDirf02Tx are shared buffers. Each monthly block fills all 13 fields again
  ''' before it builds its line, so a block that filled fewer would carry over amounts from the
  ''' block before it.
  ''' </summary>
  Private Function fGeraReg2() As Short

    ' ncRet holds the button returned by the error handler, and nRet holds the result of each
    ' write.
    Dim ncRet As Short
    ' nRet is overwritten by every fGravaDirf call and tested against -1 straight after it, so no
    ' result carries over from one write to the next. ncRet, declared above it, is only set inside
    ' EXIT_FUNCTION.
    Dim nRet As Short

    ' These hold the parts of the group rule read in the private pension block. They are not used
    ' elsewhere.
    Dim sRegraGrupo As String = ""
    ' nInd is the 1-based position where the next piece of the group rule starts. It begins at 1
    ' and then moves to one place past each # that is found.
    Dim nInd As Short
    ' nFim holds the position of the # that closes the current piece, as InStr returns it. A value
    ' of 0 means no # was found from nInd onward.
    Dim nFim As Short
    ' sCodRubrica receives the piece between the first and the second #, and it becomes the second
    ' field of the INFPC line.
    Dim sCodRubrica As String = ""
    ' sTipoRubrica receives the piece before the first #. Val of this text chooses the record-name
    ' pair for the private pension block and must come out as 1, 2, 3 or 4.
    Dim sTipoRubrica As String = ""

    ' sObservacao receives everything after the second #. It is passed through fElimEsp and
    ' becomes the third field of the INFPC line.
    Dim sObservacao As Object = Nothing

    ' From here on, any runtime error jumps to EXIT_FUNCTION, where the chosen button decides
    ' whether the run goes on or ends with -1.
    On Error GoTo EXIT_FUNCTION

    'Testar filial estrita
    If opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E" Then
      ' Option 3, together with an E flag for this branch in vtSitEst, skips the beneficiary
      ' without writing a single line. The return is 0, the same value given after a full write,
      ' so this case cannot be told apart from success by the return code.
      Return 0
    End If

    '01 Rendimentos Tributáveis, Contribuição Previdenciária Oficial e Contribuição a Entidades de Previdência Complementar, pagas com recursos do trabalhador:
    If oDrf.Rend14 <> 0 Or oDrf.DedPrevOfic14 <> 0 Or oDrf.DedPrevPriv14 <> 0 Or oDrf.DedDp14 <> 0 Or oDrf.DedPensaoAl14 <> 0 Or oDrf.IR14 <> 0 Or oDrf.ParcIsentaAposent14 <> 0 Or oDrf.DiariasAjudaCusto14 <> 0 Or oDrf.IndenRescContrTrab14 <> 0 Or oDrf.AbonoPecuniario14 <> 0 Or oDrf.PensaoAposRefor14 <> 0 Or oDrf.VoluntarioFifa14 <> 0 Or oDrf.MedicoResidente14 <> 0 Or oDrf.LucrosDividPagos1996 <> 0 Or oDrf.VlrPagTitualSocioEPP <> 0 Or oDrf.OutrRendIsentos14 <> 0 Then
      'Regiso 02 - Beneficiário - BPFDEC
      If oDrf.TipoPessoa = 1 Then
        ' A person's name is cut to 60 characters and the line ends with an extra empty field
        ' (||). A legal entity's name is cut to 150 characters and the line ends with a single
        ' pipe.
        RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 60) & "||"
      Else
        ' Every TipoPessoa value other than 1 comes here, not only one other code. For type 1,
        ' identification X and a 70-character name, the line is BPFDEC|X|, then the first 60
        ' characters of the name after fElimEsp, then ||. The cut is taken after fElimEsp has run.
        RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 150) & "|"
      End If

      ' This header goes out once, before any value record, and only when one of the values
      ' tested above is not 0, so it comes before every other line written for the beneficiary.
      nRet = fGravaDirf(RegDirf02Tx)
      ' Only -1 stops the run. It is passed straight back to the caller, and nothing written
      ' earlier for this beneficiary is undone here. Any other return from fGravaDirf lets the
      ' next block go on.
      If nRet = -1 Then
        ' A -1 from the header write returns before any value record of this beneficiary is
        ' attempted, because every value record is built after this point.
        Return -1
      End If
    End If

    ' Only the 14 value decides whether this record is written. When it is 0 the record is left
    ' out, even if some of the monthly values 01 to 13 are not 0. Each block below follows the
    ' same rule with its own 14 value.
    If oDrf.Rend14 <> 0 Then

      'Registro 02 - Leiaute do Registro RTRT
      With oDrf
        ' VB6.Format with the mask 00000000000.00 gives 11 integer digits, a decimal separator and
        ' 2 decimals. Left 11 and Right 2 then drop the separator, whatever character the locale
        ' uses, and leave a 13-digit amount in cents. For 1234.5 the mask gives 00000001234.50,
        ' and the field becomes 0000000123450. A value of 100000000000 or more has more than 11
        ' integer digits, and Left keeps only the first 11 of them. A negative value starts with a
        ' minus sign, which takes one of the 11 leading places.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.Rend01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend01, "00000000000.00"), 2)
        ' Month n of the source goes into Dir02Rendn of the buffer, so a value's position in the
        ' line follows its two-digit suffix. Swapping two of these assignments would swap the two
        ' amounts in the output line.
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.Rend02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.Rend03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.Rend04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.Rend05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.Rend06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.Rend07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.Rend08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.Rend09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.Rend10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.Rend11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.Rend12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend12, "00000000000.00"), 2)
        ' The thirteenth field is the last monthly amount. Rend14, which opened this block, is not
        ' masked here and does not reach the buffer.
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.Rend13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.Rend13, "00000000000.00"), 2)
      End With

      ' fFmtVlr13x2 receives the 13-digit string, with no separator, and its result is what goes
      ' into the line. The same step follows the mask in every block.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      ' fFmtVlr13x2 is applied once to each field, and only after all 13 have been masked.
      ' Applying it to a field a second time would give it its own earlier result instead of the
      ' 13-digit string.
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' chkExigSusp at 0 gives the RT record name, and any other value gives the ES name with the
      ' same 13 amounts. The line holds the name, the 13 values and a closing pipe. The 14 value
      ' only decides whether the record is written and never goes into it.
      RegDirf02Tx = If(chkExigSusp.Value = 0, "RTRT", "ESRT") & "|" & RegDirf02.Dir02Rend01 & _
                                                                    "|" & RegDirf02.Dir02Rend02 & _
                                                                    "|" & RegDirf02.Dir02Rend03
      ' The line grows in steps that each append two more values, every value preceded by a pipe.
      ' Only the order of the pieces matters, not how they are split across statements.
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      ' Counting the closing pipe added here, the concatenation puts 14 pipes into the line: one
      ' before each of the 13 values and one after the last value.
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' The result is checked only for -1. Any other value, whatever it means inside fGravaDirf,
      ' lets the RTPO block below run.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    ' RTPO does not depend on RTRT. A beneficiary whose only non-zero total is DedPrevOfic14 gets
    ' the header and an RTPO line, with no RTRT line between them.
    If oDrf.DedPrevOfic14 <> 0 Then

      'Registro 02 - Leiaute do Registro RTPO
      With oDrf
        ' These lines use the same mask as RTRT, now reading DedPrevOfic01 to DedPrevOfic13, and
        ' they overwrite every RTRT amount still held in the shared buffer. For 87.25 the mask
        ' gives 00000000087.25, and the field becomes 0000000008725.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.DedPrevOfic01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.DedPrevOfic02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.DedPrevOfic03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.DedPrevOfic04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.DedPrevOfic05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.DedPrevOfic06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.DedPrevOfic07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.DedPrevOfic08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.DedPrevOfic09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.DedPrevOfic10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.DedPrevOfic11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.DedPrevOfic12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.DedPrevOfic13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevOfic13, "00000000000.00"), 2)
      End With

      ' Each masked 13-digit field of this block goes through fFmtVlr13x2 in the same order, 01 to
      ' 13, before the line is built.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' With chkExigSusp at 0 the line starts RTPO|, and otherwise ESPO|. The 13 amounts that
      ' follow are the same in both cases.
      RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPO", "ESPO") & "|" & RegDirf02.Dir02Rend01 & _
                                                                    "|" & RegDirf02.Dir02Rend02 & _
                                                                    "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' A -1 here stops the run before RTDP, RTIRF and every later record. The header, and any
      ' RTRT line already written for this beneficiary, stay in place.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    ' RTDP is tested third, after RTPO. When present, its line therefore comes after any RTPO line
    ' of the same beneficiary.
    If oDrf.DedDp14 <> 0 Then

      'Registro 02 - Leiaute do Registro RTDP
      With oDrf
        ' DedDp01 to DedDp13 replace whatever the previous block left in the buffer. A month with
        ' value 0 masks to 00000000000.00 and becomes thirteen zeros before fFmtVlr13x2 runs.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.DedDp01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.DedDp02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.DedDp03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.DedDp04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.DedDp05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.DedDp06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.DedDp07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.DedDp08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.DedDp09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.DedDp10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.DedDp11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.DedDp12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.DedDp13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedDp13, "00000000000.00"), 2)
      End With

      ' The same formatting pass as in the blocks above, here applied to the dependant amounts
      ' just masked.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' The RT or ES choice is read from chkExigSusp again for each line, so every block follows
      ' the checkbox state at the moment its line is built.
      RegDirf02Tx = If(chkExigSusp.Value = 0, "RTDP", "ESDP") & "|" & RegDirf02.Dir02Rend01 & _
                                                                    "|" & RegDirf02.Dir02Rend02 & _
                                                                    "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' As with the other writes, a -1 here returns at once, and the IR block below is not
      ' reached.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    ' IR is the fourth single-line block. Its 14 value is also one of the totals the header test
    ' looked at, so the header always comes before this line.
    If oDrf.IR14 <> 0 Then

      'Registro 02 - Leiaute do Registro RTIR
      With oDrf
        ' IR01 to IR13 are masked the same way. For 1500 the mask gives 00000001500.00, and the
        ' field becomes 0000000150000. Format rounds a value with more than two decimals, so only
        ' two decimal digits reach the field.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.IR01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.IR02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.IR03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.IR04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.IR05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.IR06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.IR07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.IR08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.IR09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.IR10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.IR11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.IR12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.IR13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IR13, "00000000000.00"), 2)
      End With

      ' The formatting pass runs on the 13 IR fields in month order.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' The plain name here has five letters, RTIRF, while the ES name keeps four.
      RegDirf02Tx = If(chkExigSusp.Value = 0, "RTIRF", "ESIR") & "|" & RegDirf02.Dir02Rend01 & _
                                                                   "|" & RegDirf02.Dir02Rend02 & _
                                                                   "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' A -1 here leaves the private pension and alimony blocks unwritten, together with all the
      ' exempt-income records that follow.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    ' This block writes two lines, INFPC and then the value record. Its record name comes from the
    ' group rule rather than from one fixed pair.
    If oDrf.DedPrevPriv14 <> 0 Then

      'Registro 02 - Leiaute do Registro RTPP
      With oDrf
        ' The DedPrevPriv amounts are masked before the group rule is read. A rule that fails to
        ' parse therefore jumps to EXIT_FUNCTION while the buffer already holds these amounts.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.DedPrevPriv01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.DedPrevPriv02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.DedPrevPriv03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.DedPrevPriv04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.DedPrevPriv05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.DedPrevPriv06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.DedPrevPriv07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.DedPrevPriv08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.DedPrevPriv09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.DedPrevPriv10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.DedPrevPriv11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.DedPrevPriv12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.DedPrevPriv13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DedPrevPriv13, "00000000000.00"), 2)
      End With

      ' These fields get the same formatting pass before the rule is read, and nothing below
      ' changes them before the value record is built.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' The group rule comes back as type#code#observation and is split on its first two # signs.
      ' For 1#ABC#text the type is 1, the code ABC and the observation text. When a # is missing,
      ' InStr returns 0, the length handed to Mid turns negative, and Mid raises an error that
      ' goes to EXIT_FUNCTION. The same happens when the rule is an empty string.
      sRegraGrupo = CR77Lib.oModObj.CR_f77GetExprGrupamento(P_EmpRubrica, vrCodGrupo, 207)
      ' Positions start at 1 because InStr and Mid count from 1. The three pieces are read in
      ' order, and each search starts right after the # found before it.
      nInd = 1
      ' If the rule holds no # at all, nFim comes back as 0 here.
      nFim = InStr(nInd, sRegraGrupo, "#")
      ' For 1#ABC#text, nFim is 2, and Mid(s, 1, 2 - 1) gives 1. The length nFim - nInd never
      ' includes the # itself.
      sTipoRubrica = Mid(sRegraGrupo, nInd, nFim - nInd)
      ' This steps past the #, so the next search starts inside the code piece. Searching again
      ' from the old nInd would find the same # and give an empty piece.
      nInd = nFim + 1
      nFim = InStr(nInd, sRegraGrupo, "#")
      ' In the example, InStr from position 3 finds the second # at 6, and Mid(s, 3, 6 - 3) gives
      ' ABC.
      sCodRubrica = Mid(sRegraGrupo, nInd, nFim - nInd)
      nInd = nFim + 1
      ' With nInd at 7, Mid with no length takes text through to the end. A rule that ends right
      ' after the second # gives an empty observation, because Mid returns an empty string when
      ' the start lies past the end.
      sObservacao = Mid(sRegraGrupo, nInd)
      ' A type other than 1 to 4 has no record name, so neither line can be written. It raises the
      ' error a malformed rule raises, so EXIT_FUNCTION names the beneficiary.
      If Val(sTipoRubrica) <> 1 And Val(sTipoRubrica) <> 2 And Val(sTipoRubrica) <> 3 And Val(sTipoRubrica) <> 4 Then Err.Raise(5)

      ' INFPC goes out before the value record it belongs to. A -1 from this write stops the run
      ' before the value record is written.
      RegDirf02Tx = "INFPC|" & sCodRubrica & "|" & fElimEsp(sObservacao) & "|"

      ' For the example rule, the line written is INFPC|ABC|, then fElimEsp applied to text, then
      ' a closing pipe, so it holds three pipes.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

      ' Val reads the leading number of the type. Each of 1, 2, 3 and 4 picks one pair of record
      ' names, and chkExigSusp chooses between the two names of that pair just as in the other
      ' blocks.
      If Microsoft.VisualBasic.Val(sTipoRubrica) = 1 Then
        ' Val of 01 is also 1, so a type written with a leading zero still picks this pair. Each
        ' branch replaces the whole INFPC text that RegDirf02Tx still holds.
        RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPP", "ESPP")
      ElseIf Microsoft.VisualBasic.Val(sTipoRubrica) = 2 Then
        ' Type 2 gives RTFA, or ESFA when chkExigSusp is not 0.
        RegDirf02Tx = If(chkExigSusp.Value = 0, "RTFA", "ESFA")
      ElseIf Microsoft.VisualBasic.Val(sTipoRubrica) = 3 Then
        ' Type 3 gives RTSP, or ESSP when chkExigSusp is not 0.
        RegDirf02Tx = If(chkExigSusp.Value = 0, "RTSP", "ESSP")
      ElseIf Microsoft.VisualBasic.Val(sTipoRubrica) = 4 Then
        ' Type 4 gives RTEP, or ESEP when chkExigSusp is not 0. The four names share a two-letter
        ' prefix and differ in their last two letters.
        RegDirf02Tx = If(chkExigSusp.Value = 0, "RTEP", "ESEP")
      End If

      ' The name chosen above is followed by the 13 amounts filled at the top of this block.
      ' Reading the group rule does not change them.
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & _
                                  "|" & RegDirf02.Dir02Rend02 & _
                                  "|" & RegDirf02.Dir02Rend03
      ' The values are appended to the name chosen just above, in the same two-per-statement
      ' pattern and with the same 14 pipes as the fixed-name blocks.
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' By the time this write runs, INFPC has already been written. A -1 here returns with that
      ' line in place and without its value record.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    ' Unlike the blocks above, this one writes one pair of lines for each detail record rather
    ' than one line for the beneficiary.
    If oDrf.DedPensaoAl14 <> 0 Then

      ' The detail cursor is keyed by the company, branch, retention code and identification of
      ' this beneficiary. TotalSet and MontaSet open it, and the loop runs while Retorno is 0, one
      ' pass for each detail record.
      oDrfDet.CodEmpresa = oDrf.CodEmpresa
      ' All four key fields are copied from oDrf before MontaSet runs, so the detail set always
      ' follows the beneficiary that oDrf holds at this call.
      oDrfDet.NroFilial = oDrf.NroFilial
      oDrfDet.CodRetencao = oDrf.CodRetencao
      oDrfDet.Identificacao = oDrf.Identificacao
      oDrfDet.TotalSet = True
      ' If Retorno is not 0 right after MontaSet, the loop body does not run, and no INFPA or RTPA
      ' line is written even though DedPensaoAl14 is not 0.
      oDrfDet.MontaSet()
      ' Retorno is tested before every pass, so its value after LeProximo decides whether another
      ' detail record is processed.
      While oDrfDet.Retorno = 0
        'Registro 02 - Leiaute do Registro RTPA

        With oDrfDet
          ' RTPA01 to RTPA13 come from the current detail record. Each pass overwrites all 13
          ' fields, so one record's amounts never carry into the next record's line.
          RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(oDrfDet.RTPA01, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA01, "00000000000.00"), 2)
          RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(oDrfDet.RTPA02, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA02, "00000000000.00"), 2)
          RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(oDrfDet.RTPA03, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA03, "00000000000.00"), 2)
          RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(oDrfDet.RTPA04, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA04, "00000000000.00"), 2)
          RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(oDrfDet.RTPA05, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA05, "00000000000.00"), 2)
          RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(oDrfDet.RTPA06, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA06, "00000000000.00"), 2)
          RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(oDrfDet.RTPA07, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA07, "00000000000.00"), 2)
          RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(oDrfDet.RTPA08, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA08, "00000000000.00"), 2)
          RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(oDrfDet.RTPA09, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA09, "00000000000.00"), 2)
          RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(oDrfDet.RTPA10, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA10, "00000000000.00"), 2)
          RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(oDrfDet.RTPA11, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA11, "00000000000.00"), 2)
          RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(oDrfDet.RTPA12, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA12, "00000000000.00"), 2)
          RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(oDrfDet.RTPA13, "00000000000.00"), 11) & Strings.Right(VB6.Format(oDrfDet.RTPA13, "00000000000.00"), 2)
        End With

        ' The formatting pass runs here, for the current detail record only, before its INFPA line
        ' is built.
        RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
        RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
        RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
        RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
        RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
        RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
        RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
        RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
        RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
        RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
        RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
        RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
        RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

        ' The INFPA line holds DepCPF, the birth date, the name and DepRelacao, each followed by a
        ' pipe. It always comes right before the amount line of the same detail record.
        RegDirf02Tx = "INFPA|" & oDrfDet.DepCPF & "|"
        ' A value that IsDate6 rejects leaves the birth date field empty instead of raising an
        ' error.
        If Not VBLibrary.VB6Methods.IsDate6(oDrfDet.DepDtNascto) Then
          ' With no valid date, the text at this point is INFPA|, the CPF, and two pipes in a row,
          ' so the date field is present but empty.
          RegDirf02Tx = RegDirf02Tx & "|"
        Else
          ' The date goes out as yyyymmdd with no separators, so 5 March 1990 becomes 19900305.
          RegDirf02Tx = RegDirf02Tx & CStr(Year(oDrfDet.DepDtNascto)) & VB6.Format(Month(oDrfDet.DepDtNascto), "0#") & VB6.Format(Microsoft.VisualBasic.DateAndTime.Day(oDrfDet.DepDtNascto), "0#") & "|"
        End If

        ' This name is not cut to any length, unlike the 60 and 150 limits in the beneficiary
        ' header.
        RegDirf02Tx = RegDirf02Tx & fElimEsp(VBLibrary.VB6SpecialMethods.ByVal6(oDrfDet.NomeBenef)) & "|"
        ' DepRelacao is appended as stored, with no cut and no fElimEsp, and the pipe after it
        ' closes the INFPA line.
        RegDirf02Tx = RegDirf02Tx & oDrfDet.DepRelacao & "|"

        ' A -1 from the INFPA write leaves the loop and the function together, and the cursor
        ' stays on the current detail record.
        nRet = fGravaDirf(RegDirf02Tx)
        If nRet = -1 Then
          Return -1
        End If

        ' RegDirf02 still holds this detail record's amounts, filled at the top of the pass. A
        ' failed INFPA write above returns before this line is built.
        RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & _
                                                                       "|" & RegDirf02.Dir02Rend02 & _
                                                                       "|" & RegDirf02.Dir02Rend03
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                    "|" & RegDirf02.Dir02Rend05
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                    "|" & RegDirf02.Dir02Rend07
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                    "|" & RegDirf02.Dir02Rend09
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                    "|" & RegDirf02.Dir02Rend11
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                    "|" & RegDirf02.Dir02Rend13 & _
                                    "|"

        ' Each detail record gives one INFPA line and one RTPA line, so three detail records
        ' produce six lines in alternating order.
        nRet = fGravaDirf(RegDirf02Tx)
        If nRet = -1 Then
          Return -1
        End If

        ' LeProximo is the only step that moves the cursor. A return of -1 above leaves the loop
        ' before this step runs.
        oDrfDet.LeProximo()

      End While

    End If

    '14. Outros Registros Existentes no Arquivo De Retorno Ano-Calendário 1996
    'Registro 65 - =RIP65=
    If oDrf.ParcIsentaAposent14 <> 0 Then

      ' The exempt-income records from here on have one fixed name each and are written whatever
      ' chkExigSusp holds. Each one tests only its own 14 value.
      With oDrf
        ' ParcIsentaAposent01 to ParcIsentaAposent13 fill the buffer the same way. The 13 values
        ' come from oDrf, not from the alimony detail cursor used just above.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.ParcIsentaAposent01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.ParcIsentaAposent02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.ParcIsentaAposent03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.ParcIsentaAposent04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.ParcIsentaAposent05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.ParcIsentaAposent06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.ParcIsentaAposent07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.ParcIsentaAposent08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.ParcIsentaAposent09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.ParcIsentaAposent10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.ParcIsentaAposent11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.ParcIsentaAposent12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.ParcIsentaAposent13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.ParcIsentaAposent13, "00000000000.00"), 2)
      End With

      ' The formatting pass covers all 13 RIP65 fields in order.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' The record name comes first, then the 13 amounts and a closing pipe, the same layout as
      ' the monthly RT lines.
      RegDirf02Tx = "RIP65|" & RegDirf02.Dir02Rend01 & _
                               "|" & RegDirf02.Dir02Rend02 & _
                               "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' RIP65 is the first of the exempt-income records, and a -1 here stops the run before RIDAC
      ' and everything after it.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    'Registro 66 - =RIDAC=
    If oDrf.DiariasAjudaCusto14 <> 0 Then

      ' DiariasAjudaCusto01 to DiariasAjudaCusto13 overwrite the RIP65 amounts left in the buffer.
      With oDrf
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.DiariasAjudaCusto01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.DiariasAjudaCusto02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.DiariasAjudaCusto03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.DiariasAjudaCusto04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.DiariasAjudaCusto05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.DiariasAjudaCusto06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.DiariasAjudaCusto07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.DiariasAjudaCusto08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.DiariasAjudaCusto09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.DiariasAjudaCusto10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.DiariasAjudaCusto11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.DiariasAjudaCusto12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.DiariasAjudaCusto13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.DiariasAjudaCusto13, "00000000000.00"), 2)
      End With

      ' The formatting pass covers all 13 RIDAC fields in order.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' RIDAC has one fixed name, so this line is the same whatever chkExigSusp holds.
      RegDirf02Tx = "RIDAC|" & RegDirf02.Dir02Rend01 & _
                               "|" & RegDirf02.Dir02Rend02 & _
                               "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' When it succeeds, this write places the RIDAC line after any RIP65 line of the same
      ' beneficiary.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    'Registro 67 - =RIIRP=
    If oDrf.IndenRescContrTrab14 <> 0 Then

      ' IndenRescContrTrab01 to IndenRescContrTrab13 are masked here and replace the RIDAC amounts
      ' in the buffer.
      With oDrf
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.IndenRescContrTrab01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.IndenRescContrTrab02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.IndenRescContrTrab03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.IndenRescContrTrab04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.IndenRescContrTrab05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.IndenRescContrTrab06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.IndenRescContrTrab07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.IndenRescContrTrab08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.IndenRescContrTrab09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.IndenRescContrTrab10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.IndenRescContrTrab11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.IndenRescContrTrab12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.IndenRescContrTrab13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.IndenRescContrTrab13, "00000000000.00"), 2)
      End With

      ' The formatting pass covers all 13 RIIRP fields.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' The line is RIIRP| followed by 13 values, each with a pipe after it.
      RegDirf02Tx = "RIIRP|" & RegDirf02.Dir02Rend01 & _
                               "|" & RegDirf02.Dir02Rend02 & _
                               "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' A -1 here leaves RIAP and all the later records unwritten.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    'Registro 68 - =RIAP=
    If oDrf.AbonoPecuniario14 <> 0 Then

      ' AbonoPecuniario01 to AbonoPecuniario13 fill the buffer for RIAP.
      With oDrf
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.AbonoPecuniario01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.AbonoPecuniario02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.AbonoPecuniario03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.AbonoPecuniario04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.AbonoPecuniario05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.AbonoPecuniario06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.AbonoPecuniario07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.AbonoPecuniario08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.AbonoPecuniario09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.AbonoPecuniario10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.AbonoPecuniario11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.AbonoPecuniario12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.AbonoPecuniario13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.AbonoPecuniario13, "00000000000.00"), 2)
      End With

      ' The formatting pass covers all 13 RIAP fields.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' RIAP and RIVC have four letters and RIO three, while most of the fixed names have five.
      ' The fields after the name are laid out the same way whatever the name's length.
      RegDirf02Tx = "RIAP|" & RegDirf02.Dir02Rend01 & _
                              "|" & RegDirf02.Dir02Rend02 & _
                              "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' The RIAP write is checked for -1 the same way as every other write.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    'Registro 69 - =RIMOG=
    If oDrf.PensaoAposRefor14 <> 0 Then

      ' PensaoAposRefor01 to PensaoAposRefor13 are masked for RIMOG.
      With oDrf
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.PensaoAposRefor01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.PensaoAposRefor02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.PensaoAposRefor03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.PensaoAposRefor04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.PensaoAposRefor05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.PensaoAposRefor06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.PensaoAposRefor07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.PensaoAposRefor08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.PensaoAposRefor09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.PensaoAposRefor10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.PensaoAposRefor11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.PensaoAposRefor12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.PensaoAposRefor13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.PensaoAposRefor13, "00000000000.00"), 2)
      End With

      ' The formatting pass covers all 13 RIMOG fields.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' RIMOG uses the 13-value layout with a fixed name.
      RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & _
                               "|" & RegDirf02.Dir02Rend02 & _
                               "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' A -1 here stops the run before RIVC, RIBMR and the single-value records.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    'Registro 70 - =RIVC=
    If oDrf.VoluntarioFifa14 <> 0 Then

      ' VoluntarioFifa01 to VoluntarioFifa13 fill the buffer for RIVC.
      With oDrf
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.VoluntarioFifa01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.VoluntarioFifa02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.VoluntarioFifa03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.VoluntarioFifa04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.VoluntarioFifa05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.VoluntarioFifa06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.VoluntarioFifa07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.VoluntarioFifa08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.VoluntarioFifa09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.VoluntarioFifa10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.VoluntarioFifa11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.VoluntarioFifa12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.VoluntarioFifa13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VoluntarioFifa13, "00000000000.00"), 2)
      End With

      ' The formatting pass covers all 13 RIVC fields.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' RIVC has a fixed name and 13 values.
      RegDirf02Tx = "RIVC|" & RegDirf02.Dir02Rend01 & _
                               "|" & RegDirf02.Dir02Rend02 & _
                               "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' The RIVC write is checked for -1 the same way as the writes before it.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    'Registro 71 - =RIBMR=
    If oDrf.MedicoResidente14 <> 0 Then

      ' MedicoResidente01 to MedicoResidente13 fill the buffer for RIBMR, the last record in the
      ' 13-value layout.
      With oDrf
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.MedicoResidente01, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente01, "00000000000.00"), 2)
        RegDirf02.Dir02Rend02 = Strings.Left(VB6.Format(.MedicoResidente02, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente02, "00000000000.00"), 2)
        RegDirf02.Dir02Rend03 = Strings.Left(VB6.Format(.MedicoResidente03, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente03, "00000000000.00"), 2)
        RegDirf02.Dir02Rend04 = Strings.Left(VB6.Format(.MedicoResidente04, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente04, "00000000000.00"), 2)
        RegDirf02.Dir02Rend05 = Strings.Left(VB6.Format(.MedicoResidente05, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente05, "00000000000.00"), 2)
        RegDirf02.Dir02Rend06 = Strings.Left(VB6.Format(.MedicoResidente06, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente06, "00000000000.00"), 2)
        RegDirf02.Dir02Rend07 = Strings.Left(VB6.Format(.MedicoResidente07, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente07, "00000000000.00"), 2)
        RegDirf02.Dir02Rend08 = Strings.Left(VB6.Format(.MedicoResidente08, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente08, "00000000000.00"), 2)
        RegDirf02.Dir02Rend09 = Strings.Left(VB6.Format(.MedicoResidente09, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente09, "00000000000.00"), 2)
        RegDirf02.Dir02Rend10 = Strings.Left(VB6.Format(.MedicoResidente10, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente10, "00000000000.00"), 2)
        RegDirf02.Dir02Rend11 = Strings.Left(VB6.Format(.MedicoResidente11, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente11, "00000000000.00"), 2)
        RegDirf02.Dir02Rend12 = Strings.Left(VB6.Format(.MedicoResidente12, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente12, "00000000000.00"), 2)
        RegDirf02.Dir02Rend13 = Strings.Left(VB6.Format(.MedicoResidente13, "00000000000.00"), 11) & Strings.Right(VB6.Format(.MedicoResidente13, "00000000000.00"), 2)
      End With

      ' The formatting pass covers all 13 RIBMR fields.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
      RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
      RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
      RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
      RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
      RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
      RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
      RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
      RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
      RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
      RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
      RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
      RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

      ' RIBMR uses a fixed name and the 13 values.
      RegDirf02Tx = "RIBMR|" & RegDirf02.Dir02Rend01 & _
                               "|" & RegDirf02.Dir02Rend02 & _
                               "|" & RegDirf02.Dir02Rend03
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & _
                                  "|" & RegDirf02.Dir02Rend05
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & _
                                  "|" & RegDirf02.Dir02Rend07
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & _
                                  "|" & RegDirf02.Dir02Rend09
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & _
                                  "|" & RegDirf02.Dir02Rend11
      RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & _
                                  "|" & RegDirf02.Dir02Rend13 & _
                                  "|"

      ' This is the last write that carries 13 values. Every record after it carries a single
      ' amount.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    '72 - Parte dos lucros e dividendos, isenta, distribuída por pessoa jurídica tributada com base no lucro real, pagos ou creditados a beneficiários no ano-calendário de 1996
    If oDrf.LucrosDividPagos1996 <> 0 Then

      'Registro 02 - Leiaute do Registro RIL96
      With oDrf
        ' This record takes one yearly value, not 13, so only Rend01 is filled and written.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.LucrosDividPagos1996, "00000000000.00"), 11) & Strings.Right(VB6.Format(.LucrosDividPagos1996, "00000000000.00"), 2)
      End With

      ' Only the first field is formatted. Dir02Rend02 to Dir02Rend13 keep what an earlier block
      ' left in them, and this line does not read them.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

      ' The RIL96 line holds two pipes, one after the name and one after the single amount.
      RegDirf02Tx = "RIL96|" & RegDirf02.Dir02Rend01 & "|"

      ' A -1 here stops the run before RIPTS and RIO.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    '73 - Pagamento ou crédito a Titular ou sócio de empresa de pequeno porte 
    If oDrf.VlrPagTitualSocioEPP <> 0 Then

      'Registro 02 - Leiaute do Registro RIPTS
      With oDrf
        ' This one is also a single value, and only Rend01 goes into the line.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.VlrPagTitualSocioEPP, "00000000000.00"), 11) & Strings.Right(VB6.Format(.VlrPagTitualSocioEPP, "00000000000.00"), 2)
      End With

      ' Only the first field is formatted for RIPTS as well.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

      ' The RIPTS line has the same two-pipe layout as RIL96.
      RegDirf02Tx = "RIPTS|" & RegDirf02.Dir02Rend01 & "|"

      ' The RIPTS write is checked for -1 the same way as the writes before it.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    '74. Rendimentos recebidos acumuladamente, sobre os quais tenha incidido o Imposto de Renda exclusivamente na fonte
    'Registro 74 - =RIO=
    If oDrf.OutrRendIsentos14 <> 0 Then

      ' Only OutrRendIsentos14 is read in this With block. No monthly fields of this group are
      ' masked.
      With oDrf
        ' RIO uses the 14 value alone as its amount. Its description is cut to 60 characters and
        ' written as it stands after the amount.
        RegDirf02.Dir02Rend01 = Strings.Left(VB6.Format(.OutrRendIsentos14, "00000000000.00"), 11) & Strings.Right(VB6.Format(.OutrRendIsentos14, "00000000000.00"), 2)
      End With

      ' The single amount is formatted the same way as the other fields before it goes into the
      ' RIO line.
      RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

      ' Left with 60 returns a shorter description whole, so a 40-character description stays 40
      ' characters. The line ends up with three pipes: after the name, after the amount, and after
      ' the description.
      RegDirf02Tx = "RIO|" & RegDirf02.Dir02Rend01 & "|" _
                            & Strings.Left(oDrf.OutrRendIsentosDenom, 60) & "|"

      ' This is the last write. When it does not return -1, control falls through to Return 0.
      nRet = fGravaDirf(RegDirf02Tx)
      If nRet = -1 Then
        Return -1
      End If

    End If

    ' Reached only when every write returned something other than -1, or when no block had
    ' anything to write.
    Return 0

' Only a runtime error reaches this label, because the normal path leaves through Return 0 just
' above it.
EXIT_FUNCTION:
    ' CR_TrataErros gets the error number and text together with a label naming the branch
    ' registration and the beneficiary's external registration number. Its return is read as a
    ' message box button.
    ncRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrf.NroMatrExterno)
    ' ncRet is compared with MsgBoxResult values. Only Retry and Ignore let the function go on
    ' from where the error happened.
    Select Case ncRet
      ' Retry goes back to the statement that raised the error, which for the type check is
      ' Err.Raise(5) itself.
      Case MsgBoxResult.Retry
        ' Retry runs the failing statement again, so an error that keeps happening brings the
        ' prompt back each time.
        Resume
      ' Ignore goes to the statement after the one that failed, so the write in progress may be
      ' skipped while the function carries on.
      Case MsgBoxResult.Ignore
        ' Ignore goes on with the statement after the one that failed. Any buffer that statement
        ' should have filled keeps its earlier value.
        Resume Next
    End Select
    ' Any other answer ends with -1, the same code as a failed write.
    Return -1

  End Function

End Class
