' Builds the DIRF beneficiary records for the beneficiary currently loaded in oDrf and hands them,
' one pipe-separated line at a time, to fGravaDirf. fGeraReg2 first writes an identification line
' when any of sixteen amounts is nonzero. It then writes, in a fixed order, one block per nonzero
' category, most of them carrying thirteen formatted values that pass through the shared RegDirf02
' fields and the shared RegDirf02Tx string. Alimony rows come from the oDrfDet cursor one
' dependant at a time, and one category takes its tag from a grouping expression read through
' oModObj. The first write that reports -1 ends the method with -1; otherwise it returns 0.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VBRUN

Partial Friend Class f76Dirf2017RRA
	Inherits VB6Form

    ''' <summary>
    ''' Returns 0 when all applicable lines were written or when the branch is skipped. Returns -1
    ''' when any fGravaDirf call reports -1 or when the error handler gives up. It reads oDrf,
    ''' oDrfDet and the form controls chkExigSusp and opSitEst, so the caller must have loaded oDrf
    ''' for one beneficiary before calling. The output also depends on whatever RegDirf02 and
    ''' RegDirf02Tx hold.
    ''' </summary>
    Private Function fGeraReg2() As Short
        ' Holds the status returned by each fGravaDirf call. Only -1 is treated as failure; any
        ' other value lets generation go on to the next line.
        Dim X1 As Short

        ' Receives the grouping expression used by the private-pension block, expected in the form
        ' type#code#description, split on its first two "#" characters.
        Dim sExprGrupamento As String = ""
        ' Start position for the next Mid$ cut. It is 1-based, as InStr and Mid$ expect.
        Dim wInicio As Short
        ' Position of the "#" that ends the current piece. InStr returns 0 when no further "#"
        ' exists.
        Dim wFim As Short
        ' Type piece of the expression. It is converted with Val to choose the values-line tag, so
        ' only its leading digits matter.
        Dim sTipoRendimento As String = ""
        ' Code piece of the expression, written as is into the INFPC line.
        Dim sCodRubrica As String = ""
        ' Declared as Object, but it only ever receives the String returned by Mid$. It is then
        ' passed to fElimEsp like the other text fields.
        Dim sDescrRubrica As Object = Nothing

        ' From here on, any runtime error, including a failed Mid$ cut or a failing call on oDrf
        ' or oDrfDet, jumps to MSGERRO. The user can then retry, ignore or abort.
        On Error GoTo MSGERRO

        ' When the fourth status option is selected and the branch of the current beneficiary is
        ' flagged "E" in vtSitEst, nothing at all is written for this beneficiary.
        If opSitEst(3).Value = True And vtSitEst(oDrf.NroFilial) = "E" Then
            ' The skip reports 0, so the caller carries on exactly as it would after a successful
            ' write.
            fGeraReg2 = 0
            Exit Function
        End If


        '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        ' SE ENTIDADE PAGADORA FOR DE UMA FILIAL ISENTA GERAR SOMENTE INFORMACOES DO FUNCIONARIO'
        '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        ' REGISTRO IDENTIFICACAO DO BENEFICIARIO'
        If oDrf.Rend14 <> 0 Or oDrf.DedPrevOfic14 <> 0 Or oDrf.DedPrevPriv14 <> 0 Or oDrf.DedDp14 <> 0 Or
           oDrf.DedPensaoAl14 <> 0 Or oDrf.IR14 <> 0 Or oDrf.IndenRescContrTrab14 <> 0 Or
           oDrf.ParcIsentaAposent14 <> 0 Or oDrf.DiariasAjudaCusto14 <> 0 Or oDrf.AbonoPecuniario14 <> 0 Or
           oDrf.PensaoAposRefor14 <> 0 Or oDrf.VoluntarioFifa14 <> 0 Or oDrf.MedicoResidente14 <> 0 Or
           oDrf.LucrosDividPagos1996 <> 0 Or oDrf.VlrPagTitualSocioEPP <> 0 Or oDrf.OutrRendIsentos14 <> 0 Then

            ' Every category written below brings out this identification record first.
            ' TipoPessoa 1 selects the individual layout, any other value the company layout.
            If oDrf.TipoPessoa = 1 Then
                ' Individual layout. The name goes through ByVal6 and fElimEsp first and is only
                ' then cut to 60 characters, so the limit counts what fElimEsp left. Up to this
                ' point the line reads "BPFDEC|<id>|<name>||", which leaves an empty field after
                ' the name.
                RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 60) & "||"
                ' Adds two fixed "S" fields. A complete individual line reads
                ' "BPFDEC|<id>|<name>||S|S|".
                RegDirf02Tx = RegDirf02Tx & "S|S|"
            Else
                ' Company layout. The name is cut to 150 characters, and the line ends right after
                ' it: "BPJDEC|<id>|<name>|".
                RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 150) & "|"
            End If

            ' The identification line is always written before any category line of this
            ' beneficiary, because the category blocks below only run after this block.
            X1 = fGravaDirf(RegDirf02Tx)
            ' A failed identification write stops generation before any category line is produced.
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If


        'RECEBIMENTO DE JRS.PROLABORE,AUSTER,ALUGUEIS,COMIS,ETC
        If oDrf.Rend14 <> 0 Then

            ' The thirteen fields Rend01 to Rend13 feed the RTRT/ESRT line. Rend14 only decides
            ' whether the block runs and is not itself written.
            With oDrf
                ' The mask gives 11 integer digits, a separator and 2 decimals. For example,
                ' 1234.5 becomes "00000001234.50"; Left 11 gives "00000001234" and Right 2 gives
                ' "50", joined as "0000000123450". Skipping the separator position keeps the
                ' locale's decimal character out of the field. A value needing more than 11
                ' integer digits makes the formatted text longer, and Left 11 then keeps only its
                ' first 11 characters.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.Rend01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.Rend02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.Rend03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.Rend04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.Rend05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.Rend06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.Rend07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.Rend08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.Rend09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.Rend10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.Rend11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.Rend12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend12, "00000000000.00"), 2)
                ' The thirteenth value follows the same conversion and ends up as the last amount
                ' on the line, keeping the order 01 to 13.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.Rend13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.Rend13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Each 13-character string is handed to fFmtVlr13x2, and its result overwrites the
            ' field. From this point RegDirf02 holds exactly the text that goes into the line.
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


            ' chkExigSusp.Value 0 selects the RTRT tag; any other value, checked or grayed,
            ' selects ESRT. The finished line has the shape "RTRT|v01|v02|...|v13|": one tag and
            ' thirteen values, each followed by a pipe.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTRT", "ESRT") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            ' The closing pipe after the thirteenth value ends the last field. Every multi-value
            ' line in this method ends the same way.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' The line is written only after all thirteen fields have been formatted. A failure
            ' here means the RTRT line is not written, together with everything after it.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                ' -1 is returned at once. Lines already passed to fGravaDirf, such as the
                ' identification line, are not taken back by this method.
                fGeraReg2 = -1
                ' Leaving here skips every remaining category, from RTPO down to RIO, for this
                ' beneficiary.
                Exit Function
            End If
        End If

        ' RECEBIMENTO DE RENDIMENTOS DE APOSENTADORIA OU PENSAO POR MOLESTIA GRAVE OU ACIDENTE'
        If oDrf.DedPrevOfic14 <> 0 Then
            ' Same conversion as the block above, but the values come from DedPrevOfic01 to
            ' DedPrevOfic13. RegDirf02 is shared, so these assignments overwrite the values the
            ' previous block left behind.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DedPrevOfic01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DedPrevOfic02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DedPrevOfic03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DedPrevOfic04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DedPrevOfic05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DedPrevOfic06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DedPrevOfic07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DedPrevOfic08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DedPrevOfic09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DedPrevOfic10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DedPrevOfic11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DedPrevOfic12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic12, "00000000000.00"), 2)
                ' All thirteen fields are reassigned before use, so no value from an earlier
                ' category can leak into this line.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' fFmtVlr13x2 is applied to each field, as in every category; the tag is the only part
            ' that differs from the block above.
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

            ' The tag pair is RTPO or ESPO, chosen by the same checkbox rule as RTRT/ESRT.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPO", "ESPO") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' The RTPO/ESPO line is written after RTRT/ESRT when both apply, because the blocks
            ' run in source order.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                ' Leaving here means RTDP and every later category line is missing for this
                ' beneficiary.
                Exit Function
            End If
        End If

        ' RECEBIMENTO INFORMEMENTOS DE RENDIMENTOS BRUTOS DE 13. DEPOIS DE 1985'
        If oDrf.DedDp14 <> 0 Then
            ' Values come from DedDp01 to DedDp13. The block runs only when DedDp14 is nonzero.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DedDp01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DedDp02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DedDp03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DedDp04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DedDp05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DedDp06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DedDp07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DedDp08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DedDp09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DedDp10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DedDp11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DedDp12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp12, "00000000000.00"), 2)
                ' As in the other blocks, the thirteenth source field fills Dir02Rend13.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedDp13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedDp13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The formatting pass is identical for all thirteen fields. Changing the value layout
            ' means changing fFmtVlr13x2 or the mask, not this block.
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

            ' The tag pair is RTDP or ESDP.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTDP", "ESDP") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Written after any RTPO/ESPO line of the same beneficiary.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                ' An abort here drops the withholding line and all categories after it.
                Exit Function
            End If
        End If


        ' CASO EXISTA DADOS DE IMPOSTO DE RENDA RETIDO NA FONTE
        If oDrf.IR14 <> 0 Then
            ' Values come from IR01 to IR13. The block runs only when IR14 is nonzero.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.IR01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.IR02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.IR03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.IR04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.IR05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.IR06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.IR07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.IR08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.IR09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.IR10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.IR11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.IR12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR12, "00000000000.00"), 2)
                ' The last field of the withholding series, taken from IR13.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.IR13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IR13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Same formatting pass as in every other category.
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

            ' The two tags differ in length: the normal one is the five letters "RTIRF", the
            ' alternate the four letters "ESIR". They are not the same suffix with RT swapped for
            ' ES, so both literals must be kept exactly as written.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTIRF", "ESIR") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' This line comes after RTDP/ESDP and before the private-pension pair of lines.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                ' Leaving here skips the INFPC block, the alimony lines and every RI... line.
                Exit Function
            End If
        End If


        ' DEDUCAO RECIBO DE PREVIDENCIA PUBLICA A PARTIR DE 1996
        If oDrf.DedPrevPriv14 <> 0 Then
            ' Values come from DedPrevPriv01 to DedPrevPriv13. They are converted before the
            ' grouping expression is read, because the values line is built only after the INFPC
            ' line has been written.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DedPrevPriv01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DedPrevPriv02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DedPrevPriv03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DedPrevPriv04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DedPrevPriv05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DedPrevPriv06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DedPrevPriv07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DedPrevPriv08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DedPrevPriv09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DedPrevPriv10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DedPrevPriv11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DedPrevPriv12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv12, "00000000000.00"), 2)
                ' Once this block finishes, RegDirf02 holds the thirteen private-pension values
                ' until the values line below uses them.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The formatted fields must survive the INFPC write in between. Nothing between here
            ' and the values line assigns RegDirf02.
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

            ' RECEBIMENTOS COM EXPRESSAO CODIGO '#1#123,45#TITULAR'

            ' PECULO,GRAT.TEL-DEMITIDO,APOSENTADO

            sExprGrupamento = oModObj.CR_f77GetExprGrupamento(P_EmpRubrica, vrCodGrupo, 207)

            ' Parsing starts at the first character. Trace for "1#123#DESC": the first "#" is at
            ' position 2, so the type is Mid$(s, 1, 1) = "1". The next search starts at 3 and
            ' finds "#" at 6, so the code is Mid$(s, 3, 3) = "123". The description is Mid$(s, 7)
            ' = "DESC".
            wInicio = 1

            ' If the expression has no "#", InStr returns 0 and the length passed to Mid$ becomes
            ' -1. Mid$ then raises an error, which goes to MSGERRO.
            wFim = InStr(wInicio, sExprGrupamento, "#")

            ' The length is the distance to the separator, so the "#" itself is excluded. A
            ' leading "#" would make the type empty.
            sTipoRendimento = Mid$(sExprGrupamento, wInicio, wFim - wInicio)

            ' The next search begins right after the separator just found.
            wInicio = wFim + 1

            ' The second "#" ends the code. If it is missing, the same negative-length case sends
            ' control to the error handler.
            wFim = InStr(wInicio, sExprGrupamento, "#")

            ' The code is everything strictly between the first and second "#".
            sCodRubrica = Mid$(sExprGrupamento, wInicio, wFim - wInicio)

            ' The description starts just past the second separator.
            wInicio = wFim + 1

            ' With no length given, the description is everything after the second "#", including
            ' any further "#" characters.
            sDescrRubrica = Mid$(sExprGrupamento, wInicio)


            ' The INFPC line, "INFPC|<code>|<description>|", is written before the values line.
            ' Only the description goes through fElimEsp; the code is copied as extracted.
            RegDirf02Tx = "INFPC|" & sCodRubrica & "|" & fElimEsp(sDescrRubrica) & "|"

            ' If this write fails, neither the values line nor any later category is written.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If

            ' Val reads leading digits only, so "02" maps to case 2. An empty or non-numeric type
            ' gives 0 and falls to Case Else.
            Select Case Val(sTipoRendimento)
                Case 1
                    ' Type 1 gives RTPP or ESPP, following the same checkbox rule as the earlier
                    ' tags.
                    RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPP", "ESPP")
                Case 2
                    ' Type 2 gives RTFA or ESFA.
                    RegDirf02Tx = If(chkExigSusp.Value = 0, "RTFA", "ESFA")
                Case 3
                    ' Type 3 gives RTSP or ESSP.
                    RegDirf02Tx = If(chkExigSusp.Value = 0, "RTSP", "ESSP")
                Case 4
                    ' Type 4 gives RTEP or ESEP.
                    RegDirf02Tx = If(chkExigSusp.Value = 0, "RTEP", "ESEP")
                Case Else
                    ' For any other type, the INFPC line has already been written, but it is
                    ' followed by no values line.
                    RegDirf02Tx = ""
            End Select

            ' With no tag chosen, no values line is written.
            If RegDirf02Tx <> "" Then
                ' The values appended here are the private-pension fields formatted before the
                ' expression was read.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

                ' Written directly after its INFPC line, so the two lines stay adjacent in the
                ' output.
                X1 = fGravaDirf(RegDirf02Tx)
                If X1 = -1 Then
                    fGeraReg2 = -1
                    Exit Function
                End If
            End If

        End If




        ' DESPESAS COM PENSAO ALIMENTICIA
        If oDrf.DedPensaoAl14 <> 0 Then

            ' The four keys copied from oDrf point the detail cursor at the same company, branch,
            ' retention code and beneficiary identification as the identification line.
            oDrfDet.CodEmpresa = oDrf.CodEmpresa
            oDrfDet.NroFilial = oDrf.NroFilial
            oDrfDet.CodRetencao = oDrf.CodRetencao
            oDrfDet.Identificacao = oDrf.Identificacao

            ' TotalSet and the four keys are all assigned before MontaSet is called, so MontaSet
            ' sees them.
            oDrfDet.TotalSet = True
            ' After MontaSet, oDrfDet.Retorno tells whether a current row exists.
            oDrfDet.MontaSet()

            ' The loop runs while Retorno is 0. If MontaSet finds nothing, no INFPA or RTPA line
            ' is written, even though DedPensaoAl14 is nonzero and the identification line already
            ' went out.
            Do While oDrfDet.Retorno = 0

                With oDrfDet
                    ' The values come from the current detail row, RTPA01 to RTPA13, not from
                    ' oDrf. The With block is present, but every member is qualified with oDrfDet
                    ' explicitly.
                    RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00"), 2)
                    ' Each dependant's thirteen values replace those of the previous dependant in
                    ' the shared fields.
                    RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00"), 2)
                End With

                ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                ' The formatting is repeated for each dependant inside the loop.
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

                ' Starts the dependant line with the DepCPF field: "INFPA|<cpf>|".
                RegDirf02Tx = "INFPA|" & oDrfDet.DepCPF & "|"

                ' When the birth date is not a valid date, one more pipe is appended, which leaves
                ' an empty date field: "INFPA|<cpf>||".
                If Not VB6Methods.IsDate6(oDrfDet.DepDtNascto) Then
                    RegDirf02Tx = RegDirf02Tx & "|"
                Else
                    ' The date is written as yyyymmdd with no separators. For example, 7 March
                    ' 1980 gives "1980", "03" and "07", joined as "19800307|". The "0#" mask pads
                    ' month and day to two digits; the year is written as Year returns it.
                    RegDirf02Tx = RegDirf02Tx & Year(oDrfDet.DepDtNascto) &
                                                VB6Methods.Format6(Month(oDrfDet.DepDtNascto), "0#") &
                                                VB6Methods.Format6(Day(oDrfDet.DepDtNascto), "0#") & "|"
                End If

                ' The dependant's name goes through ByVal6 and fElimEsp, but unlike the
                ' identification line it is not cut to any length here.
                RegDirf02Tx = RegDirf02Tx & fElimEsp(VB6SpecialMethods.ByVal6(oDrfDet.NomeBenef)) & "|"
                ' DepRelacao is written as stored, followed by the closing pipe.
                RegDirf02Tx = RegDirf02Tx & oDrfDet.DepRelacao & "|"

                ' The INFPA line precedes its values line. A failure here means this dependant's
                ' values line and all later dependants are not written.
                X1 = fGravaDirf(RegDirf02Tx)
                If X1 = -1 Then
                    fGeraReg2 = -1
                    Exit Function
                End If

                ' The tag pair is RTPA or ESPA, and one such line is written per dependant.
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"


                ' Each dependant yields exactly two consecutive lines: INFPA, then RTPA or ESPA.
                X1 = fGravaDirf(RegDirf02Tx)
                If X1 = -1 Then
                    fGeraReg2 = -1
                    Exit Function
                End If

                ' Advances the cursor. The loop ends only when LeProximo leaves Retorno nonzero,
                ' so this call must stay at the end of the loop body.
                oDrfDet.LeProximo()

            Loop

        End If

        ' APOSENTADO PENSIONISTA  MAIOR DE 65 ANOS'
        If oDrf.ParcIsentaAposent14 <> 0 Then

            ' Values come from ParcIsentaAposent01 to ParcIsentaAposent13. The block runs only
            ' when ParcIsentaAposent14 is nonzero.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Same conversion and formatting as the withholding blocks.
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

            ' The tag is the fixed literal RIP65, with no checkbox switch. The same holds for
            ' every RI... line below.
            RegDirf02Tx = "RIP65|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Written after all alimony lines of this beneficiary.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                ' Leaving here skips RIDAC and every later category.
                Exit Function
            End If
        End If

        ' DIARIAS AJUDA DE CUSTO
        If oDrf.DiariasAjudaCusto14 <> 0 Then

            ' Values come from DiariasAjudaCusto01 to DiariasAjudaCusto13.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Same formatting pass.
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

            ' The tag is the fixed literal RIDAC, in the same thirteen-value layout.
            RegDirf02Tx = "RIDAC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Written only when DiariasAjudaCusto14 is nonzero.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                ' An abort here drops RIIRP and the rest.
                Exit Function
            End If
        End If

        ' INDENIZACAO RESCISAO CONTRATO DE TRABALHO'
        If oDrf.IndenRescContrTrab14 <> 0 Then

            ' Values come from IndenRescContrTrab01 to IndenRescContrTrab13.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Same formatting pass.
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

            ' The tag is the fixed literal RIIRP.
            RegDirf02Tx = "RIIRP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Written after RIDAC when both apply.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                ' Leaving here skips RIAP and every later category.
                Exit Function
            End If
        End If

        ' ABONOS PECUNIARIOS'
        If oDrf.AbonoPecuniario14 <> 0 Then

            ' Values come from AbonoPecuniario01 to AbonoPecuniario13.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Same formatting pass.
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

            ' The tag is the fixed literal RIAP, four letters long, unlike its five-letter
            ' neighbours.
            RegDirf02Tx = "RIAP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Written only when AbonoPecuniario14 is nonzero.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If

        ' PENSAO RECEBIDAS POR PORTADOR DE MOLESTIA GRAVE'
        If oDrf.PensaoAposRefor14 <> 0 Then

            ' Values come from PensaoAposRefor01 to PensaoAposRefor13.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.PensaoAposRefor01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.PensaoAposRefor02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.PensaoAposRefor03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.PensaoAposRefor04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.PensaoAposRefor05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.PensaoAposRefor06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.PensaoAposRefor07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.PensaoAposRefor08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.PensaoAposRefor09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.PensaoAposRefor10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.PensaoAposRefor11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.PensaoAposRefor12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Same formatting pass.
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

            ' The tag is the fixed literal RIMOG.
            RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Written after RIAP when both apply.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If


        ' VOLUNTARIO PROGRAMA NACIONAL (FIFA) VOO GRATIS'
        If oDrf.VoluntarioFifa14 <> 0 Then

            ' Values come from VoluntarioFifa01 to VoluntarioFifa13.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.VoluntarioFifa01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.VoluntarioFifa02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.VoluntarioFifa03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.VoluntarioFifa04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.VoluntarioFifa05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.VoluntarioFifa06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.VoluntarioFifa07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.VoluntarioFifa08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.VoluntarioFifa09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.VoluntarioFifa10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.VoluntarioFifa11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.VoluntarioFifa12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Same formatting pass.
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

            ' The tag is the fixed literal RIVC.
            RegDirf02Tx = "RIVC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Written only when VoluntarioFifa14 is nonzero.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If

        ' MEDICO RESIDENTE EM PROGRAMA DE RESIDENCIA'
        If oDrf.MedicoResidente14 <> 0 Then

            ' Values come from MedicoResidente01 to MedicoResidente13. This is the last category
            ' with thirteen values.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.MedicoResidente01, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.MedicoResidente02, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.MedicoResidente03, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.MedicoResidente04, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.MedicoResidente05, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.MedicoResidente06, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.MedicoResidente07, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.MedicoResidente08, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.MedicoResidente09, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.MedicoResidente10, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.MedicoResidente11, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.MedicoResidente12, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.MedicoResidente13, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.MedicoResidente13, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Same formatting pass.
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

            ' The tag is the fixed literal RIBMR.
            RegDirf02Tx = "RIBMR|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Written after RIVC when both apply.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If

        ' LUCROS E DIVIDENDOS PRECEBIDOS A PARTIR DE 1996
        If oDrf.LucrosDividPagos1996 <> 0 Then

            ' A single amount: the same field both triggers the block and is written. Only
            ' Dir02Rend01 is reassigned, so fields 02 to 13 keep older values, which this line
            ' does not use.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' A two-field line, "RIL96|<value>|", with no per-period values.
            RegDirf02Tx = "RIL96|" & RegDirf02.Dir02Rend01 & "|"

            ' Written only when LucrosDividPagos1996 is nonzero.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If

        End If

        ' VALORES PAGOS A TITULARES E SOCIOS DE EMPRESA DE PEQUENO PORTE'
        If oDrf.VlrPagTitualSocioEPP <> 0 Then

            ' A single amount taken from VlrPagTitualSocioEPP; only Dir02Rend01 is refreshed.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' A two-field line, "RIPTS|<value>|".
            RegDirf02Tx = "RIPTS|" & RegDirf02.Dir02Rend01 & "|"


            ' Written after RIL96 when both apply.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If

        ' OUTROS TIPOS DE RENDIMENTOS
        If oDrf.OutrRendIsentos14 <> 0 Then

            ' Unlike the thirteen-value categories, here the fourteenth field itself is formatted
            ' and written.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00"), 11) & VB.Right(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00"), 2)
            End With

            ' EMITE TODOS OS VALORES NA FORMA XXXXXXXXXX.XX

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' The line reads "RIO|<value>|<description>|". The description is cut to 60 characters
            ' and, unlike the names, is not passed through fElimEsp.
            RegDirf02Tx = "RIO|" & RegDirf02.Dir02Rend01 & "|" & VB.Left(oDrf.OutrRendIsentosDenom, 60) & "|"

            ' The last line of the beneficiary's sequence. A failure here leaves everything before
            ' it already handed to fGravaDirf.
            X1 = fGravaDirf(RegDirf02Tx)
            If X1 = -1 Then
                fGeraReg2 = -1
                Exit Function
            End If
        End If


        ' Also reached when none of the sixteen amounts is nonzero; in that case 0 is returned
        ' with no line written.
        fGeraReg2 = 0

        ' Keeps normal flow from running into the error handler below.
        Exit Function

' Reached from any runtime error raised after On Error, at whatever point of the sequence it
' occurred.
MSGERRO:
        ' CR_TrataErros receives the error number, its message, 0, and a context text naming the
        ' branch CGC and the beneficiary's external registration number. Its return value decides
        ' how execution continues.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto &
                                       " Matr.: " & oDrf.NroMatrExterno)
            Case vbRetry
                ' Resume re-runs the statement that failed, for example a write or a Mid$ cut. If
                ' the cause persists, control comes back here.
                Resume
            Case vbIgnore
                ' Resume Next carries on with the statement after the failing one, so a variable
                ' the failed statement would have set keeps its previous value. For example, a
                ' failed type cut leaves sTipoRendimento empty, which leads to Case Else.
                Resume Next
        End Select

        ' Any other answer from CR_TrataErros ends the method with -1, just like a failed write.
        fGeraReg2 = -1

    End Function

End Class
