Partial Friend Class f76Dirf2016RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Copies the fourteen monthly amounts RTPA01 to RTPA14 from the detail record into the working
    ''' table, in the column for the current subgroup. Rows 1 to 14 match the field suffixes 01 to
    ''' 14. Only that one column is overwritten, and the columns of other subgroups keep whatever
    ''' they held.
    ''' </summary>
    Private Sub sMoveDepPaSalAux()

        ' Subgroup n uses column 128 + 3 * n, so the columns are three apart. For example,
        ' subgroup 4 gives 128 + 12 = 140, and subgroup 10 gives 158. A new subgroup needs a new
        ' Case that follows the same step, or its amounts are never copied.
        Select Case iIdSubGrupo
            ' Subgroup 1 lands in column 131, from 128 + 3 * 1. Columns 132 and 133, which lie
            ' between it and subgroup 2's column 134, are never written by this method. Whatever
            ' those two columns hold is left as it was.
            Case 1
                ' The record is only read in this method. Each of the fourteen statements reads a
                ' different RTPA field and writes a different cell, so none depends on another's
                ' result, and reordering them gives the same table.
                vtDirfAux(1, 131) = oDrfDet.RTPA01
                vtDirfAux(2, 131) = oDrfDet.RTPA02
                vtDirfAux(3, 131) = oDrfDet.RTPA03
                vtDirfAux(4, 131) = oDrfDet.RTPA04
                vtDirfAux(5, 131) = oDrfDet.RTPA05
                vtDirfAux(6, 131) = oDrfDet.RTPA06
                vtDirfAux(7, 131) = oDrfDet.RTPA07
                vtDirfAux(8, 131) = oDrfDet.RTPA08
                vtDirfAux(9, 131) = oDrfDet.RTPA09
                vtDirfAux(10, 131) = oDrfDet.RTPA10
                vtDirfAux(11, 131) = oDrfDet.RTPA11
                vtDirfAux(12, 131) = oDrfDet.RTPA12
                vtDirfAux(13, 131) = oDrfDet.RTPA13
                ' Row 14 is the last row written, so the working table must accept rows 1 to 14.
                ' Across all the cases it must also reach column 158, the one used by subgroup 10.
                vtDirfAux(14, 131) = oDrfDet.RTPA14
            ' Subgroup 2 gives 128 + 3 * 2 = 134, three columns past subgroup 1. The block is
            ' identical to Case 1 apart from that column number, so a change to one block has to
            ' be repeated in all ten.
            Case 2
                vtDirfAux(1, 134) = oDrfDet.RTPA01
                vtDirfAux(2, 134) = oDrfDet.RTPA02
                vtDirfAux(3, 134) = oDrfDet.RTPA03
                vtDirfAux(4, 134) = oDrfDet.RTPA04
                vtDirfAux(5, 134) = oDrfDet.RTPA05
                vtDirfAux(6, 134) = oDrfDet.RTPA06
                vtDirfAux(7, 134) = oDrfDet.RTPA07
                vtDirfAux(8, 134) = oDrfDet.RTPA08
                vtDirfAux(9, 134) = oDrfDet.RTPA09
                vtDirfAux(10, 134) = oDrfDet.RTPA10
                vtDirfAux(11, 134) = oDrfDet.RTPA11
                vtDirfAux(12, 134) = oDrfDet.RTPA12
                vtDirfAux(13, 134) = oDrfDet.RTPA13
                vtDirfAux(14, 134) = oDrfDet.RTPA14
            ' Subgroup 3 gives 128 + 9 = 137. Rows still map one to one to the RTPA suffixes, so
            ' row 7 of column 137 receives RTPA07.
            Case 3
                vtDirfAux(1, 137) = oDrfDet.RTPA01
                vtDirfAux(2, 137) = oDrfDet.RTPA02
                vtDirfAux(3, 137) = oDrfDet.RTPA03
                vtDirfAux(4, 137) = oDrfDet.RTPA04
                vtDirfAux(5, 137) = oDrfDet.RTPA05
                vtDirfAux(6, 137) = oDrfDet.RTPA06
                vtDirfAux(7, 137) = oDrfDet.RTPA07
                vtDirfAux(8, 137) = oDrfDet.RTPA08
                vtDirfAux(9, 137) = oDrfDet.RTPA09
                vtDirfAux(10, 137) = oDrfDet.RTPA10
                vtDirfAux(11, 137) = oDrfDet.RTPA11
                vtDirfAux(12, 137) = oDrfDet.RTPA12
                vtDirfAux(13, 137) = oDrfDet.RTPA13
                vtDirfAux(14, 137) = oDrfDet.RTPA14
            ' A matching case replaces all fourteen cells of its column at once. A value left over
            ' from an earlier record therefore can't survive in one row while the other rows
            ' change.
            Case 4
                vtDirfAux(1, 140) = oDrfDet.RTPA01
                vtDirfAux(2, 140) = oDrfDet.RTPA02
                vtDirfAux(3, 140) = oDrfDet.RTPA03
                vtDirfAux(4, 140) = oDrfDet.RTPA04
                vtDirfAux(5, 140) = oDrfDet.RTPA05
                vtDirfAux(6, 140) = oDrfDet.RTPA06
                vtDirfAux(7, 140) = oDrfDet.RTPA07
                vtDirfAux(8, 140) = oDrfDet.RTPA08
                vtDirfAux(9, 140) = oDrfDet.RTPA09
                vtDirfAux(10, 140) = oDrfDet.RTPA10
                vtDirfAux(11, 140) = oDrfDet.RTPA11
                vtDirfAux(12, 140) = oDrfDet.RTPA12
                vtDirfAux(13, 140) = oDrfDet.RTPA13
                vtDirfAux(14, 140) = oDrfDet.RTPA14
            ' Subgroup 5 gives 128 + 15 = 143. Any column this method writes can be checked by
            ' subtracting 128 and dividing by 3: 143 - 128 = 15, and 15 / 3 = 5.
            Case 5
                vtDirfAux(1, 143) = oDrfDet.RTPA01
                vtDirfAux(2, 143) = oDrfDet.RTPA02
                vtDirfAux(3, 143) = oDrfDet.RTPA03
                vtDirfAux(4, 143) = oDrfDet.RTPA04
                vtDirfAux(5, 143) = oDrfDet.RTPA05
                vtDirfAux(6, 143) = oDrfDet.RTPA06
                vtDirfAux(7, 143) = oDrfDet.RTPA07
                vtDirfAux(8, 143) = oDrfDet.RTPA08
                vtDirfAux(9, 143) = oDrfDet.RTPA09
                vtDirfAux(10, 143) = oDrfDet.RTPA10
                vtDirfAux(11, 143) = oDrfDet.RTPA11
                vtDirfAux(12, 143) = oDrfDet.RTPA12
                vtDirfAux(13, 143) = oDrfDet.RTPA13
                vtDirfAux(14, 143) = oDrfDet.RTPA14
            ' Subgroup 6 gives 128 + 18 = 146.
            Case 6
                vtDirfAux(1, 146) = oDrfDet.RTPA01
                vtDirfAux(2, 146) = oDrfDet.RTPA02
                vtDirfAux(3, 146) = oDrfDet.RTPA03
                vtDirfAux(4, 146) = oDrfDet.RTPA04
                vtDirfAux(5, 146) = oDrfDet.RTPA05
                vtDirfAux(6, 146) = oDrfDet.RTPA06
                vtDirfAux(7, 146) = oDrfDet.RTPA07
                vtDirfAux(8, 146) = oDrfDet.RTPA08
                vtDirfAux(9, 146) = oDrfDet.RTPA09
                vtDirfAux(10, 146) = oDrfDet.RTPA10
                vtDirfAux(11, 146) = oDrfDet.RTPA11
                vtDirfAux(12, 146) = oDrfDet.RTPA12
                vtDirfAux(13, 146) = oDrfDet.RTPA13
                vtDirfAux(14, 146) = oDrfDet.RTPA14
            ' Subgroup 7 gives 128 + 21 = 149. The working table's other subgroup columns keep
            ' their contents, so several subgroups' amounts can sit side by side in it.
            Case 7
                vtDirfAux(1, 149) = oDrfDet.RTPA01
                vtDirfAux(2, 149) = oDrfDet.RTPA02
                vtDirfAux(3, 149) = oDrfDet.RTPA03
                vtDirfAux(4, 149) = oDrfDet.RTPA04
                vtDirfAux(5, 149) = oDrfDet.RTPA05
                vtDirfAux(6, 149) = oDrfDet.RTPA06
                vtDirfAux(7, 149) = oDrfDet.RTPA07
                vtDirfAux(8, 149) = oDrfDet.RTPA08
                vtDirfAux(9, 149) = oDrfDet.RTPA09
                vtDirfAux(10, 149) = oDrfDet.RTPA10
                vtDirfAux(11, 149) = oDrfDet.RTPA11
                vtDirfAux(12, 149) = oDrfDet.RTPA12
                vtDirfAux(13, 149) = oDrfDet.RTPA13
                vtDirfAux(14, 149) = oDrfDet.RTPA14
            ' Subgroup 8 gives 128 + 24 = 152.
            Case 8
                vtDirfAux(1, 152) = oDrfDet.RTPA01
                vtDirfAux(2, 152) = oDrfDet.RTPA02
                vtDirfAux(3, 152) = oDrfDet.RTPA03
                vtDirfAux(4, 152) = oDrfDet.RTPA04
                vtDirfAux(5, 152) = oDrfDet.RTPA05
                vtDirfAux(6, 152) = oDrfDet.RTPA06
                vtDirfAux(7, 152) = oDrfDet.RTPA07
                vtDirfAux(8, 152) = oDrfDet.RTPA08
                vtDirfAux(9, 152) = oDrfDet.RTPA09
                vtDirfAux(10, 152) = oDrfDet.RTPA10
                vtDirfAux(11, 152) = oDrfDet.RTPA11
                vtDirfAux(12, 152) = oDrfDet.RTPA12
                vtDirfAux(13, 152) = oDrfDet.RTPA13
                vtDirfAux(14, 152) = oDrfDet.RTPA14
            ' Subgroup 9 gives 128 + 27 = 155.
            Case 9
                vtDirfAux(1, 155) = oDrfDet.RTPA01
                vtDirfAux(2, 155) = oDrfDet.RTPA02
                vtDirfAux(3, 155) = oDrfDet.RTPA03
                vtDirfAux(4, 155) = oDrfDet.RTPA04
                vtDirfAux(5, 155) = oDrfDet.RTPA05
                vtDirfAux(6, 155) = oDrfDet.RTPA06
                vtDirfAux(7, 155) = oDrfDet.RTPA07
                vtDirfAux(8, 155) = oDrfDet.RTPA08
                vtDirfAux(9, 155) = oDrfDet.RTPA09
                vtDirfAux(10, 155) = oDrfDet.RTPA10
                vtDirfAux(11, 155) = oDrfDet.RTPA11
                vtDirfAux(12, 155) = oDrfDet.RTPA12
                vtDirfAux(13, 155) = oDrfDet.RTPA13
                vtDirfAux(14, 155) = oDrfDet.RTPA14
            ' Column 158 is the highest column this method writes. Under the same step, a subgroup
            ' 11 would land in column 161.
            Case 10
                vtDirfAux(1, 158) = oDrfDet.RTPA01
                vtDirfAux(2, 158) = oDrfDet.RTPA02
                vtDirfAux(3, 158) = oDrfDet.RTPA03
                vtDirfAux(4, 158) = oDrfDet.RTPA04
                vtDirfAux(5, 158) = oDrfDet.RTPA05
                vtDirfAux(6, 158) = oDrfDet.RTPA06
                vtDirfAux(7, 158) = oDrfDet.RTPA07
                vtDirfAux(8, 158) = oDrfDet.RTPA08
                vtDirfAux(9, 158) = oDrfDet.RTPA09
                vtDirfAux(10, 158) = oDrfDet.RTPA10
                vtDirfAux(11, 158) = oDrfDet.RTPA11
                vtDirfAux(12, 158) = oDrfDet.RTPA12
                vtDirfAux(13, 158) = oDrfDet.RTPA13
                vtDirfAux(14, 158) = oDrfDet.RTPA14
            ' Any subgroup outside 1 to 10, including 0, copies nothing and leaves the working
            ' table unchanged, with no error.
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Writes each monthly amount back into the detail record as the stored value plus the working
    ''' value, both from the subgroup's column. The old record values are replaced rather than added
    ''' to. The result depends only on the two tables, so calling this again without changing them
    ''' gives the same totals.
    ''' </summary>
    Private Sub sMoveDepPaSalDef()

        ' The subgroup-to-column mapping must stay identical to the one in sMoveDepPaSalAux.
        ' Otherwise the sum reads a column other than the one the amounts were copied into.
        Select Case iIdSubGrupo
            ' Subgroup 1 reads column 131 of both tables, which is the column sMoveDepPaSalAux
            ' fills for it. The working amounts copied there are therefore the ones added here.
            Case 1
                ' For example, with a stored 100.00 and a working 25.50 in row 1 of column 131,
                ' RTPA01 becomes 125.50. If the working table was just loaded from this record and
                ' nothing was edited, the record becomes its old value plus the stored one, not
                ' its old value.
                oDrfDet.RTPA01 = vtDirfGlo(1, 131) + vtDirfAux(1, 131)
                ' The record's RTPA fields are only written in this method, never read. The order
                ' of these fourteen assignments doesn't matter, and an earlier one can't feed a
                ' later one.
                oDrfDet.RTPA02 = vtDirfGlo(2, 131) + vtDirfAux(2, 131)
                oDrfDet.RTPA03 = vtDirfGlo(3, 131) + vtDirfAux(3, 131)
                oDrfDet.RTPA04 = vtDirfGlo(4, 131) + vtDirfAux(4, 131)
                oDrfDet.RTPA05 = vtDirfGlo(5, 131) + vtDirfAux(5, 131)
                oDrfDet.RTPA06 = vtDirfGlo(6, 131) + vtDirfAux(6, 131)
                oDrfDet.RTPA07 = vtDirfGlo(7, 131) + vtDirfAux(7, 131)
                oDrfDet.RTPA08 = vtDirfGlo(8, 131) + vtDirfAux(8, 131)
                oDrfDet.RTPA09 = vtDirfGlo(9, 131) + vtDirfAux(9, 131)
                oDrfDet.RTPA10 = vtDirfGlo(10, 131) + vtDirfAux(10, 131)
                oDrfDet.RTPA11 = vtDirfGlo(11, 131) + vtDirfAux(11, 131)
                oDrfDet.RTPA12 = vtDirfGlo(12, 131) + vtDirfAux(12, 131)
                oDrfDet.RTPA13 = vtDirfGlo(13, 131) + vtDirfAux(13, 131)
                ' Within a matching case every field is replaced, even when the working value is
                ' zero. With stored 80 and working 0 in row 14, RTPA14 becomes 80 whatever it held
                ' before.
                oDrfDet.RTPA14 = vtDirfGlo(14, 131) + vtDirfAux(14, 131)
            ' Subgroup 2 sums column 134 of the two tables. For example, stored 40 and working 10
            ' in row 5 set RTPA05 to 50.
            Case 2
                oDrfDet.RTPA01 = vtDirfGlo(1, 134) + vtDirfAux(1, 134)
                oDrfDet.RTPA02 = vtDirfGlo(2, 134) + vtDirfAux(2, 134)
                oDrfDet.RTPA03 = vtDirfGlo(3, 134) + vtDirfAux(3, 134)
                oDrfDet.RTPA04 = vtDirfGlo(4, 134) + vtDirfAux(4, 134)
                oDrfDet.RTPA05 = vtDirfGlo(5, 134) + vtDirfAux(5, 134)
                oDrfDet.RTPA06 = vtDirfGlo(6, 134) + vtDirfAux(6, 134)
                oDrfDet.RTPA07 = vtDirfGlo(7, 134) + vtDirfAux(7, 134)
                oDrfDet.RTPA08 = vtDirfGlo(8, 134) + vtDirfAux(8, 134)
                oDrfDet.RTPA09 = vtDirfGlo(9, 134) + vtDirfAux(9, 134)
                oDrfDet.RTPA10 = vtDirfGlo(10, 134) + vtDirfAux(10, 134)
                oDrfDet.RTPA11 = vtDirfGlo(11, 134) + vtDirfAux(11, 134)
                oDrfDet.RTPA12 = vtDirfGlo(12, 134) + vtDirfAux(12, 134)
                oDrfDet.RTPA13 = vtDirfGlo(13, 134) + vtDirfAux(13, 134)
                oDrfDet.RTPA14 = vtDirfGlo(14, 134) + vtDirfAux(14, 134)
            ' Subgroup 3 sums column 137. Neither table is written in this method, so only the
            ' record changes. That is why a repeated call gives the same totals.
            Case 3
                oDrfDet.RTPA01 = vtDirfGlo(1, 137) + vtDirfAux(1, 137)
                oDrfDet.RTPA02 = vtDirfGlo(2, 137) + vtDirfAux(2, 137)
                oDrfDet.RTPA03 = vtDirfGlo(3, 137) + vtDirfAux(3, 137)
                oDrfDet.RTPA04 = vtDirfGlo(4, 137) + vtDirfAux(4, 137)
                oDrfDet.RTPA05 = vtDirfGlo(5, 137) + vtDirfAux(5, 137)
                oDrfDet.RTPA06 = vtDirfGlo(6, 137) + vtDirfAux(6, 137)
                oDrfDet.RTPA07 = vtDirfGlo(7, 137) + vtDirfAux(7, 137)
                oDrfDet.RTPA08 = vtDirfGlo(8, 137) + vtDirfAux(8, 137)
                oDrfDet.RTPA09 = vtDirfGlo(9, 137) + vtDirfAux(9, 137)
                oDrfDet.RTPA10 = vtDirfGlo(10, 137) + vtDirfAux(10, 137)
                oDrfDet.RTPA11 = vtDirfGlo(11, 137) + vtDirfAux(11, 137)
                oDrfDet.RTPA12 = vtDirfGlo(12, 137) + vtDirfAux(12, 137)
                oDrfDet.RTPA13 = vtDirfGlo(13, 137) + vtDirfAux(13, 137)
                oDrfDet.RTPA14 = vtDirfGlo(14, 137) + vtDirfAux(14, 137)
            ' Subgroup 4 sums column 140. A negative working amount lowers the total: stored 200
            ' and working -50 in row 2 set RTPA02 to 150.
            Case 4
                oDrfDet.RTPA01 = vtDirfGlo(1, 140) + vtDirfAux(1, 140)
                oDrfDet.RTPA02 = vtDirfGlo(2, 140) + vtDirfAux(2, 140)
                oDrfDet.RTPA03 = vtDirfGlo(3, 140) + vtDirfAux(3, 140)
                oDrfDet.RTPA04 = vtDirfGlo(4, 140) + vtDirfAux(4, 140)
                oDrfDet.RTPA05 = vtDirfGlo(5, 140) + vtDirfAux(5, 140)
                oDrfDet.RTPA06 = vtDirfGlo(6, 140) + vtDirfAux(6, 140)
                oDrfDet.RTPA07 = vtDirfGlo(7, 140) + vtDirfAux(7, 140)
                oDrfDet.RTPA08 = vtDirfGlo(8, 140) + vtDirfAux(8, 140)
                oDrfDet.RTPA09 = vtDirfGlo(9, 140) + vtDirfAux(9, 140)
                oDrfDet.RTPA10 = vtDirfGlo(10, 140) + vtDirfAux(10, 140)
                oDrfDet.RTPA11 = vtDirfGlo(11, 140) + vtDirfAux(11, 140)
                oDrfDet.RTPA12 = vtDirfGlo(12, 140) + vtDirfAux(12, 140)
                oDrfDet.RTPA13 = vtDirfGlo(13, 140) + vtDirfAux(13, 140)
                oDrfDet.RTPA14 = vtDirfGlo(14, 140) + vtDirfAux(14, 140)
            ' Subgroup 5 sums column 143. The other subgroups' columns in both tables are not
            ' read, so amounts held for subgroup 2 have no effect on the record when iIdSubGrupo
            ' is 5.
            Case 5
                oDrfDet.RTPA01 = vtDirfGlo(1, 143) + vtDirfAux(1, 143)
                oDrfDet.RTPA02 = vtDirfGlo(2, 143) + vtDirfAux(2, 143)
                oDrfDet.RTPA03 = vtDirfGlo(3, 143) + vtDirfAux(3, 143)
                oDrfDet.RTPA04 = vtDirfGlo(4, 143) + vtDirfAux(4, 143)
                oDrfDet.RTPA05 = vtDirfGlo(5, 143) + vtDirfAux(5, 143)
                oDrfDet.RTPA06 = vtDirfGlo(6, 143) + vtDirfAux(6, 143)
                oDrfDet.RTPA07 = vtDirfGlo(7, 143) + vtDirfAux(7, 143)
                oDrfDet.RTPA08 = vtDirfGlo(8, 143) + vtDirfAux(8, 143)
                oDrfDet.RTPA09 = vtDirfGlo(9, 143) + vtDirfAux(9, 143)
                oDrfDet.RTPA10 = vtDirfGlo(10, 143) + vtDirfAux(10, 143)
                oDrfDet.RTPA11 = vtDirfGlo(11, 143) + vtDirfAux(11, 143)
                oDrfDet.RTPA12 = vtDirfGlo(12, 143) + vtDirfAux(12, 143)
                oDrfDet.RTPA13 = vtDirfGlo(13, 143) + vtDirfAux(13, 143)
                oDrfDet.RTPA14 = vtDirfGlo(14, 143) + vtDirfAux(14, 143)
            ' Subgroup 6 sums column 146. Row and field stay paired by suffix, so row 12 of both
            ' tables feeds RTPA12.
            Case 6
                oDrfDet.RTPA01 = vtDirfGlo(1, 146) + vtDirfAux(1, 146)
                oDrfDet.RTPA02 = vtDirfGlo(2, 146) + vtDirfAux(2, 146)
                oDrfDet.RTPA03 = vtDirfGlo(3, 146) + vtDirfAux(3, 146)
                oDrfDet.RTPA04 = vtDirfGlo(4, 146) + vtDirfAux(4, 146)
                oDrfDet.RTPA05 = vtDirfGlo(5, 146) + vtDirfAux(5, 146)
                oDrfDet.RTPA06 = vtDirfGlo(6, 146) + vtDirfAux(6, 146)
                oDrfDet.RTPA07 = vtDirfGlo(7, 146) + vtDirfAux(7, 146)
                oDrfDet.RTPA08 = vtDirfGlo(8, 146) + vtDirfAux(8, 146)
                oDrfDet.RTPA09 = vtDirfGlo(9, 146) + vtDirfAux(9, 146)
                oDrfDet.RTPA10 = vtDirfGlo(10, 146) + vtDirfAux(10, 146)
                oDrfDet.RTPA11 = vtDirfGlo(11, 146) + vtDirfAux(11, 146)
                oDrfDet.RTPA12 = vtDirfGlo(12, 146) + vtDirfAux(12, 146)
                oDrfDet.RTPA13 = vtDirfGlo(13, 146) + vtDirfAux(13, 146)
                oDrfDet.RTPA14 = vtDirfGlo(14, 146) + vtDirfAux(14, 146)
            ' Subgroup 7 sums column 149.
            Case 7
                oDrfDet.RTPA01 = vtDirfGlo(1, 149) + vtDirfAux(1, 149)
                oDrfDet.RTPA02 = vtDirfGlo(2, 149) + vtDirfAux(2, 149)
                oDrfDet.RTPA03 = vtDirfGlo(3, 149) + vtDirfAux(3, 149)
                oDrfDet.RTPA04 = vtDirfGlo(4, 149) + vtDirfAux(4, 149)
                oDrfDet.RTPA05 = vtDirfGlo(5, 149) + vtDirfAux(5, 149)
                oDrfDet.RTPA06 = vtDirfGlo(6, 149) + vtDirfAux(6, 149)
                oDrfDet.RTPA07 = vtDirfGlo(7, 149) + vtDirfAux(7, 149)
                oDrfDet.RTPA08 = vtDirfGlo(8, 149) + vtDirfAux(8, 149)
                oDrfDet.RTPA09 = vtDirfGlo(9, 149) + vtDirfAux(9, 149)
                oDrfDet.RTPA10 = vtDirfGlo(10, 149) + vtDirfAux(10, 149)
                oDrfDet.RTPA11 = vtDirfGlo(11, 149) + vtDirfAux(11, 149)
                oDrfDet.RTPA12 = vtDirfGlo(12, 149) + vtDirfAux(12, 149)
                oDrfDet.RTPA13 = vtDirfGlo(13, 149) + vtDirfAux(13, 149)
                oDrfDet.RTPA14 = vtDirfGlo(14, 149) + vtDirfAux(14, 149)
            ' Subgroup 8 sums column 152.
            Case 8
                oDrfDet.RTPA01 = vtDirfGlo(1, 152) + vtDirfAux(1, 152)
                oDrfDet.RTPA02 = vtDirfGlo(2, 152) + vtDirfAux(2, 152)
                oDrfDet.RTPA03 = vtDirfGlo(3, 152) + vtDirfAux(3, 152)
                oDrfDet.RTPA04 = vtDirfGlo(4, 152) + vtDirfAux(4, 152)
                oDrfDet.RTPA05 = vtDirfGlo(5, 152) + vtDirfAux(5, 152)
                oDrfDet.RTPA06 = vtDirfGlo(6, 152) + vtDirfAux(6, 152)
                oDrfDet.RTPA07 = vtDirfGlo(7, 152) + vtDirfAux(7, 152)
                oDrfDet.RTPA08 = vtDirfGlo(8, 152) + vtDirfAux(8, 152)
                oDrfDet.RTPA09 = vtDirfGlo(9, 152) + vtDirfAux(9, 152)
                oDrfDet.RTPA10 = vtDirfGlo(10, 152) + vtDirfAux(10, 152)
                oDrfDet.RTPA11 = vtDirfGlo(11, 152) + vtDirfAux(11, 152)
                oDrfDet.RTPA12 = vtDirfGlo(12, 152) + vtDirfAux(12, 152)
                oDrfDet.RTPA13 = vtDirfGlo(13, 152) + vtDirfAux(13, 152)
                oDrfDet.RTPA14 = vtDirfGlo(14, 152) + vtDirfAux(14, 152)
            ' Subgroup 9 sums column 155.
            Case 9
                oDrfDet.RTPA01 = vtDirfGlo(1, 155) + vtDirfAux(1, 155)
                oDrfDet.RTPA02 = vtDirfGlo(2, 155) + vtDirfAux(2, 155)
                oDrfDet.RTPA03 = vtDirfGlo(3, 155) + vtDirfAux(3, 155)
                oDrfDet.RTPA04 = vtDirfGlo(4, 155) + vtDirfAux(4, 155)
                oDrfDet.RTPA05 = vtDirfGlo(5, 155) + vtDirfAux(5, 155)
                oDrfDet.RTPA06 = vtDirfGlo(6, 155) + vtDirfAux(6, 155)
                oDrfDet.RTPA07 = vtDirfGlo(7, 155) + vtDirfAux(7, 155)
                oDrfDet.RTPA08 = vtDirfGlo(8, 155) + vtDirfAux(8, 155)
                oDrfDet.RTPA09 = vtDirfGlo(9, 155) + vtDirfAux(9, 155)
                oDrfDet.RTPA10 = vtDirfGlo(10, 155) + vtDirfAux(10, 155)
                oDrfDet.RTPA11 = vtDirfGlo(11, 155) + vtDirfAux(11, 155)
                oDrfDet.RTPA12 = vtDirfGlo(12, 155) + vtDirfAux(12, 155)
                oDrfDet.RTPA13 = vtDirfGlo(13, 155) + vtDirfAux(13, 155)
                oDrfDet.RTPA14 = vtDirfGlo(14, 155) + vtDirfAux(14, 155)
            ' Subgroup 10 sums column 158, the highest column read. Both tables must reach that
            ' column, as well as rows 1 to 14, for this case to run.
            Case 10
                oDrfDet.RTPA01 = vtDirfGlo(1, 158) + vtDirfAux(1, 158)
                oDrfDet.RTPA02 = vtDirfGlo(2, 158) + vtDirfAux(2, 158)
                oDrfDet.RTPA03 = vtDirfGlo(3, 158) + vtDirfAux(3, 158)
                oDrfDet.RTPA04 = vtDirfGlo(4, 158) + vtDirfAux(4, 158)
                oDrfDet.RTPA05 = vtDirfGlo(5, 158) + vtDirfAux(5, 158)
                oDrfDet.RTPA06 = vtDirfGlo(6, 158) + vtDirfAux(6, 158)
                oDrfDet.RTPA07 = vtDirfGlo(7, 158) + vtDirfAux(7, 158)
                oDrfDet.RTPA08 = vtDirfGlo(8, 158) + vtDirfAux(8, 158)
                oDrfDet.RTPA09 = vtDirfGlo(9, 158) + vtDirfAux(9, 158)
                oDrfDet.RTPA10 = vtDirfGlo(10, 158) + vtDirfAux(10, 158)
                oDrfDet.RTPA11 = vtDirfGlo(11, 158) + vtDirfAux(11, 158)
                oDrfDet.RTPA12 = vtDirfGlo(12, 158) + vtDirfAux(12, 158)
                oDrfDet.RTPA13 = vtDirfGlo(13, 158) + vtDirfAux(13, 158)
                oDrfDet.RTPA14 = vtDirfGlo(14, 158) + vtDirfAux(14, 158)
            ' Any subgroup outside 1 to 10 leaves every RTPA field of the record as it was.
            Case Else
        End Select
    End Sub


    ''' <summary>
    ''' The two options exclude each other. When this box is ticked while chkProcUnif is already
    ''' ticked, the box the user just clicked is cleared and chkProcUnif stays as it was.
    ''' </summary>
    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        ' And evaluates both sides, which has no effect here because reading Value has no side
        ' effects in this code.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked And chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            ' Both handlers pass the same message number 561, the critical icon and the title
            ' "Crítica". The user sees one message for the conflict whichever box was clicked. At
            ' the time of this call both boxes are still ticked, because the reset comes after it.
            CR77Lib.oErr.CR_Msg(561, vbCritical, "Crítica")
            ' If setting Value raises Click again, the re-entered handler finds this box unticked
            ' and returns at once, so the reset cannot loop.
            chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

    ''' <summary>
    ''' This is the mirror of chkGlobal_Click. Ticking this box while chkGlobal is ticked shows the
    ''' same message and clears this box only, so at most one of the two stays ticked.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        ' Only a click that leaves this box ticked can conflict. Unticking it, or clicking it
        ' while chkGlobal is clear, falls through with no message and no change to either box.
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked And chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            ' This is the same message call as in chkGlobal_Click. The conflict is reported before
            ' this box is cleared, and chkGlobal is not touched here either way.
            CR77Lib.oErr.CR_Msg(561, vbCritical, "Crítica")
            ' After the reset, the condition above is false, so a Click raised by this assignment
            ' does nothing further.
            chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

End Class
