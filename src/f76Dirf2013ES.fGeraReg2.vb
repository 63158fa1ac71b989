' Builds the pipe-delimited beneficiary block of the DIRF output from the beneficiary currently
' held in oDrf, passing each finished text line to fGravaDirf. fGeraReg2 first writes one
' identification line (BPFDEC or BPJDEC). It then walks a fixed sequence of sixteen groups and
' emits one line for each group whose gate value on oDrf is true. Each group's amounts go through
' the same path: Format6 with a fixed mask, a cut that removes the decimal separator, then
' fFmtVlr13x2. They are staged in the form-level RegDirf02 fields and joined into RegDirf02Tx. The
' form's chkExigSusp checkbox picks between RT and ES tags for the six taxable groups, and a
' branch-status test can skip the beneficiary entirely. A failed write or an error the handler
' does not recover from makes the method return -1.
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6SpecialMethods

Partial Friend Class f76Dirf2013ES
	Inherits VB6Form
	
	''' <summary>
	''' Returns 0 in three cases: every wanted line was written, the beneficiary was skipped, or no
	''' group applied. It returns -1 as soon as a write reports -1 or the error handler gives up.
	''' The success path never assigns the result, so it keeps the Short default of 0. A call writes
	''' at most seventeen lines: the identification line plus sixteen groups. Lines already written
	''' before a failure stay written, and the caller only learns that the block stopped partway.
	''' </summary>
	Private Function fGeraReg2() As Short
		
		' Holds the decision code returned by oErr.CR_TrataErros in the handler at the bottom. 4
		' retries the failing statement, 5 skips it, and any other value aborts with -1.
		Dim d As Short
		' Holds the result of the latest fGravaDirf call. It is overwritten after every line, and
		' a value of -1 means that line was not written and the method must stop.
		Dim e As Short

		' Any runtime error from here on jumps to Trata_Erro instead of reaching the caller. That
		' includes errors raised inside Format6, fFmtVlr13x2, fElimEsp or fGravaDirf.
		On Error GoTo Trata_Erro

		' Returns 0 with nothing written when element 3 of opSitEst is selected and this branch's
		' entry in vtSitEst is "E". And does not short-circuit, so vtSitEst is indexed by
		' oDrf.NroFilial even when the option is off. An index outside vtSitEst therefore raises
		' an error, which goes to the handler.
		If opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E" Then
			Exit Function
		End If

		' TipoPessoa 1 selects the BPFDEC layout. Every other value, including 0 or an unset
		' field, falls to BPJDEC.
		If oDrf.TipoPessoa = 1 Then
			' The name passes through ByVal6 and then fElimEsp before being cut to 60 characters,
			' so the limit applies to the processed text, not to NomeBenef as stored. The double
			' pipe at the end adds one empty trailing field that BPJDEC lacks: BPFDEC|id|name||
			' has four pipes against three in BPJDEC|id|name|.
			RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(ByVal6(oDrf.NomeBenef)), 60) & "||"
		Else
			' This branch keeps up to 150 characters of the processed name. A 75-character name
			' survives whole here, while the BPFDEC branch above would drop its last 15
			' characters.
			RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(ByVal6(oDrf.NomeBenef)), 150) & "|"
		End If
		' The identification line goes out before any group line. None of the group lines carries
		' the identifier, so their position right after this line is what places them under this
		' beneficiary.
		e = fGravaDirf(RegDirf02Tx)
		' A -1 from fGravaDirf ends the method at once with -1, so no later group is attempted.
		' Every write below repeats this check with the same effect.
		If e = -1 Then fGeraReg2 = -1 : Exit Function
		
		'// 1.1	Rendimentos tributáveis - 13a Integral - RTRT ou ESRT
		'// Rendimentos tributáveis - décimo terceiro salário
		'//                           ou Gratificação de Natureza Eleitoral
		'//                           ou 13a Remuneração.
		If oDrf.Rend14 Then
			' The RTRT/ESRT line is reached only when Rend14 evaluates true, which for a number
			' means nonzero. Rend14 only gates the line and is never written. Rend01 to Rend13 are
			' then written even if every one is zero. A zero Rend14 suppresses the line even when
			' some monthly values are nonzero.
			With oDrf
				' Format6 with the mask 00000000000.00 gives 11 integer digits, a separator and 2
				' decimals. Left 11 plus Right 2 keeps the digits and drops the separator,
				' whichever character the locale uses. Example: 1234.5 formats to 00000001234.50
				' and leaves as 0000000123450, a thirteen-digit string with the cents implied in
				' the last two places.
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.Rend01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.Rend02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.Rend03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.Rend04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.Rend05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.Rend06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend06, "00000000000.00", 0, 0), 2)
				' For a non-negative amount below 100000000000 the formatted text is exactly 14
				' characters long, so the Left 11 and Right 2 cuts meet precisely at the
				' separator. Slot 7 is built like every other slot.
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.Rend07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.Rend08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.Rend09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.Rend10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.Rend11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.Rend12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend12, "00000000000.00", 0, 0), 2)
				' All thirteen slots of RegDirf02 are assigned in every monthly group. The shared
				' fields therefore carry nothing over from a previous group into this line.
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.Rend13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.Rend13, "00000000000.00", 0, 0), 2)
			End With
			
			' Each thirteen-digit string is replaced by whatever fFmtVlr13x2 returns for it. That
			' returned text, not the raw digit string, is what goes into the output line. This
			' pass runs only after all thirteen slots are filled above.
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
			
			' The tag is RTRT when chkExigSusp is unchecked and ESRT in every other checkbox
			' state. The thirteen slot values follow in order 01 to 13, each ending with a pipe.
			' The line thus holds the tag plus thirteen fields and fourteen pipes, for example
			' RTRT|v01|v02|...|v13|.
			RegDirf02Tx = (If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTRT", "ESRT") + "|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			' Sent right after it is built, because the next group overwrites RegDirf02Tx and the
			' RegDirf02 slots.
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.2	Rendimentos tributáveis - 13a Adiantamento - RTPO ou ESPO
		'// Rendimentos tributáveis - décimo terceiro salário – 13a Remuneração ou Gratificação de Natureza Eleitoral –
		'// parcela adiantada, paga no Exercício da obrigação de apresentação da Declaração.
		If oDrf.DedPrevOfic14 Then
			' Gated by DedPrevOfic14, this group fills the RTPO/ESPO line from DedPrevOfic01 to
			' DedPrevOfic13 rather than from the Rend fields. The gate works as in the first
			' group: nonzero writes the line, zero skips it.
			With oDrf
				' Uses the same separator-dropping cut as the first group. An amount of 0 becomes
				' 0000000000000 before fFmtVlr13x2 sees it.
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formatting happens in place on the shared RegDirf02 fields, overwriting the
			' thirteen-digit strings just built. Reordering this pass before the assignments above
			' would format stale values.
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
			
			' RTPO is used when chkExigSusp is unchecked, ESPO otherwise. The checkbox is read
			' again for every group, so all tags reflect its state at the moment each line is
			' built.
			RegDirf02Tx = (If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPO", "ESPO") + "|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			' A write failure here leaves the identification line and any earlier group lines
			' already written.
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.3	Rendimentos tributáveis - 13a Privada - RTPP ou ESPP
		'// Rendimentos tributáveis – décimo terceiro salário ou 13a Remuneração ou Gratificação de Natureza Eleitoral –
		'// parcela paga diretamente ao empregado, não sujeita à retenção na fonte, com relação aos fatos geradores ocorridos no Exercício a que se refere a Declaração.
		If oDrf.DedPrevPriv14 Then
			' Gated by DedPrevPriv14, this group fills the RTPP/ESPP line from DedPrevPriv01 to
			' DedPrevPriv13.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
			End With
			
			' Same in-place pass through fFmtVlr13x2 as every monthly group, applied to the
			' DedPrevPriv values now in the slots.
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
			
			' RTPP when unchecked, ESPP otherwise. The field layout matches the earlier groups, so
			' a reader of the output sees thirteen amounts after the tag.
			RegDirf02Tx = (If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPP", "ESPP") + "|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.4	Rendimentos tributáveis - Contribuição Previdenciária Oficial
		If oDrf.DedDp14 Then
			' Gated by DedDp14, this group takes DedDp01 to DedDp13 for the RTDP/ESDP line.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedDp01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedDp02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedDp03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedDp04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedDp05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedDp06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedDp07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedDp08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedDp09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedDp10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedDp11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedDp12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedDp13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedDp13, "00000000000.00", 0, 0), 2)
			End With
			
			' Replaces the DedDp digit strings with their fFmtVlr13x2 form before the join below.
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
			
			' RTDP when unchecked, ESDP otherwise, by the same chkExigSusp test used for the
			' earlier taxable groups.
			RegDirf02Tx = (If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTDP", "ESDP") + "|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.5	Rendimentos tributáveis - Pensão Alimentícia
		If oDrf.DedPensaoAl14 Then
			' Gated by DedPensaoAl14, this group takes DedPensaoAl01 to DedPensaoAl13 for the
			' RTPA/ESPA line.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the DedPensaoAl slots in place, as in the groups above.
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
			
			
			' RTPA when unchecked, ESPA otherwise. Layout: tag plus thirteen amounts, each
			' followed by a pipe.
			RegDirf02Tx = (If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPA", "ESPA") + "|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.6	Rendimentos tributáveis - IR Fonte no ano
		If oDrf.IR14 Then
			' Gated by IR14, this group takes IR01 to IR13 for the withholding line. It is the
			' last group whose tag depends on chkExigSusp.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.IR01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.IR02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.IR03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.IR04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.IR05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.IR06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.IR07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.IR08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.IR09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.IR10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.IR11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.IR12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.IR13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IR13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the IR slots in place with fFmtVlr13x2.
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
			
			' The two tags here differ in length: RTIRF when chkExigSusp is unchecked, ESIR
			' otherwise. Anything that parses this output must accept both spellings, not just a
			' four-letter pair as in the earlier groups.
			RegDirf02Tx = (If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTIRF", "ESIR") + "|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.7	Rendimentos não tributáveis - Parcela isenta aposentadoria (12.723 + abono permanência)
		If oDrf.ParcIsentaAposent14 Then
			' From this group on, every tag is fixed and chkExigSusp is not consulted. This group
			' reads ParcIsentaAposent01 to ParcIsentaAposent13 when ParcIsentaAposent14 is true.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 2)
			End With
			
			' Same in-place formatting of the thirteen ParcIsentaAposent slots.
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
			
			' Always tagged RIP65, followed by the thirteen amounts, each with its trailing pipe.
			RegDirf02Tx = ("RIP65|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.8	Rendimentos não tributáveis - Diárias e ajuda de Custo
		If oDrf.DiariasAjudaCusto14 Then
			' Gated by DiariasAjudaCusto14, this group fills the slots from DiariasAjudaCusto01 to
			' DiariasAjudaCusto13.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the DiariasAjudaCusto slots in place.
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
			
			' Always tagged RIDAC, whatever the checkbox state.
			RegDirf02Tx = ("RIDAC|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.9	Rendimentos não tributáveis - Indenizações e rescisões de contrato de trabalho inclusive a título de PDV
		If oDrf.IndenRescContrTrab14 Then
			' Gated by IndenRescContrTrab14, this group fills the slots from IndenRescContrTrab01
			' to IndenRescContrTrab13.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the IndenRescContrTrab slots in place.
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
			
			' Always tagged RIIRP, with the same thirteen-amount layout.
			RegDirf02Tx = ("RIIRP|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.10	Rendimentos não tributáveis - Valor Abono decor.Lei nº 10887/2004 Art. 1
		If oDrf.AbonoPecuniario14 Then
			' Gated by AbonoPecuniario14, this group fills the slots from AbonoPecuniario01 to
			' AbonoPecuniario13.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the AbonoPecuniario slots in place.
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
			
			' Always tagged RIAP.
			RegDirf02Tx = ("RIAP|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.11	Rendimentos não tributáveis - Pensão Aposentadoria Reformados Militares e da Reserva Remunerada
		If oDrf.PensaoAposRefor14 Then
			' Gated by PensaoAposRefor14, this group fills the slots from PensaoAposRefor01 to
			' PensaoAposRefor13.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the PensaoAposRefor slots in place.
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
			
			' Always tagged RIMOG.
			RegDirf02Tx = ("RIMOG|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.12	Rendimentos não tributáveis - Rendimentos Isentos Voluntário FIFA (Até 29.06.2017)
		If oDrf.VoluntarioFifa14 Then
			' Gated by VoluntarioFifa14, this group fills the slots from VoluntarioFifa01 to
			' VoluntarioFifa13. The gate is tested on every run regardless of the year named in
			' the heading.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the VoluntarioFifa slots in place.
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
			
			' Always tagged RIVC.
			RegDirf02Tx = ("RIVC|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.13	Rendimentos não tributáveis - Rendimentos pagos por pessoa jurídica a médico residente relativo a remunerações de plantão ou sobreaviso
		If oDrf.MedicoResidente14 Then
			' Gated by MedicoResidente14, this group fills the slots from MedicoResidente01 to
			' MedicoResidente13. It is the last of the thirteen-amount groups.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.MedicoResidente01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente01, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend02 = Strings.Left(Format6(.MedicoResidente02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = Strings.Left(Format6(.MedicoResidente03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = Strings.Left(Format6(.MedicoResidente04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = Strings.Left(Format6(.MedicoResidente05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = Strings.Left(Format6(.MedicoResidente06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = Strings.Left(Format6(.MedicoResidente07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = Strings.Left(Format6(.MedicoResidente08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = Strings.Left(Format6(.MedicoResidente09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = Strings.Left(Format6(.MedicoResidente10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = Strings.Left(Format6(.MedicoResidente11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = Strings.Left(Format6(.MedicoResidente12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = Strings.Left(Format6(.MedicoResidente13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.MedicoResidente13, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the MedicoResidente slots in place.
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
			
			' Always tagged RIBMR.
			RegDirf02Tx = ("RIBMR|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03) & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.14	Rendimentos não tributáveis - Lucros e dividendos, bem como o resultado decorrente de distribuição de lucros apurados, calculados sobre o lucro líquido de cada mês, a partir do ano-calendário de 1996
		If oDrf.LucrosDividPagos1996 Then
			' This is a single-value group: LucrosDividPagos1996 is both the gate and the amount,
			' so the line exists only when that value is nonzero. Only slot 01 is assigned. Slots
			' 02 to 13 still hold values from the last monthly group that ran, but nothing below
			' reads them.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
			End With
			
			' Only the single slot is formatted. The other twelve are left untouched because this
			' line does not use them.
			RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
			
			' Tag plus one amount: RIL96|value| has two pipes instead of the fourteen of the
			' monthly lines.
			RegDirf02Tx = ("RIL96|" + RegDirf02.Dir02Rend01 + "|")
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.15	Rendimentos não tributáveis - Valor Pago a titulo de Retiradas de Titular ou Socio de EPP ou ME
		If oDrf.VlrPagTitualSocioEPP Then
			' VlrPagTitualSocioEPP works the same way. A nonzero value produces one RIPTS line
			' carrying that value, and zero produces no line.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats slot 01 only, as in the RIL96 group.
			RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
			
			' Tag plus one amount, two pipes in total.
			RegDirf02Tx = ("RIPTS|" + RegDirf02.Dir02Rend01 + "|")
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		'// 1.17	Rendimentos não tributáveis - Outros (Lei nº 7.713/88)
		If oDrf.OutrRendIsentos14 Then
			' OutrRendIsentos14 serves as both gate and amount here. In the monthly groups, by
			' contrast, the field ending in 14 only decides whether the line is written.
			With oDrf
				RegDirf02.Dir02Rend01 = Strings.Left(Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
			End With
			
			' Formats the single RIO amount before the line is built.
			RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
			
			' Adds a third field: OutrRendIsentosDenom cut to its first 60 characters. Unlike the
			' beneficiary name, it is not passed through ByVal6 or fElimEsp, so apart from the cut
			' it goes out as stored. The result reads RIO|amount|text|.
			RegDirf02Tx = ("RIO|" + RegDirf02.Dir02Rend01 + "|" + Strings.Left(oDrf.OutrRendIsentosDenom, 60) + "|")
			' This is the last possible write of the block. After it succeeds, the method returns
			' 0 through the Exit Function below.
			e = fGravaDirf(RegDirf02Tx)
			If e = -1 Then fGeraReg2 = -1 : Exit Function
		End If
		
		' Keeps the normal path out of Trata_Erro. Without it, control would fall into the handler
		' and call oErr.CR_TrataErros even though no error occurred.
		Exit Function
		
Trata_Erro: 
		' The handler receives the error number and its text, plus a context string built from
		' filialCGCCompleto and oDrf.NroMatrExterno. Its report can therefore be tied to the
		' beneficiary whose block failed, and its numeric answer selects the branch below.
		d = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrf.NroMatrExterno)
		Select Case d
			Case 4
				' Answer 4 makes Resume run the failing statement again. The retry repeats for as
				' long as the error recurs and the handler keeps answering 4.
				Resume
			Case 5
				' Answer 5 makes Resume Next continue after the failing statement. If that
				' statement was one of the slot assignments, the slot keeps its previous content,
				' which may come from an earlier group. If it was a write, execution goes on as
				' though the line had been sent.
				Resume Next
			Case Else
				' Any other answer stops the method with -1, the same result the caller gets from
				' a failed write. Lines written before the error remain in the output.
				fGeraReg2 = -1
				Exit Function
		End Select
	End Function
End Class
