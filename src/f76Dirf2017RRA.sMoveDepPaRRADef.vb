Partial Friend Class f76Dirf2017RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Fills RTPA01 to RTPA14 of oDrfDet for the subgroup in iIdSubGrupo within the block chosen by
    ''' oDrfRRA.NrRRA. Every branch reads column (NrRRA - 1) * 10 + 169 + iIdSubGrupo. For example,
    ''' NrRRA = 1 with subgroup 1 reads column 170, and NrRRA = 2 with subgroup 3 reads 10 + 172 =
    ''' 182. Each NrRRA owns ten consecutive columns, one per subgroup 1 to 10, so blocks never
    ''' overlap: NrRRA 1 uses 170 to 179 and NrRRA 2 uses 180 to 189.
    ''' </summary>
    Private Sub sMoveDepPaRRADef()

        ' A value of iIdSubGrupo outside -1 and 1 to 10, such as 0 or 11, matches no branch. Like
        ' -1, it writes nothing, so any RTPA value set earlier on the same oDrfDet stays in place.
        Select Case iIdSubGrupo
            ' On this path neither oDrfRRA, oDrfDet nor the two arrays are touched, so nothing
            ' here needs to be set up beforehand.
            Case -1
                ' Nao esta cadastrado no DEF
            Case 1
                ' 50 Parcela de rendimentos acumulados em anos anteriores - declarante 
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' Row index and field suffix move together: row k of both arrays lands in RTPAk,
                ' so RTPA02 takes row 2 at the same column RTPA01 used, 170 when NrRRA is 1.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' Each line assigns rather than adds, so running the method twice for the same
                ' subgroup and NrRRA leaves the same totals instead of doubling them, and a later
                ' call with another subgroup from 1 to 10 overwrites all fourteen fields.
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' Worked number: if vtDirfGlo(10, 170) holds 1500 and vtDirfAux(10, 170) holds
                ' 250, RTPA10 becomes 1750 when NrRRA is 1.
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' Row 14 is the highest row read by any branch, and row 0 is never read, so both
                ' arrays need rows 1 to 14 for every column the chosen block reaches.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 170)
            ' Same pattern as subgroup 1 with the column moved up by one. With base 171, NrRRA = 1
            ' reads column 171 and NrRRA = 3 reads 20 + 171 = 191.
            Case 2
                ' 51 Parcela de rendimentos acumulados em anos anteriores - Dependentes 
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                ' The column expression is recomputed on every line from oDrfRRA.NrRRA alone, so
                ' all fourteen lines of this branch share one column: 10 + 171 = 181 when NrRRA is
                ' 2.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                ' No line here reads anything another line writes, so their order can change
                ' freely; the arrays are only read, and only RTPA fields of oDrfDet are written.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                ' For NrRRA = 4 this branch reads column 30 + 171 = 201, so the arrays need at
                ' least that many columns whenever four or more blocks are in use.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 171)
            ' Base 172 is the third column of each block, so NrRRA = 2 reads 182.
            Case 3
                ' 52 Parcela de rendimentos acumulados em anos anteriores - Titular 
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                ' Worked trace for NrRRA = 3: (3 - 1) * 10 = 20, plus 172 gives column 192, so
                ' RTPA02 is vtDirfGlo(2, 192) + vtDirfAux(2, 192).
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                ' Rows run in step with the field names, row 7 feeding RTPA07 and row 8 feeding
                ' RTPA08, with no row skipped or reused between fields.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                ' Assignments run in order, so if any read in this branch fails partway, the
                ' fields already set above keep their new values while the rest keep whatever they
                ' held before.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 172)
            ' Base 173 is the fourth column of each block, so NrRRA = 2 reads 183.
            Case 4
                ' 53 Parcela de rendimentos acumulados em anos anteriores - Trabalho Externo 
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                ' With NrRRA = 1 this is column 173, three past subgroup 1's 170; in every branch
                ' the offset from 170 equals the subgroup number minus one.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                ' If NrRRA is 0 the multiplier gives -10, so this branch reads column 163, below
                ' the 170 start of the first block; this method does not range-check NrRRA.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                ' For NrRRA = 5 the base 173 becomes 40 + 173 = 213, the fourth column of the
                ' fifth block, which spans 210 to 219.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 173)
            ' Base 174 is the fifth column of each block, so NrRRA = 2 reads 184.
            Case 5
                ' 54 Parcela de rendimentos acumulados em anos anteriores csl dependente
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                ' NrRRA = 2 gives column 184 here, so RTPA02 sums vtDirfGlo(2, 184) and
                ' vtDirfAux(2, 184).
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                ' When either array holds zero at this cell, RTPA08 simply takes the other array's
                ' value, so an amount held in only one of the two still reaches the field.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                ' Each NrRRA step shifts every base by the same ten, so subgroup 5 of block 3
                ' (194) and subgroup 5 of block 1 (174) stay exactly twenty columns apart.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 174)
            ' Base 175 is the sixth column of each block, and subgroup 6 reads it whatever the
            ' existing comment's number says.
            Case 6
                ' 56 Parcela de rendimentos acumulados em anos anteriores - Pensão e Alimentando
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                ' Base 175 sits midway through the ten-column block: columns 170 to 174 belong to
                ' subgroups 1 to 5 and 176 to 179 to subgroups 7 to 10.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                ' With NrRRA = 4 the column is 30 + 175 = 205, so RTPA08 reads vtDirfGlo(8, 205)
                ' plus vtDirfAux(8, 205).
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                ' Changing this base to another value between 170 and 179 would make subgroup 6
                ' read a column another branch already reads, duplicating that subgroup's totals.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 175)
            ' Base 176 is the seventh column of each block, so NrRRA = 3 reads 196.
            Case 7
                ' 58 Parcela de rendimentos acumulados em anos anteriores PLR 
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                ' For NrRRA = 1 the column is 176 and RTPA02 reads row 2 there; the row index
                ' depends only on which RTPA field is being filled, never on NrRRA or the
                ' subgroup.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                ' The RTPA08 left by a prior call is discarded here, not accumulated, since no
                ' right-hand side in this method reads oDrfDet.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                ' Worked trace for NrRRA = 2: 10 + 176 = 186, so RTPA14 becomes vtDirfGlo(14, 186)
                ' + vtDirfAux(14, 186).
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 176)
            ' Base 177 is the eighth column of each block, so NrRRA = 1 reads 177.
            Case 8
                ' 59 Parcela de rendimentos acumulados em anos anteriores - Lucro Distribuido

                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                ' Column 177 for block 1 becomes 187 for block 2 and 197 for block 3, each step
                ' adding the ten columns one block occupies.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                ' NrRRA is the only member of oDrfRRA this method reads, but it is read on every
                ' line of subgroups 1 to 10, so oDrfRRA has to be assigned before any of those
                ' subgroups is handled.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                ' All fourteen fields are written before the branch ends, so after any matching
                ' case none of RTPA01 to RTPA14 keeps a value from an earlier subgroup.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 177)
            ' Base 178 is the ninth column of each block, so NrRRA = 2 reads 188.
            Case 9
                ' 60 Parcela de rendimentos acumulados em anos anteriores - Outros Rendas
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                ' For NrRRA = 1 this reads column 178, the second-to-last column of the first
                ' block, leaving only 179 for subgroup 10.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                ' Row 8 at column 188 (NrRRA = 2) feeds RTPA08, while the same row at 178 belongs
                ' to block 1, so sums for two NrRRA values never draw on the same cell.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                ' This branch, like the others, reads vtDirfGlo and vtDirfAux at exactly the same
                ' row and column, so the sum pairs the two arrays cell by cell and both need the
                ' same rows and column blocks.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 178)
            ' Subgroup 10 takes the last column of the block, 179 for NrRRA = 1. An eleventh
            ' subgroup following the same pattern would land on 180, the first column of the NrRRA
            ' = 2 block, so the ten-column width caps the subgroup count.
            Case 10
                ' 61 Parcela de rendimentos acumulados em anos anteriores - Rendimento Isento Moléstia Grave ou Aposentadoria e Reserva Remunerada 
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                ' For NrRRA = 3 the column is 20 + 179 = 199, the last column of the block
                ' spanning 190 to 199.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                ' The highest column any call can read for a given NrRRA is (NrRRA - 1) * 10 +
                ' 179, reached only through this branch, so it sets how many columns the arrays
                ' need.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                ' After this last assignment control leaves the Select, which has no Case Else,
                ' and the method returns with no value; its only output is the RTPA fields now set
                ' on oDrfDet.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 179)
        End Select

    End Sub

End Class
