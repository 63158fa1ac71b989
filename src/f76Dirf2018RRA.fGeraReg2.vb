Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f76Dirf2018RRA
	Inherits VB6Form

	''' <summary>
	''' Writes every beneficiary-section line for the current oDrf payee through fGravaDirf. The
	''' order is: header, then RT/ES monthly lines, alimony dependants, exempt-income lines, and
	''' single-value lines last. Returns 0 on success or when the payee is skipped. Returns -1 as
	''' soon as a write fails, or when the error handler does not resume.
	''' </summary>
	Private Function fGeraReg2() As Short
		
        ' iRetorno holds the answer that CR_TrataErros gives in the handler at the end. Only the
        ' values 4 and 5 lead back into the body; every other value ends the function with -1.
        Dim iRetorno As Short
        ' nRet receives every fGravaDirf result. Only -1 counts as a failure, so any other return
        ' value lets generation go on to the next line.
        Dim nRet As Short
		' sExprGrupamento starts empty and is filled in two places by the same lookup with the
		' same three arguments: the BPFDEC header and the private pension block. The second lookup
		' does not depend on the first having run.
		Dim sExprGrupamento As String = ""
        ' iPosIni and iPosFim are 1-based character positions used to cut the "#"-separated
        ' expression into its three parts.
        Dim iPosIni As Short
        Dim iPosFim As Short
        ' sTpRendBenef stays empty unless the private pension block finds a type. Val of an empty
        ' string is 0, and 0 leads to the branch that writes no amounts line.
        Dim sTpRendBenef As String = ""
		' sCNPJ and sNomePessoa are filled only in the "#" form of the expression. They are used
		' only in the INFPC line built right after the split.
		Dim sCNPJ As String = ""
		' Because this is declared as Object, the Mid result is stored as an object. The
		' concatenation turns it back into text, which Option Strict Off permits.
		Dim sNomePessoa As Object
		
		' An error raised in the body goes to Trata_Erro. That includes an error from fElimEsp,
		' Format6, the grouping lookup or fGravaDirf that reaches this function.
		On Error GoTo Trata_Erro
		
		' When option 3 is selected and the branch status is "E", the payee is skipped. The
		' function returns 0 so the caller treats this as success with no lines written.
		If opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E" Then
			
			fGeraReg2 = 0
			Exit Function
			
		End If
		
		' The header line is written only when one of these annual totals is non-zero. They
		' include the totals tested after the alimony loop, for the RIP65, RIDAC, RIAP, RIMOG,
		' RIVC, RIBMR, RIL96 and RIPTS lines.
		If oDrf.Rend14 <> 0 Or oDrf.DedPrevOfic14 <> 0 Or oDrf.DedPrevPriv14 <> 0 Or oDrf.DedDp14 <> 0 Or oDrf.DedPensaoAl14 <> 0 Or oDrf.IR14 <> 0 Or oDrf.IndenRescContrTrab14 <> 0 Or oDrf.OutrRendIsentos14 <> 0 Or oDrf.ParcIsentaAposent14 <> 0 Or oDrf.DiariasAjudaCusto14 <> 0 Or oDrf.AbonoPecuniario14 <> 0 Or oDrf.PensaoAposRefor14 <> 0 Or oDrf.VoluntarioFifa14 <> 0 Or oDrf.MedicoResidente14 <> 0 Or oDrf.LucrosDividPagos1996 <> 0 Or oDrf.VlrPagTitualSocioEPP <> 0 Then
			
            ' TipoPessoa 1 gives a BPFDEC header, and any other value gives BPJDEC.
            If oDrf.TipoPessoa = 1 Then
                ' The lookup runs only for individual payees and only when the header is written.
                ' Its result decides the flag that closes the BPFDEC line.
                sExprGrupamento = CR77Lib.oModObj.CR_f77GetExprGrupamento(CR77Lib.P_EmpRubrica, vrCodGrupo, 207)
                ' The name is passed through fElimEsp and cut to 60 characters. The empty field
                ' between "||" must stay so the later fields keep their positions.
                RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 60) & "||"
                ' The fixed "S" is written for every individual payee. Only the field after it
                ' varies with the grouping expression.
                RegDirf02Tx = RegDirf02Tx & "S|"

                ' A blank or all-space expression gives "N", the same as a single digit from 1 to
                ' 4.
                If Trim(sExprGrupamento) = "" Then
                    RegDirf02Tx = RegDirf02Tx & "N|"
                Else
                    ' The test compares trimmed text, so " 3 " matches but "03" does not and falls
                    ' through to "S". For the expression "2", the header ends in "||S|N|".
                    If Trim(sExprGrupamento) = "1" Or Trim(sExprGrupamento) = "2" Or Trim(sExprGrupamento) = "3" Or Trim(sExprGrupamento) = "4" Then
                        RegDirf02Tx = RegDirf02Tx & "N|"
                    Else
                        ' Any other non-blank text, such as the "#"-separated form, gives "S". For
                        ' "2#AA#BB" the header ends in "||S|S|". So the flag is "S" exactly when
                        ' the private pension block will take the parsing route for this same
                        ' expression.
                        RegDirf02Tx = RegDirf02Tx & "S|"
                    End If
                End If
            Else
                ' This header allows up to 150 characters of name and ends right after the name.
                ' It has fewer fields than the BPFDEC form.
                RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 150) & "|"
            End If

            ' A failed header write stops the payee at once, so no category line is written
            ' without its header having been tried first.
            nRet = fGravaDirf(RegDirf02Tx)
            ' Only -1 stops the payee here. The caller gets -1, and no category line of this payee
            ' is attempted.
            If nRet = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
						
		End If
		
		
		' A category is written only when its annual total (index 14) is non-zero. Its line then
		' carries all thirteen slots, 01 to 13, including slots that are zero.
		If oDrf.Rend14 <> 0 Then
			
			' The With block only shortens the oDrf references. All thirteen destinations are
			' fields of the shared RegDirf02 record, which each category overwrites before it
			' builds its own line.
			With oDrf
				' The mask gives 11 integer digits, a decimal separator and 2 decimals. Taking
				' Left 11 and Right 2 drops the separator, whichever character the locale uses for
				' it. For 1234.5 the mask gives "00000001234.50" and the result is
				' "0000000123450". A value with more than 11 integer digits makes the string
				' longer, so Left 11 no longer covers the whole integer part.
				RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 2)
				' A zero slot is still filled. The mask gives "00000000000.00", and Left 11 plus
				' Right 2 gives thirteen zeros, "0000000000000".
				RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 2)
				' Slot 13 is filled like the twelve before it. The annual total Rend14 is never
				' written on this line and serves only as the test above.
				RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 2)
			End With
			
			' The output lines are built from the fFmtVlr13x2 result, not from the raw
			' 13-character string above. The two steps run in this order for every slot.
			RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
			' Each slot is overwritten in place with the fFmtVlr13x2 result. From here on the
			' Dir02Rend fields hold that result and no longer hold the masked text.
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
			
			' When chkExigSusp is unchecked the codes start with "RT", and when it is checked they
			' start with "ES". Each of the thirteen values is followed by "|", so the line ends in
			' a pipe.
			RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTRT", "ESRT") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			' The line is written as soon as it is built, before the next category starts reusing
			' RegDirf02 and RegDirf02Tx.
			nRet = fGravaDirf(RegDirf02Tx)
			' A failed write returns -1 at once. Nothing written earlier for this payee, including
			' the header, is undone here.
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' Every total tested by a category block also appears in the header condition. So any
		' category line is reached only after the header write has returned something other than
		' -1.
		If oDrf.DedPrevOfic14 <> 0 Then
			
			With oDrf
				' The official pension deduction fields 01 to 13 are masked the same way as in the
				' RT block. For 0.05 the mask gives "00000000000.05", which becomes
				' "0000000000005".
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
				RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
			End With
			
			' The conversion runs slot by slot, after the masking, as in the RT block. fFmtVlr13x2
			' therefore always receives the 13-character masked text, never the raw amount.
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
			
			' This line has the same layout as the RTRT/ESRT line: the code, then the thirteen
			' converted slots, each closed by a pipe.
			RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPO", "ESPO") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			' A -1 here also leaves out the dependant, tax, private pension, alimony and
			' exempt-income lines that would follow.
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' This dependant deduction block follows the same pattern. It is gated by DedDp14 and
		' writes the code pair RTDP or ESDP.
		If oDrf.DedDp14 <> 0 Then
			
			With oDrf
				' The values come from DedDp01 to DedDp13. DedDp14 only decides whether the block
				' runs.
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
			
			' The thirteen slots here hold only dependant deduction values, because every slot was
			' reassigned at the top of this block.
			RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTDP", "ESDP") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
				
			End If
			
		End If
		
		' The withheld tax block is tested on IR14 and filled from IR01 to IR13.
		If oDrf.IR14 <> 0 Then
			
			With oDrf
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
			
			' The conversion uses the freshly masked tax values. The deduction values from the
			' previous block were all replaced just above.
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
			
			' The two codes here differ in length, "RTIRF" against "ESIR". They share no suffix,
			' so each literal must be edited on its own.
			RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTIRF", "ESIR") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			' The tax line is written before the private pension block starts, so a failure here
			' leaves out the INFPC and pension lines too.
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' The blocks run in this order, official pension, dependants, tax, then private pension,
		' and that sets the order of the lines in the file.
		If oDrf.DedPrevPriv14 <> 0 Then
			
			' The private pension amounts are masked and converted before the expression is read.
			' The thirteen slots are therefore ready whichever code the expression selects later.
			With oDrf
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
				RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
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
			
            ' The lookup is repeated here for every payee type, because the header lookup ran only
            ' for TipoPessoa 1. Both calls pass vrCodGrupo and 207.
            sExprGrupamento = CR77Lib.oModObj.CR_f77GetExprGrupamento(CR77Lib.P_EmpRubrica, vrCodGrupo, 207)
			
			' A blank expression gives no INFPC line and leaves sTpRendBenef empty.
			If Trim(sExprGrupamento) <> "" Then
				' A single digit from 1 to 4, after trimming, is the short form. It sets the type
				' directly and writes no INFPC line.
				If Trim(sExprGrupamento) = "1" Or Trim(sExprGrupamento) = "2" Or Trim(sExprGrupamento) = "3" Or Trim(sExprGrupamento) = "4" Then
					' The untrimmed value is kept here. Val later ignores the surrounding spaces.
					sTpRendBenef = sExprGrupamento
				Else
					' The long form is read as type, then CNPJ, then name, split on "#". For
					' "2#AA#BB" the first InStr gives 2, so the type is Mid(text, 1, 1) = "2".
					iPosIni = 1
					iPosFim = InStr(iPosIni, sExprGrupamento, "#")
					' With no "#" in the text, InStr returns 0 and the length passed to Mid is
					' negative. Mid then raises an error and control goes to Trata_Erro, so what
					' happens next depends on CR_TrataErros.
					sTpRendBenef = Mid(sExprGrupamento, iPosIni, iPosFim - iPosIni)
					' This steps past the first "#". In the example, iPosIni becomes 3 and the
					' next InStr finds the second "#" at position 5.
					iPosIni = iPosFim + 1
					iPosFim = InStr(iPosIni, sExprGrupamento, "#")
					' With iPosIni 3 and iPosFim 5, the length is 2, so sCNPJ is "AA". When the
					' text has only one "#", this InStr returns 0, and the negative length sends
					' control to Trata_Erro, as with the first split.
					sCNPJ = Mid(sExprGrupamento, iPosIni, iPosFim - iPosIni)
					iPosIni = iPosFim + 1
					' Without a length, Mid returns everything after the second "#". In the
					' example sNomePessoa is "BB", and any further "#" stays inside the name.
					sNomePessoa = Mid(sExprGrupamento, iPosIni)
					' The INFPC line is written before the amounts line built below, so the entity
					' line always comes first in the file. Nothing is written here in the
					' single-digit form.
					RegDirf02Tx = "INFPC|" & sCNPJ & "|" & sNomePessoa & "|"
					' The CNPJ and name go into the line exactly as parsed. They are not passed
					' through fElimEsp or cut to a length, unlike the names in the header and
					' INFPA lines.
					nRet = fGravaDirf(RegDirf02Tx)
					' A -1 here stops the payee after the INFPC line and before its amounts line.
					If nRet = -1 Then
						fGeraReg2 = -1
						Exit Function
					End If
				End If
            End If
			
			' The parsed type picks one of four code pairs. Val is used, so surrounding spaces in
			' the type do not matter.
			If Val(sTpRendBenef) = 1 Then
				' Type 1 gives RTPP or ESPP. As with the other pairs, chkExigSusp chooses between
				' the RT and ES prefixes.
				RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPP", "ESPP")
			ElseIf Val(sTpRendBenef) = 2 Then 
				' In the long form, only the text before the first "#" reaches Val. So "2#AA#BB"
				' lands here with RTFA or ESFA.
				RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTFA", "ESFA")
			ElseIf Val(sTpRendBenef) = 3 Then 
				' Type 3 gives RTSP or ESSP.
				RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTSP", "ESSP")
			ElseIf Val(sTpRendBenef) = 4 Then 
				' Type 4 gives RTEP or ESEP.
				RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTEP", "ESEP")
			Else
				' Any other type clears RegDirf02Tx. That includes 0 from an empty sTpRendBenef
				' and a long-form type outside 1 to 4. In the long form, the INFPC line has then
				' already been written with no amounts line after it.
				RegDirf02Tx = ""
			End If
			
			' When a code was chosen just above, RegDirf02Tx holds it and the thirteen amounts are
			' added after it. With no code chosen, no amounts line is written.
			If RegDirf02Tx <> "" Then
				' The slots still hold the private pension values converted above, because the
				' expression parse touches none of them.
				RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
				
				' Only this write and the INFPC write can fail inside the private pension block.
				' Both stop the payee with -1.
				nRet = fGravaDirf(RegDirf02Tx)
				If nRet = -1 Then
					fGeraReg2 = -1
					Exit Function
				End If
			End If
			
		End If
		
		' Alimony dependants are read as a set keyed by company, branch, retention code and payee
		' identification. All four keys must be copied from oDrf before MontaSet, or the set
		' belongs to a different payee.
		If oDrf.DedPensaoAl14 <> 0 Then
			
			oDrfDet.CodEmpresa = oDrf.CodEmpresa
			oDrfDet.NroFilial = oDrf.NroFilial
			oDrfDet.CodRetencao = oDrf.CodRetencao
			oDrfDet.Identificacao = oDrf.Identificacao
			
			' TotalSet is set on the detail object after all four keys are copied and before
			' MontaSet is called.
			oDrfDet.TotalSet = True
			' The loop condition is checked before the first pass. If Retorno is already True
			' after MontaSet, no INFPA or RTPA/ESPA line is written even though DedPensaoAl14 is
			' non-zero.
			oDrfDet.MontaSet()
			
			' The loop ends only when Retorno becomes True. LeProximo at the end of each pass is
			' what moves it forward, so any new branch that skips it will loop forever.
			Do While oDrfDet.Retorno = False
				
				With oDrfDet
					
				End With
				
				' All thirteen fields are set again for each dependant, so no amount carries over
				' from the previous one.
				RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 2)
				' The amounts come from the current detail record's RTPA01 to RTPA13, not from
				' oDrf.
				RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 2)
				RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 2)
				
				' The amounts are converted in each pass, before the INFPA line is built, so both
				' lines of a dependant draw on the same detail record.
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
				
				' Each dependant writes an INFPA line followed by its own RTPA/ESPA amounts line,
				' in that order. A write failure in the middle of the loop returns -1 at once, and
				' the remaining dependants are not written.
				RegDirf02Tx = "INFPA|" & oDrfDet.DepCPF & "|"
				' The birth date is written as year, two-digit month and two-digit day. For 7
				' March 1990 that is "19900307". When the value is not a date the field is left
				' empty, so the line keeps the same number of fields.
				If VB6Methods.IsDate6(oDrfDet.DepDtNascto) = True Then
					' Only the month and day go through the "0#" mask. The year is turned into
					' text with CStr and no padding.
					RegDirf02Tx = RegDirf02Tx & CStr(VB.Year(oDrfDet.DepDtNascto)) & VB6Methods.Format6(VB.Month(oDrfDet.DepDtNascto), "0#", 0, 0) & VB6Methods.Format6(VB.Day(oDrfDet.DepDtNascto), "0#", 0, 0) & "|"
				Else
					' The empty date field keeps the name in the fourth field and the relationship
					' in the fifth, counting the INFPA code as the first.
					RegDirf02Tx = RegDirf02Tx & "|"
				End If
				' The dependant name goes through fElimEsp like the payee name, but it is not cut
				' to a maximum length.
				RegDirf02Tx = RegDirf02Tx & fElimEsp(VB6SpecialMethods.ByVal6(oDrfDet.NomeBenef)) & "|"
				' DepRelacao is written as stored, without trimming, and the line ends in a pipe.
				RegDirf02Tx = RegDirf02Tx & oDrfDet.DepRelacao & "|"
				
				' A -1 here stops before this dependant's amounts line, so the INFPA line is the
				' last one written for the payee.
				nRet = fGravaDirf(RegDirf02Tx)
				If nRet = -1 Then
					fGeraReg2 = -1
					Exit Function
				End If
				
				' This line uses the slots converted at the top of this pass. chkExigSusp chooses
				' RTPA or ESPA, as with the earlier pairs.
				RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
				
				' A failure here leaves the current detail record unread past this point, because
				' LeProximo is not reached.
				nRet = fGravaDirf(RegDirf02Tx)
				If nRet = -1 Then
					fGeraReg2 = -1
					Exit Function
				End If
				
				' This runs only after both lines of the current dependant have been written
				' without a -1.
				oDrfDet.LeProximo()
				
			Loop 
			
		End If
		
		' From here on the codes are fixed and do not switch on chkExigSusp.
		If oDrf.ParcIsentaAposent14 <> 0 Then
			
			' The exempt pension portion block is gated by ParcIsentaAposent14 and filled from
			' fields 01 to 13.
			With oDrf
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
			
			' The conversion works the same way as in the earlier blocks. The slots now hold only
			' exempt pension values.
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
			
			' The line keeps the RT layout, the code then thirteen values each closed by a pipe,
			' with the fixed code RIP65.
			RegDirf02Tx = "RIP65|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' The DiariasAjudaCusto block is written as RIDAC. Its values 01 to 13 replace every slot
		' before use.
		If oDrf.DiariasAjudaCusto14 <> 0 Then
			
			With oDrf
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
			
			' This line has the same fixed-code layout as RIP65.
			RegDirf02Tx = "RIDAC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' The IndenRescContrTrab block is written as RIIRP. Its place after RIDAC and before RIAP
		' sets the order of these lines in the file.
		If oDrf.IndenRescContrTrab14 <> 0 Then
			
			With oDrf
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
			
			' The code RIIRP is followed by the thirteen converted values.
			RegDirf02Tx = "RIIRP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' The AbonoPecuniario block is written as RIAP, gated by AbonoPecuniario14.
		If oDrf.AbonoPecuniario14 <> 0 Then
			
			With oDrf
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
			
			' This line has the same layout as the other fixed-code monthly lines.
			RegDirf02Tx = "RIAP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' The PensaoAposRefor block is written as RIMOG, gated by PensaoAposRefor14.
		If oDrf.PensaoAposRefor14 <> 0 Then
			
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
			
			RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' The VoluntarioFifa block is written as RIVC, gated by VoluntarioFifa14.
		If oDrf.VoluntarioFifa14 <> 0 Then
			
			With oDrf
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
			
			RegDirf02Tx = "RIVC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' The MedicoResidente block is written as RIBMR. It is the last block with thirteen
		' monthly values.
		If oDrf.MedicoResidente14 <> 0 Then
			
			With oDrf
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
			
			RegDirf02Tx = "RIBMR|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' This total has no monthly breakdown, so only Dir02Rend01 is set and only that one value
		' is written. Rend02 to Rend13 still hold the previous category's values, and they must
		' stay out of this line.
		If oDrf.LucrosDividPagos1996 <> 0 Then
			
			With oDrf
				' The masked value is the stored total itself. No field with a month index is
				' involved.
				RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
			End With
			
			RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
			
			' This line has only two fields: the code and the converted value, closed by a pipe.
			RegDirf02Tx = "RIL96|" & RegDirf02.Dir02Rend01 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' The test and the value use the same field, VlrPagTitualSocioEPP.
		If oDrf.VlrPagTitualSocioEPP <> 0 Then
			
			With oDrf
				RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
			End With
			
			RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
			
			' This line has the same two-field layout as RIL96.
			RegDirf02Tx = "RIPTS|" & RegDirf02.Dir02Rend01 & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' Unlike the monthly blocks, this one writes the annual total OutrRendIsentos14 itself as
		' its single value.
		If oDrf.OutrRendIsentos14 <> 0 Then
			
			With oDrf
				RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
			End With
			
			RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
			
			' The third field is the description, cut to 60 characters but not passed through
			' fElimEsp. An empty description still keeps its field and closing pipe.
			RegDirf02Tx = "RIO|" & RegDirf02.Dir02Rend01 & "|" & VB.Left(oDrf.OutrRendIsentosDenom, 60) & "|"
			
			nRet = fGravaDirf(RegDirf02Tx)
			If nRet = -1 Then
				fGeraReg2 = -1
				Exit Function
			End If
			
		End If
		
		' This is reached only after every non-zero category has been written.
		fGeraReg2 = 0
		' This exit keeps the success path from running into Trata_Erro and calling CR_TrataErros
		' with no error.
		Exit Function
		
' The handler is reached only through On Error. Err still holds the failing error here, so
' Err.Number and ErrorToString describe it.
Trata_Erro: 
		
		' The context string passed here carries the branch CGC and the external registration
		' number, so a reported error points to one payee.
		iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & CStr(oDrf.NroMatrExterno))
		
		' The answer decides the path. The values 4 and 5 go back into the body; anything else
		' falls through to the -1 below.
		Select Case iRetorno
			' Resume runs the failing statement again. If the error persists, it comes back here
			' each time.
			Case 4
				Resume 
			' Resume Next skips the failing statement and goes on with the variables as they were.
			' For example, after a failed Mid in the expression parse, the INFPC line is built
			' from whatever sCNPJ and sNomePessoa already hold.
			Case 5
				' If the error came from a fGravaDirf call, Resume Next continues at the If that
				' tests nRet. nRet still holds the previous call's result, so the line is treated
				' as written unless that earlier result was -1.
				Resume Next
		End Select
		
		' Any other answer from CR_TrataErros ends the function with -1, as a write failure does.
		fGeraReg2 = -1
		
	End Function
End Class
