Option Strict Off
Option Explicit On

Imports CR77Lib
Imports VBLibrary

Partial Friend Class f76Dirf2007ES
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Writes up to three records of type 2 for the current oDrf beneficiary, always in this order:
    ''' income with tax withheld, then official pension, dependant and alimony deductions, then
    ''' private pension. It returns -1 when a write or the error handler fails. It returns 0 when
    ''' the branch is skipped. Otherwise it returns whatever the last fGravaDirf call returned.
    ''' </summary>
    Private Function fGeraReg2() As Short
        '------------------------------------------------------------
        Dim vrTrataErro As Short
        ' vrDec is a local, so no value carries over between calls; each block assigns it again
        ' just before its write.
        Dim vrDec As Short
        ' vrAux is used three times in a row: as the official deduction total that decides the
        ' second record, as the private pension total that decides the third, and then as the zero
        ' amount placed in the third record's Dedc and IRRF columns. Each use starts by setting it
        ' to 0, so no value passes from one use to the next.
        Dim vrAux As Double

        ' From here on, any runtime error in this method jumps to RoteErro. That includes an error
        ' raised by a called routine that does not handle it, such as Format6, CR_fEliminaAcentos
        ' or fGravaDirf. The skip test, the vtDirf additions and the string joins below are all
        ' covered.
        On Error GoTo RoteErro

        ' Nothing is written for this beneficiary when opSitEst(2) is selected, or when
        ' opSitEst(3) is selected and vtSitEst marks the branch with "E". The counters are
        ' untouched, and the function returns 0.
        If opSitEst(2).Value Or (opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E") Then
            ' VB's Or and And evaluate both operands, so vtSitEst(oDrf.NroFilial) is read even
            ' when opSitEst(2) is selected or opSitEst(3) is not. An index outside vtSitEst
            ' therefore goes to RoteErro instead of reaching this exit.
            Exit Function
        End If

        ' Both counters are advanced before anything is written. A record that later fails in
        ' fGravaDirf has still used up its sequence number and its count.
        vrRegDisq = vrRegDisq + 1

        ' vrRegDisq and vrNrSeq are not locals, so they keep counting across calls for different
        ' beneficiaries. This method only increments them and never resets them. For example, if
        ' vrNrSeq stands at 41 on entry, the first record here is numbered 42, and the next two
        ' get 43 and 44 when they are written.
        vrNrSeq = vrNrSeq + 1
        '------------------------------------------------------------
        With oDrf
            '------------------------------------------------------------
            'Inicializa variaveis 
            '------------------------------------------------------------            
            Dim fdirf2_4 As Double
            ' Each of these thirteen locals feeds one period: the Dedc column of the first record,
            ' and column 2 of vtDirf for that period. fdirf2_4 goes with period 1, fdirf2_7 with
            ' period 2, and so on in steps of three up to fdirf2_40 with period 13.
            Dim fdirf2_7 As Double
            Dim fdirf2_10 As Double
            Dim fdirf2_13 As Double
            Dim fdirf2_16 As Double
            Dim fdirf2_19 As Double
            Dim fdirf2_22 As Double
            Dim fdirf2_25 As Double
            Dim fdirf2_28 As Double
            Dim fdirf2_31 As Double
            Dim fdirf2_34 As Double
            Dim fdirf2_37 As Double
            ' fdirf2_40 is the last of the series and belongs to period 13.
            Dim fdirf2_40 As Double


            ' These stay at zero throughout the method. Every Dedc column of the first record is
            ' written as fifteen zeros, and zero is added to column 2 of vtDirf for it.
            fdirf2_4 = 0
            ' Changing any of these assignments would change the first record's Dedc field and
            ' column 2 of vtDirf for the same period together, because both read the same local.
            fdirf2_7 = 0
            fdirf2_10 = 0
            fdirf2_13 = 0
            fdirf2_16 = 0
            fdirf2_19 = 0
            fdirf2_22 = 0
            fdirf2_25 = 0
            fdirf2_28 = 0
            fdirf2_31 = 0
            fdirf2_34 = 0
            fdirf2_37 = 0
            fdirf2_40 = 0

            ' The record sequence number is padded to eight digits. Format6 pads values to the
            ' width of the mask but does not cut longer ones, so above 99999999 the field becomes
            ' wider.
            RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
            ' This one-character type follows the eight-digit sequence number, so every line
            ' starts with nine characters such as "000000422" for sequence number 42.
            RegDirf02.Dir02Tipo.Value = "2"
            ' The branch tax id is padded to fourteen digits, and the retention code to four.
            RegDirf02.Dir02Cgc.Value = VB6Methods.Format6(filialCGCCompleto, "00000000000000", 0, 0)
            ' For example, a CodRetencao of 561 becomes "0561". A value with five digits keeps all
            ' five, which moves every field after it one place to the right.
            RegDirf02.Dir02CodRet.Value = VB6Methods.Format6(.CodRetencao, "0000", 0, 0)
            ' TipoPessoa and Identificacao are copied with no padding or cutting. Their lengths
            ' therefore decide where the beneficiary name and every amount column start in the
            ' joined line.
            RegDirf02.Dir02EspBenef.Value = .TipoPessoa
            RegDirf02.Dir02CpfCgc.Value = .Identificacao
            ' Accents are removed from the beneficiary name before it goes into the record.
            RegDirf02.Dir02NomeBenef.Value = CR77Lib.oLib.CR_fEliminaAcentos(.NomeBenef, True)
            ' Format6 gives thirteen integer digits, the decimal separator and two decimals.
            ' Keeping the left 13 and the right 2 characters drops the separator by position,
            ' whichever symbol the culture uses. For example, 1234.5 becomes "0000000001234.50",
            ' which becomes "000000000123450". A value of 10^13 or more, or a minus sign, shifts
            ' the digits, so the 15-character field no longer holds the amount.
            RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(.Rend01, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend01, "0000000000000.00", 0, 0), 2)
            ' Each period fills its fields as a Rend, Dedc and IRRF triple, and the join below
            ' uses the same order. As long as every amount stays in the 15-character form, a
            ' period takes 45 characters, and all thirteen periods take 585.
            RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(fdirf2_4, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_4, "0000000000000.00", 0, 0), 2)
            ' For example, an IR01 of 87.65 is formatted as "0000000000087.65" and kept as
            ' "000000000008765".
            RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(.IR01, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR01, "0000000000000.00", 0, 0), 2)

            ' Periods 2 to 13 follow the period 1 pattern with the next Rend, fdirf2 and IR
            ' values. Only the two-digit suffixes change.
            RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(.Rend02, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend02, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(fdirf2_7, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_7, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(.IR02, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR02, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(.Rend03, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend03, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(fdirf2_10, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_10, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(.IR03, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR03, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(.Rend04, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend04, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(fdirf2_13, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_13, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(.IR04, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR04, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(.Rend05, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend05, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(fdirf2_16, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_16, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(.IR05, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR05, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(.Rend06, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend06, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(fdirf2_19, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_19, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(.IR06, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR06, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(.Rend07, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend07, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(fdirf2_22, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_22, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(.IR07, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR07, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(.Rend08, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend08, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(fdirf2_25, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_25, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(.IR08, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR08, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(.Rend09, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend09, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(fdirf2_28, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_28, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(.IR09, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR09, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(.Rend10, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend10, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(fdirf2_31, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_31, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(.IR10, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR10, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(.Rend11, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend11, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(fdirf2_34, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_34, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(.IR11, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR11, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(.Rend12, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend12, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(fdirf2_37, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_37, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(.IR12, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR12, "0000000000000.00", 0, 0), 2)

            ' The thirteenth period is built in the same way as the other twelve. It is the last
            ' amount triple before the two status flags.
            RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(.Rend13, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.Rend13, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(fdirf2_40, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(fdirf2_40, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(.IR13, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.IR13, "0000000000000.00", 0, 0), 2)


            ' The chkExigSusp checkbox sets the same IdSitRend flag on all three records. Checked
            ' gives "2", and unchecked gives "0".
            If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                ' The test is against vbUnchecked rather than vbChecked, so any other checkbox
                ' state, including grayed, gives "2".
                RegDirf02.Dir02IdSitRend.Value = "0"
            Else
                RegDirf02.Dir02IdSitRend.Value = "2"
            End If

            ' IdSitDed is what tells the three records apart: "0" here, "1" for the official
            ' deduction record, and "2" for the private pension record.
            RegDirf02.Dir02IdSitDed.Value = "0"
            ' These last four fields are constants: eight spaces, the literal "Mt:", the
            ' registration number, and "9". All three records repeat them in the same way.
            RegDirf02.Dir02UsoSRF.Value = Space(8)
            ' Together with the eight spaces before it, this puts eleven fixed characters between
            ' the IdSitDed flag and the registration number.
            RegDirf02.Dir02TxMAtr.Value = "Mt:"
            ' The registration number is padded to nine digits. A longer number is not cut, so it
            ' pushes Fill02 further along the line.
            RegDirf02.Dir02Matri.Value = VB6Methods.Format6(.NroMatrExterno, "000000000", 0, 0)
            ' Fill02 is the last field joined into each record line, so every line ends with "9".
            RegDirf02.Dir02Fill02.Value = "9"

            ' vtDirf is indexed by period (1 to 13) and column (1 to 3). The totals are added
            ' before fGravaDirf runs, so a failed write still leaves them counted. Column 1 also
            ' receives DedPrevOfic and DedPrevPriv later, column 2 DedDp, and column 3
            ' DedPensaoAl, so each cell sums every record written for that period and column.
            vtDirf(1, 1) = vtDirf(1, 1) + .Rend01
            ' fdirf2_4 is zero, so this adds nothing. Across the whole method, column 2 of vtDirf
            ' grows only through DedDp in the second record.
            vtDirf(1, 2) = vtDirf(1, 2) + fdirf2_4
            ' Column 3 collects IR here and DedPensaoAl in the second record. The third record
            ' never changes it.
            vtDirf(1, 3) = vtDirf(1, 3) + .IR01

            ' The same three additions repeat for each period. A period whose amounts are all zero
            ' leaves its row of vtDirf unchanged.
            vtDirf(2, 1) = vtDirf(2, 1) + .Rend02
            vtDirf(2, 2) = vtDirf(2, 2) + fdirf2_7
            vtDirf(2, 3) = vtDirf(2, 3) + .IR02

            vtDirf(3, 1) = vtDirf(3, 1) + .Rend03
            vtDirf(3, 2) = vtDirf(3, 2) + fdirf2_10
            vtDirf(3, 3) = vtDirf(3, 3) + .IR03

            vtDirf(4, 1) = vtDirf(4, 1) + .Rend04
            vtDirf(4, 2) = vtDirf(4, 2) + fdirf2_13
            vtDirf(4, 3) = vtDirf(4, 3) + .IR04

            vtDirf(5, 1) = vtDirf(5, 1) + .Rend05
            vtDirf(5, 2) = vtDirf(5, 2) + fdirf2_16
            vtDirf(5, 3) = vtDirf(5, 3) + .IR05

            vtDirf(6, 1) = vtDirf(6, 1) + .Rend06
            vtDirf(6, 2) = vtDirf(6, 2) + fdirf2_19
            vtDirf(6, 3) = vtDirf(6, 3) + .IR06

            vtDirf(7, 1) = vtDirf(7, 1) + .Rend07
            vtDirf(7, 2) = vtDirf(7, 2) + fdirf2_22
            vtDirf(7, 3) = vtDirf(7, 3) + .IR07

            vtDirf(8, 1) = vtDirf(8, 1) + .Rend08
            vtDirf(8, 2) = vtDirf(8, 2) + fdirf2_25
            vtDirf(8, 3) = vtDirf(8, 3) + .IR08

            vtDirf(9, 1) = vtDirf(9, 1) + .Rend09
            vtDirf(9, 2) = vtDirf(9, 2) + fdirf2_28
            vtDirf(9, 3) = vtDirf(9, 3) + .IR09

            vtDirf(10, 1) = vtDirf(10, 1) + .Rend10
            vtDirf(10, 2) = vtDirf(10, 2) + fdirf2_31
            vtDirf(10, 3) = vtDirf(10, 3) + .IR10

            vtDirf(11, 1) = vtDirf(11, 1) + .Rend11
            vtDirf(11, 2) = vtDirf(11, 2) + fdirf2_34
            vtDirf(11, 3) = vtDirf(11, 3) + .IR11

            vtDirf(12, 1) = vtDirf(12, 1) + .Rend12
            vtDirf(12, 2) = vtDirf(12, 2) + fdirf2_37
            vtDirf(12, 3) = vtDirf(12, 3) + .IR12

            ' Row 13 is the highest index used. vtDirf must have at least 13 rows and 3 columns,
            ' or these additions raise an error that goes to RoteErro.
            vtDirf(13, 1) = vtDirf(13, 1) + .Rend13
            vtDirf(13, 2) = vtDirf(13, 2) + fdirf2_40
            vtDirf(13, 3) = vtDirf(13, 3) + .IR13

        End With
        '------------------------------------------------------------
        RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
        ' This line assigns with = instead of &=, so text from the previous record is replaced and
        ' RegDirf02Tx holds one record line at a time. The fields are joined with no separators,
        ' so the length of each field sets the position of every field after it.
        RegDirf02Tx &= RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
        RegDirf02Tx &= RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
        ' NomeBenef sits between the identification and the first amount. Its length after accent
        ' removal is not adjusted here, so it moves all the amount columns.
        RegDirf02Tx &= RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
        ' Two fields are appended per statement, so one statement can span two periods, as here
        ' with IRRF02 and then Rend03. The overall order is still Rend, Dedc and IRRF for each
        ' period in turn.
        RegDirf02Tx &= RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value
        ' The two one-character flags follow the last IRRF column: first IdSitRend from the
        ' checkbox, then IdSitDed, which is "0" in this line.
        RegDirf02Tx &= RegDirf02.Dir02IdSitRend.Value
        RegDirf02Tx &= RegDirf02.Dir02IdSitDed.Value
        RegDirf02Tx &= RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value
        ' No line ending is added to RegDirf02Tx here.
        RegDirf02Tx &= RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value

        ' vrDec is set to 2 before each write. fGravaDirf receives it as its only argument.
        vrDec = 2
        ' A result of -1 stops the method at once, so the later deduction records for this
        ' beneficiary are not written.
        fGeraReg2 = fGravaDirf(vrDec)
        ' Any other result, including 0, lets the method go on to the deduction checks. If neither
        ' later record is written, this is the value fGeraReg2 returns.
        If fGeraReg2 = -1 Then Exit Function

        '------------------------------------------------------------
        'REGISTRO 2 - Quadro 5 DIRF  ->  Tabela I do Quadro 6 DIRF
        '------------------------------------------------------------
        With oDrf
            ' The deduction record is written only when the sum over all 13 periods of the three
            ' deduction kinds is positive. Because amounts are summed rather than tested one by
            ' one, 150.00 in one period and -150.00 in another give 0, and no record is written.
            vrAux = 0
            ' For example, DedPrevOfic01 = 110.00 and DedDp01 = 189.59, with every other deduction
            ' at 0, give vrAux = 299.59. That is above zero, so the second record is built.
            vrAux += .DedPrevOfic01 + .DedDp01 + .DedPensaoAl01
            vrAux += .DedPrevOfic02 + .DedDp02 + .DedPensaoAl02
            vrAux += .DedPrevOfic03 + .DedDp03 + .DedPensaoAl03
            vrAux += .DedPrevOfic04 + .DedDp04 + .DedPensaoAl04
            vrAux += .DedPrevOfic05 + .DedDp05 + .DedPensaoAl05
            vrAux += .DedPrevOfic06 + .DedDp06 + .DedPensaoAl06
            vrAux += .DedPrevOfic07 + .DedDp07 + .DedPensaoAl07
            vrAux += .DedPrevOfic08 + .DedDp08 + .DedPensaoAl08
            vrAux += .DedPrevOfic09 + .DedDp09 + .DedPensaoAl09
            vrAux += .DedPrevOfic10 + .DedDp10 + .DedPensaoAl10
            vrAux += .DedPrevOfic11 + .DedDp11 + .DedPensaoAl11
            vrAux += .DedPrevOfic12 + .DedDp12 + .DedPensaoAl12
            ' After period 13, vrAux holds the total of all 39 deduction amounts. Only whether it
            ' is above zero matters, not its size.
            vrAux += .DedPrevOfic13 + .DedDp13 + .DedPensaoAl13
        End With

        ' The Then branch is empty, so a total of zero or less writes nothing and falls through to
        ' the private pension check.
        If vrAux <= 0 Then
        Else
            ' The count increases inside Else, after the total check, so a beneficiary without
            ' official deductions uses no count and no sequence number.
            vrRegDisq = vrRegDisq + 1
            ' The second record takes the next sequence number only when it will actually be
            ' built.
            vrNrSeq = vrNrSeq + 1

            ' This reads the deduction fields of the same oDrf beneficiary used for the first
            ' record, together with NroMatrExterno again for the trailer.
            With oDrf
                ' Only the sequence number, the 39 amount columns, IdSitRend and IdSitDed are set
                ' again here. Tipo, Cgc, CodRet, EspBenef, CpfCgc and NomeBenef carry over in
                ' RegDirf02 from the first record. That first block must therefore run before this
                ' one, and any new header field must be reset here as well.
                RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)

                ' In this record, the Rend columns hold DedPrevOfic, the Dedc columns hold DedDp,
                ' and the IRRF columns hold DedPensaoAl. Each uses the same 15-digit form without
                ' a separator.
                RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic01, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic01, "0000000000000.00", 0, 0), 2)
                ' For example, a DedDp01 of 189.59 becomes "000000000018959" in the Dedc01
                ' position of this line.
                RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(.DedDp01, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp01, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl01, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl01, "0000000000000.00", 0, 0), 2)

                ' Periods 2 to 13 keep the same mapping, and the period number in the oDrf field
                ' matches the one in the RegDirf02 field.
                RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic02, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic02, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(.DedDp02, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp02, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl02, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl02, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic03, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic03, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(.DedDp03, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp03, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl03, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl03, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic04, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic04, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(.DedDp04, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp04, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl04, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl04, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic05, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic05, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(.DedDp05, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp05, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl05, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl05, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic06, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic06, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(.DedDp06, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp06, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl06, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl06, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic07, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic07, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(.DedDp07, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp07, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl07, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl07, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic08, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic08, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(.DedDp08, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp08, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl08, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl08, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic09, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic09, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(.DedDp09, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp09, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl09, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl09, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic10, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic10, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(.DedDp10, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp10, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl10, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl10, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic11, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic11, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(.DedDp11, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp11, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl11, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl11, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic12, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic12, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(.DedDp12, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp12, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl12, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl12, "0000000000000.00", 0, 0), 2)

                RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic13, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevOfic13, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(.DedDp13, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedDp13, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl13, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPensaoAl13, "0000000000000.00", 0, 0), 2)

                ' The checkbox is read again here rather than copied from the first record, so the
                ' flag reflects its state at this point.
                If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                    RegDirf02.Dir02IdSitRend.Value = "0"
                Else
                    RegDirf02.Dir02IdSitRend.Value = "2"
                End If
                ' This overwrites the "0" left by the first record. Without this line, the second
                ' line would carry the first record's flag and could not be told apart from it.
                RegDirf02.Dir02IdSitDed.Value = "1"
                ' These four trailers are assigned the same values, from the same expressions, as
                ' in the first record.
                RegDirf02.Dir02UsoSRF.Value = Space(8)
                RegDirf02.Dir02TxMAtr.Value = "Mt:"
                ' NroMatrExterno is formatted again from oDrf, so it matches the first record as
                ' long as oDrf has not changed in between.
                RegDirf02.Dir02Matri.Value = VB6Methods.Format6(.NroMatrExterno, "000000000", 0, 0)
                RegDirf02.Dir02Fill02.Value = "9"

                ' These deductions go into the same vtDirf cells as the income, the deductions and
                ' the tax withheld from the first record.
                vtDirf(1, 1) = vtDirf(1, 1) + .DedPrevOfic01
                ' This is the only place where column 2 of vtDirf receives an amount other than
                ' zero.
                vtDirf(1, 2) = vtDirf(1, 2) + .DedDp01
                ' For example, with IR01 = 87.65 from the first record and DedPensaoAl01 = 300.00
                ' here, vtDirf(1, 3) grows by 387.65 in total for this beneficiary.
                vtDirf(1, 3) = vtDirf(1, 3) + .DedPensaoAl01
                ' Rows 2 to 13 repeat the column mapping of row 1: DedPrevOfic to column 1, DedDp
                ' to column 2, and DedPensaoAl to column 3.
                vtDirf(2, 1) = vtDirf(2, 1) + .DedPrevOfic02
                vtDirf(2, 2) = vtDirf(2, 2) + .DedDp02
                vtDirf(2, 3) = vtDirf(2, 3) + .DedPensaoAl02
                vtDirf(3, 1) = vtDirf(3, 1) + .DedPrevOfic03
                vtDirf(3, 2) = vtDirf(3, 2) + .DedDp03
                vtDirf(3, 3) = vtDirf(3, 3) + .DedPensaoAl03
                vtDirf(4, 1) = vtDirf(4, 1) + .DedPrevOfic04
                vtDirf(4, 2) = vtDirf(4, 2) + .DedDp04
                vtDirf(4, 3) = vtDirf(4, 3) + .DedPensaoAl04
                vtDirf(5, 1) = vtDirf(5, 1) + .DedPrevOfic05
                vtDirf(5, 2) = vtDirf(5, 2) + .DedDp05
                vtDirf(5, 3) = vtDirf(5, 3) + .DedPensaoAl05
                vtDirf(6, 1) = vtDirf(6, 1) + .DedPrevOfic06
                vtDirf(6, 2) = vtDirf(6, 2) + .DedDp06
                vtDirf(6, 3) = vtDirf(6, 3) + .DedPensaoAl06
                vtDirf(7, 1) = vtDirf(7, 1) + .DedPrevOfic07
                vtDirf(7, 2) = vtDirf(7, 2) + .DedDp07
                vtDirf(7, 3) = vtDirf(7, 3) + .DedPensaoAl07
                vtDirf(8, 1) = vtDirf(8, 1) + .DedPrevOfic08
                vtDirf(8, 2) = vtDirf(8, 2) + .DedDp08
                vtDirf(8, 3) = vtDirf(8, 3) + .DedPensaoAl08
                vtDirf(9, 1) = vtDirf(9, 1) + .DedPrevOfic09
                vtDirf(9, 2) = vtDirf(9, 2) + .DedDp09
                vtDirf(9, 3) = vtDirf(9, 3) + .DedPensaoAl09
                vtDirf(10, 1) = vtDirf(10, 1) + .DedPrevOfic10
                vtDirf(10, 2) = vtDirf(10, 2) + .DedDp10
                vtDirf(10, 3) = vtDirf(10, 3) + .DedPensaoAl10
                vtDirf(11, 1) = vtDirf(11, 1) + .DedPrevOfic11
                vtDirf(11, 2) = vtDirf(11, 2) + .DedDp11
                vtDirf(11, 3) = vtDirf(11, 3) + .DedPensaoAl11
                vtDirf(12, 1) = vtDirf(12, 1) + .DedPrevOfic12
                vtDirf(12, 2) = vtDirf(12, 2) + .DedDp12
                vtDirf(12, 3) = vtDirf(12, 3) + .DedPensaoAl12
                ' Row 13 ends the second record's totals. Like the first record's totals, they are
                ' added before fGravaDirf is called.
                vtDirf(13, 1) = vtDirf(13, 1) + .DedPrevOfic13
                vtDirf(13, 2) = vtDirf(13, 2) + .DedDp13
                vtDirf(13, 3) = vtDirf(13, 3) + .DedPensaoAl13

            End With
            '------------------------------------------------------------
            RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
            ' The join is the same as for the first record. Tipo through NomeBenef come out
            ' identical; only the sequence number, the amounts and IdSitDed differ.
            RegDirf02Tx &= RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
            RegDirf02Tx &= RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
            RegDirf02Tx &= RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
            RegDirf02Tx &= RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
            RegDirf02Tx &= RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
            RegDirf02Tx &= RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value
            RegDirf02Tx &= RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value
            RegDirf02Tx &= RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value
            RegDirf02Tx &= RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value
            RegDirf02Tx &= RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value
            RegDirf02Tx &= RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value
            RegDirf02Tx &= RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value
            RegDirf02Tx &= RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value
            RegDirf02Tx &= RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value
            RegDirf02Tx &= RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value
            RegDirf02Tx &= RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value
            RegDirf02Tx &= RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value
            RegDirf02Tx &= RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value
            RegDirf02Tx &= RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value
            RegDirf02Tx &= RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value
            RegDirf02Tx &= RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value
            RegDirf02Tx &= RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value
            RegDirf02Tx &= RegDirf02.Dir02IdSitRend.Value
            RegDirf02Tx &= RegDirf02.Dir02IdSitDed.Value
            RegDirf02Tx &= RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value
            RegDirf02Tx &= RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value

            ' This is the same write as for the first record. Its result replaces the return value
            ' set by the first write.
            vrDec = 2
            fGeraReg2 = fGravaDirf(vrDec)
            ' Any result other than -1 goes on to the private pension check.
            If fGeraReg2 = -1 Then Exit Function
        End If

        '------------------------------------------------------------
        'REGISTRO 2 - Quadro 5 DIRF  ->  Tabela I do Quadro 6 DIRF
        '------------------------------------------------------------
        With oDrf
            ' This total decides whether the private pension record is written at all. As above,
            ' opposite amounts in different periods cancel out.
            vrAux = 0
            ' For example, DedPrevPriv01 = 200.00 and DedPrevPriv05 = 50.00, with the rest at 0,
            ' give 250.00. The third record is then written with those two amounts in the Rend01
            ' and Rend05 columns.
            vrAux += .DedPrevPriv01
            vrAux += .DedPrevPriv02
            vrAux += .DedPrevPriv03
            vrAux += .DedPrevPriv04
            vrAux += .DedPrevPriv05
            vrAux += .DedPrevPriv06
            vrAux += .DedPrevPriv07
            vrAux += .DedPrevPriv08
            vrAux += .DedPrevPriv09
            vrAux += .DedPrevPriv10
            vrAux += .DedPrevPriv11
            vrAux += .DedPrevPriv12
            ' vrAux now holds the total of the thirteen DedPrevPriv values and nothing else.
            vrAux += .DedPrevPriv13
        End With

        ' Leaving here keeps the return value set by the last fGravaDirf call, or by the second
        ' record when it was written.
        If vrAux <= 0 Then Exit Function

        ' vrAux is cleared after the total check and then reused as the value for every Dedc and
        ' IRRF column below. In the private pension record, only the Rend columns carry amounts,
        ' and the other 26 columns are written as fifteen zeros.
        vrAux = 0

        ' Both counters move only after the check has passed. A beneficiary without private
        ' pension leaves them where the earlier records left them.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1

        ' This reads DedPrevPriv and NroMatrExterno from the same oDrf beneficiary as the earlier
        ' records.
        With oDrf
            ' As in the second record, the header fields are those left in RegDirf02 by the first
            ' record. This block depends on that record having been built earlier in the same
            ' call.
            RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
            ' In this record, only the Rend columns hold DedPrevPriv.
            RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv01, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv01, "0000000000000.00", 0, 0), 2)
            ' With vrAux at 0, Format6 gives "0000000000000.00", which is trimmed to
            ' "000000000000000". That same string fills every Dedc and IRRF column of this record.
            RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            ' Periods 2 to 13 repeat the pattern: Rend from DedPrevPriv, and Dedc and IRRF from
            ' vrAux.
            RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv02, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv02, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv03, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv03, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv04, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv04, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv05, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv05, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv06, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv06, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv07, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv07, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv08, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv08, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv09, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv09, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv10, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv10, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv11, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv11, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv12, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv12, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            ' Period 13 is the last triple of this record. As in the others, only Rend carries an
            ' amount.
            RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv13, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(.DedPrevPriv13, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 13) + Strings.Right(VB6Methods.Format6(vrAux, "0000000000000.00", 0, 0), 2)

            ' This is the same checkbox test as in the other two records, read again at this
            ' point.
            If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                RegDirf02.Dir02IdSitRend.Value = "0"
            Else
                RegDirf02.Dir02IdSitRend.Value = "2"
            End If
            ' "2" replaces the "0" or "1" left in the field by the earlier records.
            RegDirf02.Dir02IdSitDed.Value = "2"
            ' The trailers get the same values as in the earlier records, from the same
            ' expressions.
            RegDirf02.Dir02UsoSRF.Value = Space(8)
            RegDirf02.Dir02TxMAtr.Value = "Mt:"
            RegDirf02.Dir02Matri.Value = VB6Methods.Format6(.NroMatrExterno, "000000000", 0, 0)
            RegDirf02.Dir02Fill02.Value = "9"

            ' Only column 1 of vtDirf grows here, because the other two columns of this record are
            ' zero.
            vtDirf(1, 1) = vtDirf(1, 1) + .DedPrevPriv01
            ' For example, Rend01 = 1000.00, DedPrevOfic01 = 110.00 and DedPrevPriv01 = 50.00
            ' together add 1160.00 to vtDirf(1, 1) for a beneficiary who gets all three records.
            vtDirf(2, 1) = vtDirf(2, 1) + .DedPrevPriv02
            vtDirf(3, 1) = vtDirf(3, 1) + .DedPrevPriv03
            vtDirf(4, 1) = vtDirf(4, 1) + .DedPrevPriv04
            vtDirf(5, 1) = vtDirf(5, 1) + .DedPrevPriv05
            vtDirf(6, 1) = vtDirf(6, 1) + .DedPrevPriv06
            vtDirf(7, 1) = vtDirf(7, 1) + .DedPrevPriv07
            vtDirf(8, 1) = vtDirf(8, 1) + .DedPrevPriv08
            vtDirf(9, 1) = vtDirf(9, 1) + .DedPrevPriv09
            vtDirf(10, 1) = vtDirf(10, 1) + .DedPrevPriv10
            vtDirf(11, 1) = vtDirf(11, 1) + .DedPrevPriv11
            vtDirf(12, 1) = vtDirf(12, 1) + .DedPrevPriv12
            ' Columns 2 and 3 of row 13, like those of every other row, are left as the earlier
            ' records set them.
            vtDirf(13, 1) = vtDirf(13, 1) + .DedPrevPriv13

        End With
        '------------------------------------------------------------
        RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
        ' This is the third join, with the same field order. The Dedc and IRRF positions now hold
        ' the zeros from vrAux.
        RegDirf02Tx &= RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
        RegDirf02Tx &= RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
        RegDirf02Tx &= RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value
        RegDirf02Tx &= RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value
        RegDirf02Tx &= RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value
        RegDirf02Tx &= RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value
        RegDirf02Tx &= RegDirf02.Dir02IdSitRend.Value
        ' Here IdSitDed is "2", which sets this line apart from the other two lines written for
        ' the same beneficiary.
        RegDirf02Tx &= RegDirf02.Dir02IdSitDed.Value
        RegDirf02Tx &= RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value
        RegDirf02Tx &= RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value

        vrDec = 2
        ' The private pension write is the last one in the method, so its result becomes the
        ' return value.
        fGeraReg2 = fGravaDirf(vrDec)
        If fGeraReg2 = -1 Then Exit Function

        ' This keeps a normal pass from running into RoteErro. Without it, the handler code below
        ' would run after every successful write.
        Exit Function

    RoteErro:
        ' The message includes the branch tax id and the external registration number, so the
        ' failing beneficiary can be found. A result of 4 retries the statement that failed, and 5
        ' continues with the statement after it. Any other result falls through and returns -1.
        vrTrataErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrf.NroMatrExterno)
        ' Only the codes 4 and 5 returned by CR_TrataErros are acted on here. Any other code leads
        ' to the -1 below.
        Select Case vrTrataErro
            ' Resume runs the failing statement again. If it fails again, control comes back here,
            ' and CR_TrataErros is asked again.
            Case 4 : Resume
            ' Resume Next skips the failed statement. For example, if the error comes from a
            ' fGravaDirf call line, fGeraReg2 keeps its earlier value (0 for the first record).
            ' The -1 test then runs on that value, and the method continues.
            Case 5 : Resume Next
        End Select
        ' This is reached only from the handler when neither Resume branch was taken.
        fGeraReg2 = -1
    End Function

End Class
