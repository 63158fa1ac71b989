Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Friend Class f76Dirf2018RRA
	Inherits VB6Form
	
    ''' <summary>
    ''' Fills oDrfDet for one back-pay entry and subgroup. For each period row 1 to 14, it adds the
    ''' amounts at the same row and column of vtDirfGlo and vtDirfAux. The sum goes to the RTPA
    ''' field with that number, so row 1 goes to RTPA01 and row 14 to RTPA14. Only the two arrays
    ''' and the two objects are touched; no database access happens here.
    ''' </summary>
    Private Sub sMoveDepPaRRADef()
        ' The column read is (NrRRA - 1) * 10 + 169 + iIdSubGrupo. Each back-pay entry owns a
        ' block of ten columns starting at 170, and the subgroup picks one column inside that
        ' block. For example, NrRRA = 2 with iIdSubGrupo = 3 gives 10 + 172 = 182. NrRRA = 1 with
        ' subgroup 10 gives 179, the last column of the first block, so the second block starts at
        ' 180. NrRRA = 0 would read columns 160 to 169, which come before the first block.
        Select Case iIdSubGrupo
            ' There is no Case Else, so an iIdSubGrupo outside 1 to 10, such as 0 or 11, matches
            ' nothing and the procedure returns without writing any field. oDrfDet then keeps
            ' whatever RTPA values it held before the call, which may be left over from an earlier
            ' entry or subgroup. The caller must keep the subgroup in range, or clear the fields
            ' itself, if stale sums would be wrong. NrRRA is not checked here either; any value
            ' goes straight into the column arithmetic.
            Case 1
                ' Every case writes all fourteen fields and uses the same column in both arrays.
                ' Between cases only the constant changes, always 169 plus the case value. An edit
                ' to one case has to keep that pattern, or the subgroups stop lining up with their
                ' columns.
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' If oDrfRRA or oDrfDet is Nothing, the first statement of the matched case throws
                ' before any field is written, so the object is never half filled for that reason.
                ' An out-of-range subgroup reaches no statement at all, so neither object is
                ' touched and no exception comes from them.
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' No statement reads any oDrfDet field, and each one writes a different field. The
                ' fourteen assignments are therefore independent, and their order inside a case
                ' has no effect on the result.
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' The column expression is worked out again for every index, twice per statement
                ' and twenty-eight times per case, each time reading NrRRA from oDrfRRA. This
                ' procedure never changes NrRRA, so every read in one call gives the same column.
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' A row or column index outside either array's bounds throws at the statement that
                ' uses it, and the fields set by earlier statements stay set. For example, if the
                ' first dimension ended at 10, RTPA01 to RTPA10 would already hold new sums when
                ' this statement fails, and RTPA11 to RTPA14 would keep their old values.
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 170)
                ' Row 14 is the highest row any statement reads, so the first dimension of both
                ' arrays must reach at least 14. Row 0 is never read, so anything stored there has
                ' no effect on the fields.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 170) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 170)
            ' Subgroup 2 reads the second column of the entry's block. For example, NrRRA = 1
            ' gives column 171, and NrRRA = 3 gives 20 + 171 = 191.
            Case 2
                ' Both arrays are read at the same row and column and the two values are added.
                ' For example, if vtDirfGlo(1, 171) is 100 and vtDirfAux(1, 171) is 25, RTPA01
                ' becomes 125. If the vtDirfAux value is zero, the field simply gets the vtDirfGlo
                ' value.
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 171)
                ' Visual Basic cases do not fall through, so after this statement control leaves
                ' the Select. The Case 3 statements do not run for subgroup 2.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 171) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 171)
            ' Subgroup 3 uses the third column of the block. For example, NrRRA = 4 gives 30 + 172
            ' = 202.
            Case 3
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 172)
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 172) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 172)
            ' Subgroup 4 reads column 173 for the first entry and 183 for the second, which are
            ' exactly one block of ten apart.
            Case 4
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 173)
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 173) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 173)
            ' Subgroup 5 is the middle column of each block. For example, NrRRA = 3 gives 20 + 174
            ' = 194.
            Case 5
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 174)
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 174) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 174)
            ' Subgroup 6 reads column 175 for NrRRA = 1. NrRRA = 6 gives 50 + 175 = 225.
            Case 6
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 175)
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 175) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 175)
            ' Subgroup 7 reads column 176 for the first entry and 186 for the second. Because each
            ' entry moves the column by ten and subgroups only span ten columns, two different
            ' entries never read the same column.
            Case 7
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 176)
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 176) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 176)
            ' Subgroup 8 reads column 177 for NrRRA = 1, and 10 + 177 = 187 for NrRRA = 2.
            Case 8
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 177)
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 177) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 177)
            ' Subgroup 9 gives column 178 for the first entry. NrRRA = 2 gives 188, one column
            ' before the last column of that block.
            Case 9
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 178)
                ' This is the last statement for subgroup 9. A new subgroup added after 10 would
                ' need columns beyond the ten-column block, which would overlap the next entry's
                ' first column.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 178) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 178)
            ' This is the highest column any case reads. For entry NrRRA, the second dimension of
            ' both arrays must reach at least NrRRA * 10 + 169. For example, NrRRA = 5 needs an
            ' upper bound of 219.
            Case 10
                ' Subgroup 10 takes the last column of each block. For example, NrRRA = 1 gives
                ' 179, and NrRRA = 3 gives 20 + 179 = 199.
                oDrfDet.RTPA01 = vtDirfGlo(1, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(1, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA02 = vtDirfGlo(2, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(2, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA03 = vtDirfGlo(3, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(3, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA04 = vtDirfGlo(4, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(4, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA05 = vtDirfGlo(5, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(5, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA06 = vtDirfGlo(6, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(6, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA07 = vtDirfGlo(7, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(7, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA08 = vtDirfGlo(8, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(8, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA09 = vtDirfGlo(9, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(9, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA10 = vtDirfGlo(10, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(10, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA11 = vtDirfGlo(11, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(11, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA12 = vtDirfGlo(12, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(12, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                oDrfDet.RTPA13 = vtDirfGlo(13, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(13, ((oDrfRRA.NrRRA - 1) * 10) + 179)
                ' After this statement the procedure returns. Only RTPA01 to RTPA14 are written,
                ' so any other member of oDrfDet is left as it was, and so are both arrays and
                ' oDrfRRA.
                oDrfDet.RTPA14 = vtDirfGlo(14, ((oDrfRRA.NrRRA - 1) * 10) + 179) + vtDirfAux(14, ((oDrfRRA.NrRRA - 1) * 10) + 179)
        End Select
    End Sub
End Class
