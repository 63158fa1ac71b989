' Builds up to three fixed-width type "2" lines for the record held in oDrf. Each line is
' assembled in the shared RegDirf02 fields, joined into RegDirf02Tx and passed to fGravaDirf(2).
' The first line carries the 13 Rend and IR values; a second follows only when the DedPrevOfic,
' DedDp and DedPensaoAl values sum above zero, and a third only when the DedPrevPriv values do.
' Each line advances the form counters vrRegDisq and vrNrSeq and adds its amounts to the vtDirf
' totals. The result is 0 when the record is skipped or fully handed over, and -1 when fGravaDirf
' returns -1 or an error is not resumed.
Imports VBLibrary

Partial Friend Class f76Dirf2007
	Inherits VBLibrary.VB6Form
	
	
	''' <summary>
	''' Takes no parameters and reads only form state (oDrf, filialCGCCompleto, the opSitEst
	''' controls, vtSitEst and the counters), so oDrf must point at the record to emit before the
	''' call. The Short result is the only signal back: 0 covers both a skipped record and a fully
	''' written one, and -1 means a later line was not produced. Lines already handed to fGravaDirf
	''' before a -1 stay handed over, and their totals stay in vtDirf.
	''' </summary>
	Private Function fGeraReg2(
				) As Short
		
		' Any run-time error below jumps to TrataErro, where the return of oErr.CR_TrataErros
		' chooses between running the statement again, skipping it, or ending with -1.
		On Error GoTo TrataErro
		
		' When opSitEst(2).Value is true no record produces lines; when opSitEst(3).Value is true,
		' only records whose vtSitEst entry for NroFilial is "E" are left out. A skipped record
		' touches neither counters nor vtDirf and returns 0, the same value as a written one. VB's
		' Or and And evaluate both sides, so vtSitEst(oDrf.NroFilial) is read even when
		' opSitEst(2) alone decides, and NroFilial must be a valid index in every case.
		If opSitEst(2).Value Or (opSitEst(3).Value And (vtSitEst(oDrf.NroFilial) = "E")) Then
			fGeraReg2 = 0
			Exit Function
		End If
		
		' vrRegDisq counts every type "2" line this method produces. It is raised before the line
		' is built, so it already includes a line whose fGravaDirf call later returns -1.
		vrRegDisq = vrRegDisq + 1
		
		' vrNrSeq is form state that keeps counting across calls, so consecutive lines get
		' consecutive numbers. It becomes Dir02NumSeq zero-padded to eight digits, so 41 is
		' written "00000041".
		vrNrSeq = vrNrSeq + 1
		
		Dim oReg As oDirf2007
		
		' oReg is only a local handle on oDrf for the first line. Each later block takes its own
		' handle (oRegDed, oReg2, oRegDPP, oReg3) from oDrf and clears it when done, while oDrf
		' itself stays in place for the next block and for the error message.
		oReg = oDrf
		
		' The thirteen vlvDev values are set to zero and never changed. Every Dedc slot of the
		' first line is therefore written as fifteen zeros, and column 2 of vtDirf gains nothing
		' from this line.
		Dim vlvDev01 As Double
		Dim vlvDev02 As Double
		Dim vlvDev03 As Double
		Dim vlvDev04 As Double
		Dim vlvDev05 As Double
		Dim vlvDev06 As Double
		Dim vlvDev07 As Double
		Dim vlvDev08 As Double
		Dim vlvDev09 As Double
		Dim vlvDev10 As Double
		Dim vlvDev11 As Double
		Dim vlvDev12 As Double
		Dim vlvDev13 As Double
		
		vlvDev01 = 0
		vlvDev02 = 0
		vlvDev03 = 0
		vlvDev04 = 0
		vlvDev05 = 0
		vlvDev06 = 0
		vlvDev07 = 0
		vlvDev08 = 0
		vlvDev09 = 0
		vlvDev10 = 0
		vlvDev11 = 0
		vlvDev12 = 0
		vlvDev13 = 0
		
		' Dir02NumSeq through Dir02NomeBenef form the head of the line and are set only here. The
		' second and third lines rewrite just the sequence number, the amounts and the tail, so
		' they inherit this head from the shared RegDirf02; this is why the first line has to be
		' built before the others.
		RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
		' The literal "2" is the record type of every line from this method, including the extra
		' lines, which never reassign it.
		RegDirf02.Dir02Tipo.Value = "2" 
		' filialCGCCompleto comes from form state, not from oDrf, and is zero-padded to fourteen
		' digits, so 1234 becomes "00000000001234".
		RegDirf02.Dir02Cgc.Value = VB6Methods.Format6(filialCGCCompleto, "00000000000000", 0, 0)
		' CodRetencao is padded to four digits, so 42 becomes "0042". A value of five digits or
		' more would widen the field and shift every later column.
		RegDirf02.Dir02CodRet.Value = VB6Methods.Format6(oReg.CodRetencao, "0000", 0, 0)
		' TipoPessoa and Identificacao are copied with no padding or trimming, so their widths
		' come from oDrf and decide where every later field starts.
		RegDirf02.Dir02EspBenef.Value = oReg.TipoPessoa
		RegDirf02.Dir02CpfCgc.Value = oReg.Identificacao
		' NomeBenef passes through oLib.CR_fEliminaAcentos before it is stored. It is not padded
		' here, so its length also shifts the positions of all later fields.
		RegDirf02.Dir02NomeBenef.Value = oLib.CR_fEliminaAcentos(oReg.NomeBenef, True)
		' Each amount is formatted as 13 integer digits, a decimal separator and 2 decimals;
		' Left(13) and Right(2) then drop the separator, leaving 15 digits with implied cents.
		' Example: 1234.5 formats as "0000000001234.50"; Left gives "0000000001234" and Right
		' gives "50", so the result is "000000000123450". The slicing yields this shape only while
		' the formatted text is exactly 16 characters, that is, for non-negative values below
		' 10^13.
		RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(oReg.Rend01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend01, "0000000000000.00", 0, 0), 2)
		' Dedc01 is fed from vlvDev01, which is zero, so it is always "000000000000000".
		RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(vlvDev01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev01, "0000000000000.00", 0, 0), 2)
		' Rend, Dedc and IRRF form one triple per period, with IR01 in the IRRF slot of period 01.
		' The same three statements repeat for periods 02 through 13 in that order.
		RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(oReg.IR01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR01, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(oReg.Rend02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend02, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(vlvDev02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev02, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(oReg.IR02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR02, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(oReg.Rend03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend03, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(vlvDev03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev03, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(oReg.IR03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR03, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(oReg.Rend04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend04, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(vlvDev04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev04, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(oReg.IR04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR04, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(oReg.Rend05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend05, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(vlvDev05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev05, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(oReg.IR05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR05, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(oReg.Rend06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend06, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(vlvDev06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev06, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(oReg.IR06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR06, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(oReg.Rend07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend07, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(vlvDev07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev07, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(oReg.IR07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR07, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(oReg.Rend08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend08, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(vlvDev08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev08, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(oReg.IR08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR08, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(oReg.Rend09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend09, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(vlvDev09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev09, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(oReg.IR09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR09, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(oReg.Rend10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend10, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(vlvDev10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev10, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(oReg.IR10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR10, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(oReg.Rend11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend11, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(vlvDev11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev11, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(oReg.IR11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR11, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(oReg.Rend12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend12, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(vlvDev12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev12, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(oReg.IR12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR12, "0000000000000.00", 0, 0), 2)
		' Period 13 closes the run of 39 fifteen-digit amount slots.
		RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(oReg.Rend13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.Rend13, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(vlvDev13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDev13, "0000000000000.00", 0, 0), 2)
		RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(oReg.IR13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg.IR13, "0000000000000.00", 0, 0), 2)
		' Dir02IdSitRend is "0" on all three lines. Dir02IdSitDed is "0" here, "1" on the
		' DedPrevOfic/DedDp/DedPensaoAl line and "2" on the DedPrevPriv line; apart from the
		' amounts and the sequence number, it is the only field that tells the three lines apart.
		RegDirf02.Dir02IdSitRend.Value = "0" 
		RegDirf02.Dir02IdSitDed.Value = "0" 
		' Eight spaces, the literal "Mt:", the nine-digit NroMatrExterno and the closing "9" form
		' the tail. Each extra line sets these again, re-reading NroMatrExterno from oDrf.
		RegDirf02.Dir02UsoSRF.Value = Space(8)  
		RegDirf02.Dir02TxMAtr.Value = "Mt:"  
		' NroMatrExterno is padded to nine digits, so 5071 becomes "000005071".
		RegDirf02.Dir02Matri.Value = VB6Methods.Format6(oReg.NroMatrExterno, "000000000", 0, 0)
		RegDirf02.Dir02Fill02.Value = "9" 
		
		' vtDirf is indexed by period (1 to 13) and slot (1 = Rend slot, 2 = Dedc slot, 3 = IRRF
		' slot). Every line adds into whatever slot its amounts occupy, so after the extra lines a
		' column mixes Rend or IR values with deduction values. The totals are updated before
		' fGravaDirf is called, so they include a line even when that call returns -1.
		vtDirf(1, 1) = vtDirf(1, 1) + oReg.Rend01
		' vlvDev01 is zero, so this leaves column 2 of period 1 unchanged.
		vtDirf(1, 2) = vtDirf(1, 2) + vlvDev01
		vtDirf(1, 3) = vtDirf(1, 3) + oReg.IR01
		vtDirf(2, 1) = vtDirf(2, 1) + oReg.Rend02
		vtDirf(2, 2) = vtDirf(2, 2) + vlvDev02
		vtDirf(2, 3) = vtDirf(2, 3) + oReg.IR02
		vtDirf(3, 1) = vtDirf(3, 1) + oReg.Rend03
		vtDirf(3, 2) = vtDirf(3, 2) + vlvDev03
		vtDirf(3, 3) = vtDirf(3, 3) + oReg.IR03
		vtDirf(4, 1) = vtDirf(4, 1) + oReg.Rend04
		vtDirf(4, 2) = vtDirf(4, 2) + vlvDev04
		vtDirf(4, 3) = vtDirf(4, 3) + oReg.IR04
		vtDirf(5, 1) = vtDirf(5, 1) + oReg.Rend05
		vtDirf(5, 2) = vtDirf(5, 2) + vlvDev05
		vtDirf(5, 3) = vtDirf(5, 3) + oReg.IR05
		vtDirf(6, 1) = vtDirf(6, 1) + oReg.Rend06
		vtDirf(6, 2) = vtDirf(6, 2) + vlvDev06
		vtDirf(6, 3) = vtDirf(6, 3) + oReg.IR06
		vtDirf(7, 1) = vtDirf(7, 1) + oReg.Rend07
		vtDirf(7, 2) = vtDirf(7, 2) + vlvDev07
		vtDirf(7, 3) = vtDirf(7, 3) + oReg.IR07
		vtDirf(8, 1) = vtDirf(8, 1) + oReg.Rend08
		vtDirf(8, 2) = vtDirf(8, 2) + vlvDev08
		vtDirf(8, 3) = vtDirf(8, 3) + oReg.IR08
		vtDirf(9, 1) = vtDirf(9, 1) + oReg.Rend09
		vtDirf(9, 2) = vtDirf(9, 2) + vlvDev09
		vtDirf(9, 3) = vtDirf(9, 3) + oReg.IR09
		vtDirf(10, 1) = vtDirf(10, 1) + oReg.Rend10
		vtDirf(10, 2) = vtDirf(10, 2) + vlvDev10
		vtDirf(10, 3) = vtDirf(10, 3) + oReg.IR10
		vtDirf(11, 1) = vtDirf(11, 1) + oReg.Rend11
		vtDirf(11, 2) = vtDirf(11, 2) + vlvDev11
		vtDirf(11, 3) = vtDirf(11, 3) + oReg.IR11
		vtDirf(12, 1) = vtDirf(12, 1) + oReg.Rend12
		vtDirf(12, 2) = vtDirf(12, 2) + vlvDev12
		vtDirf(12, 3) = vtDirf(12, 3) + oReg.IR12
		vtDirf(13, 1) = vtDirf(13, 1) + oReg.Rend13
		vtDirf(13, 2) = vtDirf(13, 2) + vlvDev13
		vtDirf(13, 3) = vtDirf(13, 3) + oReg.IR13
		
		' Clearing oReg drops only the local handle. The text built next reads from RegDirf02, not
		' from oReg, and oDrf is still used by the blocks that follow.
		oReg = Nothing
		
		' RegDirf02Tx is rebuilt from scratch by joining the RegDirf02 fields in a fixed order:
		' sequence, type, Cgc, CodRet, EspBenef, CpfCgc, name, the 39 amounts as Rend/Dedc/IRRF
		' per period, the two IdSit flags, eight spaces, "Mt:", Dir02Matri and "9". This order is
		' the line layout, and the same block is repeated for each extra line, so a layout change
		' has to be made in all three copies.
		RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IdSitRend.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IdSitDed.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value 
		RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value 
		
		' fGravaDirf receives only the type 2; the finished text is left in RegDirf02Tx. Its
		' return becomes the result, but only -1 is acted on: it ends the method at once, so
		' neither extra line is attempted. Any other value is overwritten by the final 0.
		fGeraReg2 = fGravaDirf(2) 
		If fGeraReg2 = -1 Then
			Exit Function
		End If
		
		' Whether the second line is written depends on the sum of all 39 DedPrevOfic, DedDp and
		' DedPensaoAl values across the 13 periods.
		Dim oRegDed As oDirf2007
		Dim vlvDed As Double
		oRegDed = oDrf
		vlvDed = 0
		' vlvDed starts at 0 and only its sign matters. If all values are zero except DedDp05 =
		' 189.59, vlvDed is 189.59 and the second line is written; if all are zero, the total is 0
		' and the line is skipped.
		vlvDed = vlvDed + oRegDed.DedPrevOfic01 + oRegDed.DedDp01 + oRegDed.DedPensaoAl01
		vlvDed = vlvDed + oRegDed.DedPrevOfic02 + oRegDed.DedDp02 + oRegDed.DedPensaoAl02
		vlvDed = vlvDed + oRegDed.DedPrevOfic03 + oRegDed.DedDp03 + oRegDed.DedPensaoAl03
		vlvDed = vlvDed + oRegDed.DedPrevOfic04 + oRegDed.DedDp04 + oRegDed.DedPensaoAl04
		vlvDed = vlvDed + oRegDed.DedPrevOfic05 + oRegDed.DedDp05 + oRegDed.DedPensaoAl05
		vlvDed = vlvDed + oRegDed.DedPrevOfic06 + oRegDed.DedDp06 + oRegDed.DedPensaoAl06
		vlvDed = vlvDed + oRegDed.DedPrevOfic07 + oRegDed.DedDp07 + oRegDed.DedPensaoAl07
		vlvDed = vlvDed + oRegDed.DedPrevOfic08 + oRegDed.DedDp08 + oRegDed.DedPensaoAl08
		vlvDed = vlvDed + oRegDed.DedPrevOfic09 + oRegDed.DedDp09 + oRegDed.DedPensaoAl09
		vlvDed = vlvDed + oRegDed.DedPrevOfic10 + oRegDed.DedDp10 + oRegDed.DedPensaoAl10
		vlvDed = vlvDed + oRegDed.DedPrevOfic11 + oRegDed.DedDp11 + oRegDed.DedPensaoAl11
		vlvDed = vlvDed + oRegDed.DedPrevOfic12 + oRegDed.DedDp12 + oRegDed.DedPensaoAl12
		vlvDed = vlvDed + oRegDed.DedPrevOfic13 + oRegDed.DedDp13 + oRegDed.DedPensaoAl13
		oRegDed = Nothing
		' A total of zero or less writes nothing and leaves counters and totals as they are. Any
		' positive total writes the line, even if some individual values are negative.
		If vlvDed <= 0 Then
		Else
			' The extra line takes the next sequence number and counts toward vrRegDisq just like
			' the first.
			vrRegDisq = vrRegDisq + 1
			vrNrSeq = vrNrSeq + 1
			Dim oReg2 As oDirf2007
			oReg2 = oDrf
			' Only the sequence number, the 39 amount slots and the tail are reassigned. Type,
			' Cgc, CodRet, EspBenef, CpfCgc and name still hold the first line's values in
			' RegDirf02.
			RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
			' In each period, DedPrevOfic goes in the Rend slot, DedDp in the Dedc slot and
			' DedPensaoAl in the IRRF slot, with the same 15-digit slicing as the first line.
			RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic01, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp01, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl01, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic02, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp02, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl02, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic03, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp03, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl03, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic04, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp04, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl04, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic05, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp05, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl05, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic06, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp06, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl06, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic07, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp07, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl07, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic08, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp08, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl08, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic09, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp09, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl09, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic10, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp10, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl10, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic11, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp11, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl11, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic12, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp12, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl12, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPrevOfic13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPrevOfic13, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(oReg2.DedDp13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedDp13, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(oReg2.DedPensaoAl13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg2.DedPensaoAl13, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IdSitRend.Value = "0" 
			' "1" in Dir02IdSitDed marks this as the DedPrevOfic/DedDp/DedPensaoAl line.
			RegDirf02.Dir02IdSitDed.Value = "1" 
			RegDirf02.Dir02UsoSRF.Value = Space(8)  
			RegDirf02.Dir02TxMAtr.Value = "Mt:"  
			RegDirf02.Dir02Matri.Value = VB6Methods.Format6(oReg2.NroMatrExterno, "000000000", 0, 0)
			RegDirf02.Dir02Fill02.Value = "9" 
			
			' The totals follow the slot placement: DedPrevOfic adds to column 1, DedDp to column
			' 2 and DedPensaoAl to column 3 of the same period row.
			vtDirf(1, 1) = vtDirf(1, 1) + oReg2.DedPrevOfic01
			vtDirf(1, 2) = vtDirf(1, 2) + oReg2.DedDp01
			vtDirf(1, 3) = vtDirf(1, 3) + oReg2.DedPensaoAl01
			vtDirf(2, 1) = vtDirf(2, 1) + oReg2.DedPrevOfic02
			vtDirf(2, 2) = vtDirf(2, 2) + oReg2.DedDp02
			vtDirf(2, 3) = vtDirf(2, 3) + oReg2.DedPensaoAl02
			vtDirf(3, 1) = vtDirf(3, 1) + oReg2.DedPrevOfic03
			vtDirf(3, 2) = vtDirf(3, 2) + oReg2.DedDp03
			vtDirf(3, 3) = vtDirf(3, 3) + oReg2.DedPensaoAl03
			vtDirf(4, 1) = vtDirf(4, 1) + oReg2.DedPrevOfic04
			vtDirf(4, 2) = vtDirf(4, 2) + oReg2.DedDp04
			vtDirf(4, 3) = vtDirf(4, 3) + oReg2.DedPensaoAl04
			vtDirf(5, 1) = vtDirf(5, 1) + oReg2.DedPrevOfic05
			vtDirf(5, 2) = vtDirf(5, 2) + oReg2.DedDp05
			vtDirf(5, 3) = vtDirf(5, 3) + oReg2.DedPensaoAl05
			vtDirf(6, 1) = vtDirf(6, 1) + oReg2.DedPrevOfic06
			vtDirf(6, 2) = vtDirf(6, 2) + oReg2.DedDp06
			vtDirf(6, 3) = vtDirf(6, 3) + oReg2.DedPensaoAl06
			vtDirf(7, 1) = vtDirf(7, 1) + oReg2.DedPrevOfic07
			vtDirf(7, 2) = vtDirf(7, 2) + oReg2.DedDp07
			vtDirf(7, 3) = vtDirf(7, 3) + oReg2.DedPensaoAl07
			vtDirf(8, 1) = vtDirf(8, 1) + oReg2.DedPrevOfic08
			vtDirf(8, 2) = vtDirf(8, 2) + oReg2.DedDp08
			vtDirf(8, 3) = vtDirf(8, 3) + oReg2.DedPensaoAl08
			vtDirf(9, 1) = vtDirf(9, 1) + oReg2.DedPrevOfic09
			vtDirf(9, 2) = vtDirf(9, 2) + oReg2.DedDp09
			vtDirf(9, 3) = vtDirf(9, 3) + oReg2.DedPensaoAl09
			vtDirf(10, 1) = vtDirf(10, 1) + oReg2.DedPrevOfic10
			vtDirf(10, 2) = vtDirf(10, 2) + oReg2.DedDp10
			vtDirf(10, 3) = vtDirf(10, 3) + oReg2.DedPensaoAl10
			vtDirf(11, 1) = vtDirf(11, 1) + oReg2.DedPrevOfic11
			vtDirf(11, 2) = vtDirf(11, 2) + oReg2.DedDp11
			vtDirf(11, 3) = vtDirf(11, 3) + oReg2.DedPensaoAl11
			vtDirf(12, 1) = vtDirf(12, 1) + oReg2.DedPrevOfic12
			vtDirf(12, 2) = vtDirf(12, 2) + oReg2.DedDp12
			vtDirf(12, 3) = vtDirf(12, 3) + oReg2.DedPensaoAl12
			vtDirf(13, 1) = vtDirf(13, 1) + oReg2.DedPrevOfic13
			vtDirf(13, 2) = vtDirf(13, 2) + oReg2.DedDp13
			vtDirf(13, 3) = vtDirf(13, 3) + oReg2.DedPensaoAl13
			
			oReg2 = Nothing
			
			' Same layout as the first line's text, with the head fields carried over unchanged.
			RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IdSitRend.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IdSitDed.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value 
			
			' A -1 here ends the method before the DedPrevPriv check, so no third line is written
			' after the second line's call returns -1.
			fGeraReg2 = fGravaDirf(2) 
			If fGeraReg2 = -1 Then
				Exit Function
			End If
		End If
		
		' Whether the third line is written depends only on the DedPrevPriv values of the 13
		' periods.
		Dim oRegDPP As oDirf2007
		Dim vlvDPP As Double
		oRegDPP = oDrf
		vlvDPP = 0
		' vlvDPP sums the thirteen DedPrevPriv values. For example, 100 in each of periods 1 and 2
		' and 0 elsewhere gives 200, which is above zero and triggers the line.
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv01
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv02
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv03
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv04
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv05
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv06
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv07
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv08
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv09
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv10
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv11
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv12
		vlvDPP = vlvDPP + oRegDPP.DedPrevPriv13
		oRegDPP = Nothing
		' As with the second line, a total of zero or less writes nothing.
		If vlvDPP <= 0 Then
		Else
			' vlvDPP is reset right after the test and then used as the zero written into every
			' Dedc and IRRF slot of this line. Without the reset, each of those 26 slots would
			' show the summed total, for example 200 as "000000000020000".
			vlvDPP = 0
			vrRegDisq = vrRegDisq + 1
			vrNrSeq = vrNrSeq + 1
			Dim oReg3 As oDirf2007
			oReg3 = oDrf
			RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
			' Only the Rend slots carry amounts on this line, one DedPrevPriv value per period.
			RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv01, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv02, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv03, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv04, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv05, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv06, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv07, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv08, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv09, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv10, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv11, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv12, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(oReg3.DedPrevPriv13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(oReg3.DedPrevPriv13, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vlvDPP, "0000000000000.00", 0, 0), 2)
			RegDirf02.Dir02IdSitRend.Value = "0" 
			' "2" in Dir02IdSitDed marks the DedPrevPriv line.
			RegDirf02.Dir02IdSitDed.Value = "2" 
			RegDirf02.Dir02UsoSRF.Value = Space(8)  
			RegDirf02.Dir02TxMAtr.Value = "Mt:"  
			RegDirf02.Dir02Matri.Value = VB6Methods.Format6(oReg3.NroMatrExterno, "000000000", 0, 0)
			RegDirf02.Dir02Fill02.Value = "9" 
			' Only column 1 of vtDirf changes, because the Dedc and IRRF slots of this line hold
			' zeros.
			vtDirf(1, 1) = vtDirf(1, 1) + oReg3.DedPrevPriv01
			vtDirf(2, 1) = vtDirf(2, 1) + oReg3.DedPrevPriv02
			vtDirf(3, 1) = vtDirf(3, 1) + oReg3.DedPrevPriv03
			vtDirf(4, 1) = vtDirf(4, 1) + oReg3.DedPrevPriv04
			vtDirf(5, 1) = vtDirf(5, 1) + oReg3.DedPrevPriv05
			vtDirf(6, 1) = vtDirf(6, 1) + oReg3.DedPrevPriv06
			vtDirf(7, 1) = vtDirf(7, 1) + oReg3.DedPrevPriv07
			vtDirf(8, 1) = vtDirf(8, 1) + oReg3.DedPrevPriv08
			vtDirf(9, 1) = vtDirf(9, 1) + oReg3.DedPrevPriv09
			vtDirf(10, 1) = vtDirf(10, 1) + oReg3.DedPrevPriv10
			vtDirf(11, 1) = vtDirf(11, 1) + oReg3.DedPrevPriv11
			vtDirf(12, 1) = vtDirf(12, 1) + oReg3.DedPrevPriv12
			vtDirf(13, 1) = vtDirf(13, 1) + oReg3.DedPrevPriv13
			
			oReg3 = Nothing
			' This is the third copy of the layout and must stay identical to the other two.
			RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IdSitRend.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02IdSitDed.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value 
			RegDirf02Tx = RegDirf02Tx & RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value 
			' A -1 is returned as is; any other result gives way to the final 0.
			fGeraReg2 = fGravaDirf(2) 
			If fGeraReg2 = -1 Then
				Exit Function
			End If
		End If
		
		' Reached once the first line and any extra lines have been handed to fGravaDirf without a
		' -1, so 0 does not say how many lines were produced.
		fGeraReg2 = 0
		
		Exit Function
		
' oErr.CR_TrataErros receives the error number, the text from ErrorToString, 0 and a context label
' holding filialCGCCompleto and oDrf.NroMatrExterno. Its return picks the recovery.
TrataErro: 
		
		Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrf.NroMatrExterno)
			' 4 uses Resume, which runs the failing statement again with the form state as it is
			' now.
			Case 4
				Resume 
			' 5 uses Resume Next, which continues after the failing statement. A RegDirf02 field
			' that statement was setting keeps its earlier value, possibly from a previous line or
			' record, and goes into the text built afterwards.
			Case 5
				Resume Next
				
		End Select
		
		' Any other return leaves the handler and ends the method with -1. Counters and vtDirf
		' keep whatever was added before the error.
		fGeraReg2 = -1
		
	End Function
End Class
