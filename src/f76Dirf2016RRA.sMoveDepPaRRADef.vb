Partial Friend Class f76Dirf2016RRA
    Inherits VBLibrary.VB6Form

#Region "Definindo Codigos para Rendimentos Isentos/ Abaixo da fixa de aposentadoria"

#End Region
    ''' <summary>
    ''' Fills RTPA01 to RTPA14 on oDrfDet with the sum of the global and auxiliary accumulators for
    ''' one subgroup of the current RRA. The two arrays are only read here, never changed, so a
    ''' repeated call for the same record gives the same values. oDrfRRA and oDrfDet must be set
    ''' first. Both arrays need at least row 14 and column (NrRRA - 1) * 10 + 179, or the matching
    ''' case throws IndexOutOfRangeException partway through. In that case the RTPA fields before
    ''' the failing one are already overwritten.
    ''' </summary>
    Private Sub sMoveDepPaRRADef()

        ' iIdSubGrupo picks one column inside the current RRA's block of ten, so subgroup k reads
        ' column (NrRRA - 1) * 10 + 169 + k. A value outside 1 to 10 matches no Case, which means
        ' no RTPA field is assigned and oDrfDet keeps whatever it held before the call.
        Select Case iIdSubGrupo
            ' Only one Case runs per call, so a call writes the fourteen fields of exactly one
            ' subgroup. Filling several subgroups of the same RRA takes one call per iIdSubGrupo
            ' value, and each matched call overwrites the RTPA values left on oDrfDet by the
            ' previous one.
            Case 1 '7010
                ' For example, with NrRRA = 3 this case reads column (3 - 1) * 10 + 170 = 190, and
                ' subgroup 4 in the same RRA reads 193. Each RRA owns ten consecutive columns
                ' starting at 170, 180, 190 and so on, and the ten cases fill one block exactly.
                ' An eleventh subgroup at +180 would land on the first column of the next RRA's
                ' block.
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 170)
                ' The row index equals the field number: RTPA02 reads row 2, and so on through
                ' RTPA14 reading row 14. Inside one Case the column never changes, so a call
                ' gathers rows 1 to 14 of a single column from both arrays.
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 170)
                ' If vtDirfGlo or vtDirfAux is Nothing, the first index in the chosen Case throws
                ' NullReferenceException, and no RTPA field has been written yet at that point.
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 170)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 170)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 170)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 170)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 170)
                ' VB evaluates the whole right side before it assigns, and it reads vtDirfGlo
                ' before vtDirfAux. If either read throws here, RTPA08 keeps its old value while
                ' RTPA01 to RTPA07 already hold the new sums.
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 170)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 170)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 170)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 170)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 170)
                ' Rows 13 and 14 follow the same pattern as rows 1 to 12. If either array has only
                ' twelve rows, these are the lines that throw, after RTPA01 to RTPA12 have already
                ' been set.
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 170)
                ' RTPA14 is the last field of Case 1. The method never reads rows above 14 in
                ' either array, so any extra rows there have no effect on oDrfDet.
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 170) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 170)
            ' Subgroup 2 moves one column to the right inside the same block: NrRRA = 1 reads 171
            ' and NrRRA = 2 reads 181. Two subgroups of one RRA therefore never read the same
            ' cell.
            Case 2 '7020
                ' The sum is plain Double addition with no rounding step, so 0.1 + 0.2 yields
                ' 0.30000000000000004. Nothing in this method rounds to cents.
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 171)
                ' Signs carry through the sum. A global value of 1000 and an auxiliary value of
                ' -200 give 800, so a negative auxiliary entry lowers the total instead of being
                ' ignored.
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 171)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 171)
                ' A zero in both arrays writes 0 to the field and overwrites whatever was there.
                ' Only an iIdSubGrupo with no matching Case leaves oDrfDet untouched.
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 171) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 171)
            ' Example: NrRRA = 1 gives (1 - 1) * 10 + 172 = 172, the third column of the first
            ' block. NrRRA = 4 gives 30 + 172 = 202.
            Case 3 '7030
                ' oDrfRRA.NrRRA is read again in every index expression, not once per call. All
                ' fourteen lines use the same column only as long as NrRRA keeps one value for the
                ' whole call.
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 172)
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 172) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 172)
            ' For this case the index expression equals NrRRA * 10 + 163. With NrRRA = 2 that is
            ' 20 + 163 = 183, the same as (2 - 1) * 10 + 173.
            Case 4 '7040
                ' With NrRRA = 0 this case reads column 163, which lies below the first block at
                ' 170. The method does not limit NrRRA, and a value low enough to push the column
                ' under the arrays' lower bound throws IndexOutOfRangeException.
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 173)
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 173) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 173)
            ' Subgroup 5 sits in the middle of the block: NrRRA = 1 reads 174 and NrRRA = 3 reads
            ' 194.
            Case 5 '7050
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 174)
                ' Each field depends only on its own row and the case's column. Reordering these
                ' fourteen lines changes nothing, except which fields are already written if a
                ' read throws partway.
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 174)
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 174) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 174)
            ' Example: NrRRA = 5 gives (5 - 1) * 10 + 175 = 215, the sixth column of the fifth
            ' block, which starts at 210.
            Case 6 '7060
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 175)
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 175) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 175)
            ' For NrRRA = 1 the column is 176, and for NrRRA = 2 it is 186. The step of exactly
            ' ten columns is the stride between RRA blocks.
            Case 7 '7070
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 176)
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 176) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 176)
            ' This case reads column 177 for NrRRA = 1. The stride of 10 and the base of 170
            ' appear in every Case. Changing them in one Case only would make two subgroups read
            ' the same column or leave a column unread.
            Case 8 '7080
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 177)
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 177) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 177)
            ' For NrRRA = 2 this case reads (2 - 1) * 10 + 178 = 188, the second-to-last column of
            ' that RRA's block.
            Case 9 '7090
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 178)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 178)
                ' Every matched Case assigns the same fourteen fields. After any match, no RTPA
                ' field on oDrfDet still holds a value from an earlier subgroup.
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 178) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 178)
            ' This is the highest column the method reads: 179 for NrRRA = 1 and 189 for NrRRA =
            ' 2. It sets the minimum second dimension both arrays must have for a given RRA count.
            Case 10 '7100
                ' For NrRRA = 3 this case reads (3 - 1) * 10 + 179 = 199, the last column before
                ' the fourth block begins at 200.
                oDrfDet.RTPA01 = vtDirfGlo(1, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(1, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA02 = vtDirfGlo(2, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(2, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA03 = vtDirfGlo(3, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(3, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA04 = vtDirfGlo(4, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(4, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA05 = vtDirfGlo(5, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(5, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA06 = vtDirfGlo(6, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(6, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA07 = vtDirfGlo(7, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(7, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA08 = vtDirfGlo(8, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(8, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA09 = vtDirfGlo(9, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(9, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA10 = vtDirfGlo(10, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(10, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA11 = vtDirfGlo(11, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(11, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA12 = vtDirfGlo(12, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(12, (oDrfRRA.NrRRA - 1) * 10 + 179)
                oDrfDet.RTPA13 = vtDirfGlo(13, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(13, (oDrfRRA.NrRRA - 1) * 10 + 179)
                ' After this last assignment, control passes to End Select and the method ends. It
                ' returns no value, so callers see the result only through the RTPA fields of
                ' oDrfDet.
                oDrfDet.RTPA14 = vtDirfGlo(14, (oDrfRRA.NrRRA - 1) * 10 + 179) + vtDirfAux(14, (oDrfRRA.NrRRA - 1) * 10 + 179)
        End Select

    End Sub

End Class
