Partial Friend Class f76Dirf2018RRA
    Inherits VBLibrary.VB6Form

#Region "Declarações"
#End Region

#Region "Funções e Subs Privados"
    ''' <summary>
    ''' Copies the fourteen RTPA values of the detail record into the subgroup's column of
    ''' vtDirfAux. It replaces what the column held rather than adding to it. All other columns are
    ''' left untouched, including the two between each subgroup's column, such as 134 and 135 next
    ''' to subgroup 1.
    ''' </summary>
    Private Sub sMoveDepPaPLRAux()

        ' The column is 133 + 3 * (iIdSubGrupo - 1); for example, subgroup 4 gives 133 + 9 = 142.
        ' Every case here must follow this formula and the row order used by sMoveDepPaPLRDef.
        ' Otherwise the sum written back pairs values taken from different columns.
        Select Case Me.iIdSubGrupo
            ' Subgroup 1 is the base of the formula: 133 + 3 * 0 = 133. The formula would give 130
            ' for subgroup 0, but no case selects it, so 133 is the lowest column this method ever
            ' writes.
            Case 1
                ' Row numbers follow field numbers one to one, from RTPA01 into row 1 through
                ' RTPA14 into row 14, so no value moves to a different row. For example, with
                ' RTPA01 = 250, vtDirfAux(1, 133) becomes 250 whatever it held before.
                Me.vtDirfAux(1, 133) = Me.oDrfDet.RTPA01
                ' The assignments run top to bottom. If one of them throws, the rows already
                ' assigned hold the record's new values and the later rows keep their old ones, so
                ' the column is not updated as one unit.
                Me.vtDirfAux(2, 133) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 133) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 133) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 133) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 133) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 133) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 133) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 133) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 133) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 133) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 133) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 133) = Me.oDrfDet.RTPA13
                ' Row 14 is the highest row index either method uses, so each array needs a
                ' first-dimension bound of at least 14. A row 0 or any row above 14 is never
                ' written here.
                Me.vtDirfAux(14, 133) = Me.oDrfDet.RTPA14
            ' Subgroup 2 uses 133 + 3 * 1 = 136. Switching from subgroup 1 to 2 does not clear
            ' column 133. That column keeps subgroup 1's last copy until this method runs again
            ' with subgroup 1.
            Case 2
                ' For a subgroup from 1 to 10 only one case runs, so a call writes fourteen cells,
                ' all of them in one column.
                Me.vtDirfAux(1, 136) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 136) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 136) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 136) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 136) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 136) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 136) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 136) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 136) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 136) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 136) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 136) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 136) = Me.oDrfDet.RTPA13
                Me.vtDirfAux(14, 136) = Me.oDrfDet.RTPA14
            ' Subgroup 3 uses 133 + 3 * 2 = 139, the column read by the example in the summary of
            ' sMoveDepPaPLRDef. Copying RTPA03 = 300 here is what puts 300 into vtDirfAux(3, 139)
            ' for that sum.
            Case 3
                Me.vtDirfAux(1, 139) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 139) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 139) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 139) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 139) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 139) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 139) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 139) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 139) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 139) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 139) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 139) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 139) = Me.oDrfDet.RTPA13
                Me.vtDirfAux(14, 139) = Me.oDrfDet.RTPA14
            ' Nothing in this method reads vtDirfGlo, which enters only in sMoveDepPaPLRDef.
            ' Running this method on its own therefore changes neither the record nor the global
            ' values.
            Case 4
                Me.vtDirfAux(1, 142) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 142) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 142) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 142) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 142) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 142) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 142) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 142) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 142) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 142) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 142) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 142) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 142) = Me.oDrfDet.RTPA13
                Me.vtDirfAux(14, 142) = Me.oDrfDet.RTPA14
            ' Subgroup 5 uses 133 + 3 * 4 = 145. Columns are three apart, so 145 never coincides
            ' with subgroup 4's 142 or subgroup 6's 148.
            Case 5
                Me.vtDirfAux(1, 145) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 145) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 145) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 145) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 145) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 145) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 145) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 145) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 145) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 145) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 145) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 145) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 145) = Me.oDrfDet.RTPA13
                Me.vtDirfAux(14, 145) = Me.oDrfDet.RTPA14
            ' Subgroup 6 uses 133 + 3 * 5 = 148.
            Case 6
                Me.vtDirfAux(1, 148) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 148) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 148) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 148) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 148) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 148) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 148) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 148) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 148) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 148) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 148) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 148) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 148) = Me.oDrfDet.RTPA13
                Me.vtDirfAux(14, 148) = Me.oDrfDet.RTPA14
            ' Subgroup 7 uses 133 + 3 * 6 = 151.
            Case 7
                Me.vtDirfAux(1, 151) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 151) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 151) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 151) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 151) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 151) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 151) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 151) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 151) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 151) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 151) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 151) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 151) = Me.oDrfDet.RTPA13
                Me.vtDirfAux(14, 151) = Me.oDrfDet.RTPA14
            ' Subgroup 8 uses 133 + 3 * 7 = 154.
            Case 8
                Me.vtDirfAux(1, 154) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 154) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 154) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 154) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 154) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 154) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 154) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 154) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 154) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 154) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 154) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 154) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 154) = Me.oDrfDet.RTPA13
                Me.vtDirfAux(14, 154) = Me.oDrfDet.RTPA14
            ' Subgroup 9 uses 133 + 3 * 8 = 157, the last column below subgroup 10's.
            Case 9
                Me.vtDirfAux(1, 157) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 157) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 157) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 157) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 157) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 157) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 157) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 157) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 157) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 157) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 157) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 157) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 157) = Me.oDrfDet.RTPA13
                Me.vtDirfAux(14, 157) = Me.oDrfDet.RTPA14
            ' Subgroup 10 uses the highest column in either array, which is why both need a
            ' second-dimension bound of at least 160.
            Case 10
                ' Subgroup 10 uses 133 + 3 * 9 = 160. The same formula would give 163 for subgroup
                ' 11, but no case writes that column.
                Me.vtDirfAux(1, 160) = Me.oDrfDet.RTPA01
                Me.vtDirfAux(2, 160) = Me.oDrfDet.RTPA02
                Me.vtDirfAux(3, 160) = Me.oDrfDet.RTPA03
                Me.vtDirfAux(4, 160) = Me.oDrfDet.RTPA04
                Me.vtDirfAux(5, 160) = Me.oDrfDet.RTPA05
                Me.vtDirfAux(6, 160) = Me.oDrfDet.RTPA06
                Me.vtDirfAux(7, 160) = Me.oDrfDet.RTPA07
                Me.vtDirfAux(8, 160) = Me.oDrfDet.RTPA08
                Me.vtDirfAux(9, 160) = Me.oDrfDet.RTPA09
                Me.vtDirfAux(10, 160) = Me.oDrfDet.RTPA10
                Me.vtDirfAux(11, 160) = Me.oDrfDet.RTPA11
                Me.vtDirfAux(12, 160) = Me.oDrfDet.RTPA12
                Me.vtDirfAux(13, 160) = Me.oDrfDet.RTPA13
                ' Row 14 is the last write of this case, and once it runs, the whole of column 160
                ' holds the record's fourteen values.
                Me.vtDirfAux(14, 160) = Me.oDrfDet.RTPA14
            ' A subgroup outside 1 to 10 falls through without an exception, and vtDirfAux keeps
            ' its earlier contents.
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Sets each RTPA field of the detail record to vtDirfGlo plus vtDirfAux for the same row and
    ''' subgroup column, overwriting what the field held. For example, with subgroup 3, vtDirfGlo(3,
    ''' 139) = 1200.5 and vtDirfAux(3, 139) = 300, RTPA03 becomes 1500.5.
    ''' </summary>
    Private Sub sMoveDepPaPLRDef()

        ' Def reads the record's values only through vtDirfAux, so the result reflects the record
        ' as it was when sMoveDepPaPLRAux last ran for this subgroup. Running this first, or after
        ' changing iIdSubGrupo, adds whatever that column happened to hold instead. Because each
        ' call recomputes from the two arrays rather than from the record, calling it twice in a
        ' row writes the same values both times.
        Select Case Me.iIdSubGrupo
            ' Subgroup 1 reads column 133 of both arrays, the column that Case 1 of
            ' sMoveDepPaPLRAux fills. Every statement indexes the two arrays with the same row and
            ' the same column. vtDirfGlo is read here but never written by either method, so its
            ' cells stay the same across any number of calls.
            Case 1
                ' Each field gets a plain sum of the two cells, with no rounding or limit applied
                ' in between. When vtDirfGlo(1, 133) is 0, RTPA01 comes back as exactly the value
                ' sMoveDepPaPLRAux copied from it, so 480 stays 480.
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 133) + Me.vtDirfAux(1, 133)
                ' Each statement reads only two array cells and writes only its own field. No
                ' statement here writes either array, so the fourteen lines give the same result
                ' in any order.
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 133) + Me.vtDirfAux(2, 133)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 133) + Me.vtDirfAux(3, 133)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 133) + Me.vtDirfAux(4, 133)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 133) + Me.vtDirfAux(5, 133)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 133) + Me.vtDirfAux(6, 133)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 133) + Me.vtDirfAux(7, 133)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 133) + Me.vtDirfAux(8, 133)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 133) + Me.vtDirfAux(9, 133)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 133) + Me.vtDirfAux(10, 133)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 133) + Me.vtDirfAux(11, 133)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 133) + Me.vtDirfAux(12, 133)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 133) + Me.vtDirfAux(13, 133)
                ' The assignments run top to bottom. If one throws, the fields already assigned
                ' hold their new sums and the later ones keep their earlier values.
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 133) + Me.vtDirfAux(14, 133)
            ' Subgroup 2 reads column 136 of both arrays, the column filled by Case 2 of
            ' sMoveDepPaPLRAux.
            Case 2
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 136) + Me.vtDirfAux(1, 136)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 136) + Me.vtDirfAux(2, 136)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 136) + Me.vtDirfAux(3, 136)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 136) + Me.vtDirfAux(4, 136)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 136) + Me.vtDirfAux(5, 136)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 136) + Me.vtDirfAux(6, 136)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 136) + Me.vtDirfAux(7, 136)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 136) + Me.vtDirfAux(8, 136)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 136) + Me.vtDirfAux(9, 136)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 136) + Me.vtDirfAux(10, 136)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 136) + Me.vtDirfAux(11, 136)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 136) + Me.vtDirfAux(12, 136)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 136) + Me.vtDirfAux(13, 136)
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 136) + Me.vtDirfAux(14, 136)
            ' Subgroup 3 reads column 139, the case the summary example runs through.
            Case 3
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 139) + Me.vtDirfAux(1, 139)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 139) + Me.vtDirfAux(2, 139)
                ' Repeating the pair of calls adds the global value again. After the example gives
                ' RTPA03 = 1500.5, calling sMoveDepPaPLRAux copies 1500.5 into vtDirfAux(3, 139),
                ' and a second call here then writes 1200.5 + 1500.5 = 2701.
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 139) + Me.vtDirfAux(3, 139)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 139) + Me.vtDirfAux(4, 139)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 139) + Me.vtDirfAux(5, 139)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 139) + Me.vtDirfAux(6, 139)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 139) + Me.vtDirfAux(7, 139)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 139) + Me.vtDirfAux(8, 139)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 139) + Me.vtDirfAux(9, 139)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 139) + Me.vtDirfAux(10, 139)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 139) + Me.vtDirfAux(11, 139)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 139) + Me.vtDirfAux(12, 139)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 139) + Me.vtDirfAux(13, 139)
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 139) + Me.vtDirfAux(14, 139)
            ' Subgroup 4 reads column 142 of both arrays.
            Case 4
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 142) + Me.vtDirfAux(1, 142)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 142) + Me.vtDirfAux(2, 142)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 142) + Me.vtDirfAux(3, 142)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 142) + Me.vtDirfAux(4, 142)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 142) + Me.vtDirfAux(5, 142)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 142) + Me.vtDirfAux(6, 142)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 142) + Me.vtDirfAux(7, 142)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 142) + Me.vtDirfAux(8, 142)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 142) + Me.vtDirfAux(9, 142)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 142) + Me.vtDirfAux(10, 142)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 142) + Me.vtDirfAux(11, 142)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 142) + Me.vtDirfAux(12, 142)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 142) + Me.vtDirfAux(13, 142)
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 142) + Me.vtDirfAux(14, 142)
            ' Subgroup 5 reads column 145 of both arrays.
            Case 5
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 145) + Me.vtDirfAux(1, 145)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 145) + Me.vtDirfAux(2, 145)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 145) + Me.vtDirfAux(3, 145)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 145) + Me.vtDirfAux(4, 145)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 145) + Me.vtDirfAux(5, 145)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 145) + Me.vtDirfAux(6, 145)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 145) + Me.vtDirfAux(7, 145)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 145) + Me.vtDirfAux(8, 145)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 145) + Me.vtDirfAux(9, 145)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 145) + Me.vtDirfAux(10, 145)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 145) + Me.vtDirfAux(11, 145)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 145) + Me.vtDirfAux(12, 145)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 145) + Me.vtDirfAux(13, 145)
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 145) + Me.vtDirfAux(14, 145)
            ' Subgroup 6 reads column 148 of both arrays.
            Case 6
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 148) + Me.vtDirfAux(1, 148)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 148) + Me.vtDirfAux(2, 148)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 148) + Me.vtDirfAux(3, 148)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 148) + Me.vtDirfAux(4, 148)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 148) + Me.vtDirfAux(5, 148)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 148) + Me.vtDirfAux(6, 148)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 148) + Me.vtDirfAux(7, 148)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 148) + Me.vtDirfAux(8, 148)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 148) + Me.vtDirfAux(9, 148)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 148) + Me.vtDirfAux(10, 148)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 148) + Me.vtDirfAux(11, 148)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 148) + Me.vtDirfAux(12, 148)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 148) + Me.vtDirfAux(13, 148)
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 148) + Me.vtDirfAux(14, 148)
            ' Subgroup 7 reads column 151 of both arrays.
            Case 7
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 151) + Me.vtDirfAux(1, 151)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 151) + Me.vtDirfAux(2, 151)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 151) + Me.vtDirfAux(3, 151)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 151) + Me.vtDirfAux(4, 151)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 151) + Me.vtDirfAux(5, 151)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 151) + Me.vtDirfAux(6, 151)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 151) + Me.vtDirfAux(7, 151)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 151) + Me.vtDirfAux(8, 151)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 151) + Me.vtDirfAux(9, 151)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 151) + Me.vtDirfAux(10, 151)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 151) + Me.vtDirfAux(11, 151)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 151) + Me.vtDirfAux(12, 151)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 151) + Me.vtDirfAux(13, 151)
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 151) + Me.vtDirfAux(14, 151)
            ' Subgroup 8 reads column 154 of both arrays.
            Case 8
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 154) + Me.vtDirfAux(1, 154)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 154) + Me.vtDirfAux(2, 154)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 154) + Me.vtDirfAux(3, 154)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 154) + Me.vtDirfAux(4, 154)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 154) + Me.vtDirfAux(5, 154)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 154) + Me.vtDirfAux(6, 154)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 154) + Me.vtDirfAux(7, 154)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 154) + Me.vtDirfAux(8, 154)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 154) + Me.vtDirfAux(9, 154)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 154) + Me.vtDirfAux(10, 154)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 154) + Me.vtDirfAux(11, 154)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 154) + Me.vtDirfAux(12, 154)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 154) + Me.vtDirfAux(13, 154)
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 154) + Me.vtDirfAux(14, 154)
            ' Subgroup 9 reads column 157 of both arrays.
            Case 9
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 157) + Me.vtDirfAux(1, 157)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 157) + Me.vtDirfAux(2, 157)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 157) + Me.vtDirfAux(3, 157)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 157) + Me.vtDirfAux(4, 157)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 157) + Me.vtDirfAux(5, 157)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 157) + Me.vtDirfAux(6, 157)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 157) + Me.vtDirfAux(7, 157)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 157) + Me.vtDirfAux(8, 157)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 157) + Me.vtDirfAux(9, 157)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 157) + Me.vtDirfAux(10, 157)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 157) + Me.vtDirfAux(11, 157)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 157) + Me.vtDirfAux(12, 157)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 157) + Me.vtDirfAux(13, 157)
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 157) + Me.vtDirfAux(14, 157)
            ' Subgroup 10 reads column 160, the highest column either method indexes.
            Case 10
                Me.oDrfDet.RTPA01 = Me.vtDirfGlo(1, 160) + Me.vtDirfAux(1, 160)
                Me.oDrfDet.RTPA02 = Me.vtDirfGlo(2, 160) + Me.vtDirfAux(2, 160)
                Me.oDrfDet.RTPA03 = Me.vtDirfGlo(3, 160) + Me.vtDirfAux(3, 160)
                Me.oDrfDet.RTPA04 = Me.vtDirfGlo(4, 160) + Me.vtDirfAux(4, 160)
                Me.oDrfDet.RTPA05 = Me.vtDirfGlo(5, 160) + Me.vtDirfAux(5, 160)
                Me.oDrfDet.RTPA06 = Me.vtDirfGlo(6, 160) + Me.vtDirfAux(6, 160)
                Me.oDrfDet.RTPA07 = Me.vtDirfGlo(7, 160) + Me.vtDirfAux(7, 160)
                Me.oDrfDet.RTPA08 = Me.vtDirfGlo(8, 160) + Me.vtDirfAux(8, 160)
                Me.oDrfDet.RTPA09 = Me.vtDirfGlo(9, 160) + Me.vtDirfAux(9, 160)
                Me.oDrfDet.RTPA10 = Me.vtDirfGlo(10, 160) + Me.vtDirfAux(10, 160)
                Me.oDrfDet.RTPA11 = Me.vtDirfGlo(11, 160) + Me.vtDirfAux(11, 160)
                Me.oDrfDet.RTPA12 = Me.vtDirfGlo(12, 160) + Me.vtDirfAux(12, 160)
                Me.oDrfDet.RTPA13 = Me.vtDirfGlo(13, 160) + Me.vtDirfAux(13, 160)
                ' RTPA14 is the last assignment, and once it runs, all fourteen fields of the
                ' record hold subgroup 10's sums.
                Me.oDrfDet.RTPA14 = Me.vtDirfGlo(14, 160) + Me.vtDirfAux(14, 160)
            ' A subgroup outside 1 to 10 leaves every RTPA field of the record as it was.
            Case Else
        End Select
    End Sub
#End Region
End Class
