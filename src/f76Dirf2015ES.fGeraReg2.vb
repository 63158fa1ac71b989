Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports vbLibrary.VBFixedString
Imports VBLibrary
Imports CR77Lib
#Disable Warning IDE1006
Partial Friend Class f76Dirf2015ES
    Inherits VBLibrary.VB6Form
#Enable Warning IDE1006

    ''' <summary>
    ''' Writes one beneficiary's lines through fGravaDirf: a header first, then one line per
    ''' category whose total is non-zero, in the order of the blocks below. Returns 0 when the
    ''' beneficiary is skipped or every line was written. Returns -1 when a write fails or the error
    ''' handler gives up. Lines already written before a failure stay written.
    ''' </summary>
    Private Function fGeraReg2() As Short

        ' Any runtime error from here on jumps to TrataErro. There the shared handler decides
        ' whether to retry, continue or return -1.
        On Error GoTo TrataErro
        ' VB evaluates = before And, so this reads as option 3 selected and the branch flag equal
        ' to "E". And does not short-circuit, so vtSitEst is indexed with NroFilial even when
        ' option 3 is off. A bad index raises an error that lands in TrataErro.
        If opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E" Then
            ' A skipped beneficiary returns 0, the same value as a full success, so a caller
            ' cannot tell the two apart.
            fGeraReg2 = 0
            Exit Function
        End If
        ' iRet only ever holds the most recent fGravaDirf result, and it is only compared with -1.
        ' As a local Short it starts at 0 on every call. Until the first write assigns it, any
        ' test of it reads 0, and 0 counts as success.
        Dim iRet As Short
        ' The sixteen totals tested here are exactly the sixteen gates of the blocks below, from
        ' Rend14 through OutrRendIsentos14. So a category line is never written without a header
        ' before it. When all sixteen are zero, the call writes nothing and returns 0. A new
        ' category block needs its gate added to this test as well. Or does not short-circuit, so
        ' every comparison runs even after one is already true.
        If oDrf.Rend14 <> 0 Or oDrf.DedPrevOfic14 <> 0 Or oDrf.DedPrevPriv14 <> 0 Or oDrf.DedDp14 <> 0 Or oDrf.DedPensaoAl14 <> 0 Or oDrf.IR14 <> 0 _
            Or oDrf.ParcIsentaAposent14 <> 0 Or oDrf.DiariasAjudaCusto14 <> 0 Or oDrf.IndenRescContrTrab14 <> 0 Or oDrf.AbonoPecuniario14 <> 0 _
            Or oDrf.PensaoAposRefor14 <> 0 Or oDrf.VoluntarioFifa14 <> 0 Or oDrf.MedicoResidente14 <> 0 Or oDrf.LucrosDividPagos1996 <> 0 _
            Or oDrf.VlrPagTitualSocioEPP <> 0 Or oDrf.OutrRendIsentos14 <> 0 Then
            ' The totals tested above decide whether the header goes out. The
            ' exempt-income totals tested further down are part of this test too. TipoPessoa 1
            ' gets the BPFDEC layout, and every other value gets BPJDEC.
            If oDrf.TipoPessoa = 1 Then
                ' The name is cut to 60 characters after fElimEsp. The line ends with "||", which
                ' makes one more empty field than the BPJDEC form. For example, identification X
                ' and name ANA give "BPFDEC|X|ANA||".
                Me.RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 60) & "||"
            Else
                ' This layout allows up to 150 characters of name and ends with a single "|".
                Me.RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 150) & "|"
            End If
            ' fGravaDirf signals failure only with -1, and any other return counts as success. The
            ' same check follows every write below, so the first failed line stops the whole
            ' beneficiary.
            iRet = fGravaDirf(RegDirf02Tx)
            ' A failed header stops the call before any category block runs. A beneficiary whose
            ' header write fails therefore gets no category lines at all in this call.
            If iRet = -1 Then
                ' When every write succeeds, the lines follow the block order below. First come
                ' the six lines whose prefix depends on chkExigSusp, gated by Rend14,
                ' DedPrevOfic14, DedPrevPriv14, DedDp14, DedPensaoAl14 and IR14. Then come RIP65,
                ' RIDAC, RIIRP, RIAP, RIMOG, RIVC, RIBMR, RIL96, RIPTS and RIO, each only when its
                ' gate is non-zero. Moving a block moves its line in the output.
                fGeraReg2 = -1
                ' Exit Function leaves at once with the -1 set above. Only a runtime error reaches
                ' TrataErro, so the error handler never sees this path.
                Exit Function
            End If
        End If

        '-------------------- RENDIMENTOS TRUBUTAVEIS -------------------------
        If oDrf.Rend14 <> 0 Then
            ' The block runs only when the total Rend14 is non-zero, and a negative total passes
            ' too. Non-zero values in fields 01 to 13 under a zero total produce no line.
            ' RegDirf02 is shared scratch for every block. All 13 fields are assigned here before
            ' the line is built, so nothing from an earlier block reaches this line.
            With oDrf
                ' Each value is formatted with the mask "00000000000.00" (11 integer digits, 2
                ' decimals). The decimal separator is then dropped by position: Left 11 plus Right
                ' 2. Example: 1234.5 gives "00000001234.50", then "00000001234" & "50" =
                ' "0000000123450", 13 characters. Cutting by position works whatever character the
                ' locale uses as the separator. A value with more than 11 integer digits keeps
                ' only its first 11 characters, since Left stops there.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 2)
                ' Rend02 lands in the second value field. The numbering continues so that RendNN
                ' always fills Dir02RendNN. The field number decides the field's place in the
                ' finished line, through the concatenation steps further down, not the order of
                ' these assignments.
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 2)
                ' Format6 is called twice for each field, with the same value and mask, once for
                ' the Left part and once for the Right part. Both calls must name the same member.
                ' Pairing two different members would join the integer digits of one value to the
                ' decimals of another.
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 2)
                ' A month whose value is zero is not skipped. 0 formats as "00000000000.00" and
                ' becomes thirteen zeros, so every taxable line carries all thirteen value fields,
                ' whatever the values are.
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 2)
                ' Example: 98765432.1 formats as "00098765432.10". Left 11 gives "00098765432" and
                ' Right 2 gives "10", so the field holds "0009876543210" until fFmtVlr13x2 runs on
                ' it below.
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 2)
                ' Any rounding to two decimals happens inside Format6, under the mask. The Left
                ' and Right cuts afterwards only remove the separator character and never change a
                ' digit.
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 2)
                ' Rend13 is the last value of the series. Rend14, the total that gates this block,
                ' never appears in the line itself.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 2)
            End With
            ' Every field goes through fFmtVlr13x2 after the 13-character form is built. The line
            ' receives that output, not the bare digits.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Each call reads one field and stores its result back into the same field. The
            ' thirteen calls do not depend on one another, so their order among themselves does
            ' not matter.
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
            ' Each field goes through fFmtVlr13x2 once per block. A second call on the same field
            ' would receive the function's own output instead of the 13-character digits.
            RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
            ' The prefix is RTRT, or ESRT when chkExigSusp is anything other than 0. Layout: the
            ' prefix, then the 13 values in field order, each behind a "|", and a closing "|".
            Me.RegDirf02Tx = IIf(chkExigSusp.Value = 0, "RTRT", "ESRT") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' Me.RegDirf02Tx and RegDirf02Tx name the same member, so each step reads the text
            ' built by the step before and appends to it. The first step, just above, assigns with
            ' plain = and discards whatever was there, including the header line.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            ' Counting the steps: the first adds the prefix and fields 01 to 03, and each of the
            ' next five adds two fields. That gives thirteen values in all.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            ' If one of these steps raises an error and the handler answers with Resume Next, that
            ' step is skipped. The line is then written without that step's two fields, and the
            ' later steps still append theirs.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            ' Worked count: with every field shown as F, the result is
            ' "RTRT|F|F|F|F|F|F|F|F|F|F|F|F|F|". That is fourteen pipes, one before each of the
            ' thirteen values and one closing pipe.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' RegDirf02Tx holds the complete line only after all six concatenation steps. Writing
            ' it any earlier would send a partial line.
            iRet = fGravaDirf(RegDirf02Tx)
            ' On -1 the header is already written and every later category block is skipped for
            ' this beneficiary.
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'PREVIDENCIA OFICIAL CORRESPONDENTE A MES
        If oDrf.DedPrevOfic14 <> 0 Then
            ' This block uses the same gate and build as the taxable block, with DedPrevOfic01 to
            ' DedPrevOfic13 and the total DedPrevOfic14.
            With oDrf
                ' DedPrevOfic01 feeds Dir02Rend01, and so on up to DedPrevOfic13 in Dir02Rend13.
                ' The Rend in the field names comes from the shared RegDirf02 record and says
                ' nothing about which category is being written.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 2)
                ' DedPrevOfic14 gates this block but is never written. The line carries only the
                ' thirteen values from DedPrevOfic01 to DedPrevOfic13.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
            End With
            ' Same fFmtVlr13x2 pass as above. All 13 fields are rewritten, so values from the
            ' taxable block do not remain.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' This pass has to follow the With block. Running fFmtVlr13x2 first would process the
            ' taxable block's output, which is still sitting in these fields at that moment.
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
            ' The prefix is RTPO, or ESPO when chkExigSusp is not 0.
            Me.RegDirf02Tx = IIf(chkExigSusp.Value = 0, "RTPO", "ESPO") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' The IIf just above returns an Object, and with Option Strict Off the & turns it into
            ' text. Both branches are plain literals, so it does not matter that IIf evaluates
            ' both of them.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            ' The RTPO or ESPO line ends up with the same shape as RTRT: the prefix, thirteen
            ' values and fourteen pipes.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failure here returns -1 after the header and any earlier lines were already
            ' written.
            iRet = fGravaDirf(RegDirf02Tx)
            ' On -1 the DedPrevPriv14 block and every block after it are skipped. The header, the
            ' taxable line and this call's earlier lines remain written.
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'PREVIDENCIA PRIVADA
        If oDrf.DedPrevPriv14 <> 0 Then
            ' Same gate and build, with DedPrevPriv01 to DedPrevPriv13, gated by DedPrevPriv14.
            With oDrf
                ' DedPrevPriv01 to DedPrevPriv13 fill Dir02Rend01 to Dir02Rend13 one for one. The
                ' DedPrevOfic values left in those fields by the previous block are overwritten
                ' here, even when this block's values are all zero.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 2)
                ' Example: DedPrevPriv13 = 0.05 formats as "00000000000.05". Then "00000000000" &
                ' "05" gives "0000000000005", still thirteen characters.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
            End With
            ' Every block repeats this pass over all thirteen fields, and no shared helper does
            ' it. A change to how fields are treated has to be made in each block separately.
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
            ' The prefix is RTPP, or ESPP when chkExigSusp is not 0.
            Me.RegDirf02Tx = IIf(chkExigSusp.Value = 0, "RTPP", "ESPP") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' chkExigSusp.Value is read again in each of the six blocks that use it, at the moment
            ' that block's line is built, not once for the whole call.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' The RTPP line goes out only after the header and any RTRT and RTPO lines for this
            ' beneficiary were written without a -1.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'DEPENDENTES
        If oDrf.DedDp14 <> 0 Then
            ' Same gate and build, with DedDp01 to DedDp13, gated by DedDp14.
            With oDrf
                ' DedDp01 to DedDp13 map to Dir02Rend01 to Dir02Rend13. When DedDp14 is non-zero
                ' but all thirteen values are zero, the line still goes out, made only of zero
                ' fields. The same holds for every monthly block.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DedDp01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DedDp02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DedDp03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DedDp04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DedDp05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DedDp06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DedDp07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DedDp08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DedDp09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DedDp10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DedDp11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DedDp12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedDp13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedDp13, "00000000000.00", 0, 0), 2)
            End With
            ' These calls read the DedDp-based digits just built. None of the values prepared for
            ' RTPP survive into this pass.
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
            ' The prefix is RTDP, or ESDP when chkExigSusp is not 0.
            Me.RegDirf02Tx = IIf(chkExigSusp.Value = 0, "RTDP", "ESDP") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' ESDP replaces RTDP when chkExigSusp is non-zero. The rest of the line is built the
            ' same way in both cases, so the two forms differ only in their first four characters.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A -1 here skips the DedPensaoAl14 block and every block after it.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'PENSAO ALIMENTICIA
        If oDrf.DedPensaoAl14 <> 0 Then
            ' Same gate and build, with DedPensaoAl01 to DedPensaoAl13, gated by DedPensaoAl14.
            With oDrf
                ' DedPensaoAl01 to DedPensaoAl13 fill the fields in order. The gate compares the
                ' raw total DedPensaoAl14 with 0, not its formatted text.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 2)
            End With
            ' Same pass as in the other monthly blocks, applied to the DedPensaoAl-based digits
            ' just built.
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
            ' The prefix is RTPA, or ESPA when chkExigSusp is not 0.
            Me.RegDirf02Tx = IIf(chkExigSusp.Value = 0, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' The RTPA or ESPA line takes the same six concatenation steps, giving a prefix,
            ' thirteen values and fourteen pipes.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Success here lets the IR14 block run next, if its gate is non-zero.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'IMPOSTO RETIDO NA FONTE
        If oDrf.IR14 <> 0 Then
            ' Same gate and build, with IR01 to IR13, gated by IR14. Its total also takes part in
            ' the header test.
            With oDrf
                ' IR01 to IR13 map to the thirteen fields, like the values of every other monthly
                ' block.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.IR01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.IR02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.IR03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.IR04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.IR05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.IR06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.IR07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.IR08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.IR09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.IR10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.IR11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.IR12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.IR13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IR13, "00000000000.00", 0, 0), 2)
            End With
            ' This pass transforms the IR-based digits built just above. The alimony values that
            ' were in these fields before were overwritten by the With block.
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
            ' The prefix is RTIRF when chkExigSusp is 0 and ESIR otherwise. The two codes differ
            ' in length, unlike the other pairs.
            Me.RegDirf02Tx = IIf(chkExigSusp.Value = 0, "RTIRF", "ESIR") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' RTIRF has five characters and ESIR has four, so the values start one position later
            ' in the RTIRF form. Splitting on "|" still yields the same fifteen parts for both:
            ' the prefix, thirteen values and an empty part after the closing pipe.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' A -1 here skips all the fixed-prefix blocks that follow.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        ' From here on every block writes a fixed prefix, and chkExigSusp has no effect.
        ' ParcIsentaAposent14 gates the RIP65 line and is also part of the header test above.
        If oDrf.ParcIsentaAposent14 <> 0 Then
            ' With evaluates oDrf once, and every .member inside reads that same object. All
            ' thirteen ParcIsentaAposent values therefore come from the current beneficiary.
            With oDrf
                ' Same 11-plus-2 build as the taxable block, with ParcIsentaAposent01 to
                ' ParcIsentaAposent13.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 2)
            End With
            ' If one of these calls raises an error and the handler answers with Resume Next, that
            ' field keeps its bare 13-digit form, and that is what goes into the line.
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
            ' The prefix is always RIP65. The field layout matches the monthly lines above.
            Me.RegDirf02Tx = "RIP65|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' RIP65 is written whatever chkExigSusp holds. A run with that box set produces ES
            ' lines for the six blocks above and the same RI codes from here down.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' The RIP65 line goes out after every monthly line that had a non-zero gate.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'DIARIAS AJUDA DE CUSTO
        If oDrf.DiariasAjudaCusto14 <> 0 Then
            ' DiariasAjudaCusto14 gates the RIDAC line, with fields 01 to 13 built as above.
            With oDrf
                ' DiariasAjudaCusto01 to DiariasAjudaCusto13 fill the thirteen fields, overwriting
                ' the ParcIsentaAposent values one for one.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 2)
            End With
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
            ' The prefix is always RIDAC.
            Me.RegDirf02Tx = "RIDAC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' RIDAC carries thirteen values in the same layout as RIP65. Only the code at the
            ' front differs.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A -1 here skips RIIRP and every line after it.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'INDENIZACAO RESCISAO CONTR. TRAB.
        If oDrf.IndenRescContrTrab14 <> 0 Then
            ' IndenRescContrTrab14 gates the RIIRP line, with fields 01 to 13 built as above.
            With oDrf
                ' The assignments follow member order 01 to 13. The place of each value in the
                ' line is fixed by the concatenation steps below, not by the order of these
                ' statements.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 2)
            End With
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
            ' The prefix is always RIIRP.
            Me.RegDirf02Tx = "RIIRP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' RIIRP comes after RIDAC and before RIAP, for those whose gates are non-zero.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'ABONO PECUNIARIO
        If oDrf.AbonoPecuniario14 <> 0 Then
            ' AbonoPecuniario14 gates the RIAP line, with fields 01 to 13 built as above.
            With oDrf
                ' AbonoPecuniario01 to AbonoPecuniario13 fill the fields. When AbonoPecuniario14
                ' is non-zero, the line always carries thirteen fields, zero or not.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 2)
            End With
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
            ' The prefix is always RIAP.
            Me.RegDirf02Tx = "RIAP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' The steps from here on append the remaining ten values and the closing pipe to
            ' "RIAP|" and its first three fields.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A -1 here skips RIMOG, RIVC, RIBMR and the three single-value lines.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        ' PensaoAposRefor14 gates the RIMOG line, with fields 01 to 13 built as above.
        If oDrf.PensaoAposRefor14 <> 0 Then
            ' With reads the PensaoAposRefor series from the same oDrf that every other block
            ' uses. All the lines for one call describe one beneficiary.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 2)
            End With
            ' The same single pass, over digits that now come from the PensaoAposRefor series.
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
            ' The prefix is always RIMOG.
            Me.RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' RIMOG uses the thirteen-value layout shared by all the lines above it.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A -1 here skips RIVC and every line after it.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'RENDIMENTOS REF. VOLUNTARIOS DA FIFA (COPA-2014)
        If oDrf.VoluntarioFifa14 <> 0 Then
            ' VoluntarioFifa14 gates the RIVC line, with fields 01 to 13 built as above.
            With oDrf
                ' VoluntarioFifa01 to VoluntarioFifa13 fill the fields, gated by VoluntarioFifa14
                ' exactly as in the other blocks.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 2)
            End With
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
            ' The prefix is always RIVC.
            Me.RegDirf02Tx = "RIVC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' Each step adds two fields to "RIVC|" and its first three values, and the last step
            ' adds the closing pipe.
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' RIVC comes after RIMOG and before RIBMR, for those whose gates are non-zero.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'RENDIMENTOS REF. BOLSA DE RESIDENCIA MEDICA
        If oDrf.MedicoResidente14 <> 0 Then
            ' MedicoResidente14 gates the RIBMR line, with fields 01 to 13 built as above.
            With oDrf
                ' MedicoResidente01 to MedicoResidente13 fill the fields, gated by
                ' MedicoResidente14.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.MedicoResidente01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.MedicoResidente02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.MedicoResidente03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.MedicoResidente04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.MedicoResidente05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.MedicoResidente06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.MedicoResidente07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.MedicoResidente08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.MedicoResidente09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.MedicoResidente10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.MedicoResidente11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.MedicoResidente12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 2)
            End With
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
            ' The prefix is always RIBMR.
            Me.RegDirf02Tx = "RIBMR|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' RIBMR is the last thirteen-value line. The three lines that can follow carry a
            ' single value each.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If
        'LUCROS E DIVIDENDOS PAGOS PELA PESSOA JURIDICA A SCP (EXERCICIO 1996)
        If oDrf.LucrosDividPagos1996 <> 0 Then
            ' This is a single value with no 01 to 13 breakdown. Only Dir02Rend01 is set here. The
            ' other twelve fields still hold the previous block's values, but this line never
            ' reads them.
            With oDrf
                ' Example: LucrosDividPagos1996 = 2500 formats as "00000002500.00" and becomes
                ' "0000000250000". The gate and the written value are the same member, so this
                ' line never carries a zero amount.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
            End With
            ' Only Dir02Rend01 goes through fFmtVlr13x2 here. Running the other twelve would only
            ' process leftover values that this line does not use.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The line has two fields only: RIL96 and the value, with a closing "|".
            Me.RegDirf02Tx = "RIL96|" & RegDirf02.Dir02Rend01 & "|"
            ' RIL96 comes after RIBMR and before RIPTS, for those whose gates are non-zero.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If

        End If
        'RENDIMENTOS VALOR PAGO TITULAR SOCIO EPP
        If oDrf.VlrPagTitualSocioEPP <> 0 Then
            ' VlrPagTitualSocioEPP is both the gate and the written value. It has no 14 suffix,
            ' like LucrosDividPagos1996.
            With oDrf
                ' This is also a single value from VlrPagTitualSocioEPP, and only Dir02Rend01 is
                ' used.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
            End With

            ' The same 13-character form and fFmtVlr13x2 pass as the monthly fields, applied to
            ' one value.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The line has two fields only: RIPTS and the value, with a closing "|".
            Me.RegDirf02Tx = "RIPTS|" & RegDirf02.Dir02Rend01 & "|"
            ' A -1 here skips the RIO line, which is the only line left.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If

        End If
        'OUTROS RENDIMENTOS NAO TAXADOS
        If oDrf.OutrRendIsentos14 <> 0 Then
            ' OutrRendIsentos14 is both the gate and the written amount. In the monthly blocks, by
            ' contrast, the 14 member only opens the block.
            With oDrf
                ' The annual total OutrRendIsentos14 is written itself. No 01 to 13 values are
                ' read for this category.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
            End With

            ' Only Dir02Rend01 is processed. Fields 02 to 13 still hold values from an earlier
            ' block, and the RIO line does not read them.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The third field is OutrRendIsentosDenom cut to 60 characters, followed by the
            ' closing "|".
            Me.RegDirf02Tx = "RIO|" & RegDirf02.Dir02Rend01 & "|" & VB.Left(oDrf.OutrRendIsentosDenom, 60) & "|"

            ' The description is not passed through fElimEsp, unlike the name in the header, so
            ' its spacing goes out as stored. VB.Left cuts it at 60 characters, and a shorter
            ' description goes out whole.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If

        ' Falling through here returns 0, the default for a Short function. That is the success
        ' value.
        Exit Function

' Only a runtime error reaches this label. The Exit Function just above stops normal flow from
' falling in, which would otherwise call CR_TrataErros with Err.Number 0.
TrataErro:
        ' The handler receives the error number and text, plus a context string with
        ' filialCGCCompleto and NroMatrExterno. Its numeric answer picks the recovery path below.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & Me.filialCGCCompleto & " Matr.: " & CStr(oDrf.NroMatrExterno))
            Case 4 'Retorna ao ponto de erro
                ' Resume re-runs the statement that raised the error. It only gets further if the
                ' cause was removed in the meantime. A repeating error comes back to the handler
                ' each time.
                Resume
            Case 5 'Retorna ao ponto seguinte
                ' Resume Next skips the failed statement and carries on. If that statement was an
                ' iRet = fGravaDirf(...) assignment, iRet keeps its previous value. The -1 test that
                ' follows then sees the older result.
                Resume Next
            Case Else
                ' Any other answer ends this beneficiary with -1. Lines already written are left
                ' in place.
                fGeraReg2 = -1
        End Select
        ' Control reaches this line only from Case Else, since both Resume forms send control back
        ' into the body. The function then returns the -1 set just above, and the pending error
        ' ends with this call.
        Exit Function

    End Function
End Class
