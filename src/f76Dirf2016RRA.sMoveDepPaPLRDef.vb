Partial Friend Class f76Dirf2016RRA
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Writes one Double per row into RTPA01..RTPA14 of oDrfDet, taking rows 1 to 14 of a single
    ''' column from both arrays and adding them. Each call overwrites all fourteen fields; it does
    ''' not add to what is already there. If iIdSubGrupo is not in 1..10, no Case matches and
    ''' oDrfDet is left as it was, with no error.
    ''' </summary>
    Private Sub sMoveDepPaPLRDef()

        ' The column follows 130 + 3 * iIdSubGrupo, so subgroup 1 reads column 133 and subgroup 10
        ' reads column 160. The columns in between (134, 135, and so on) are not read here. A new
        ' subgroup needs its own Case at the next step of three, or it will be silently ignored.
        Select Case iIdSubGrupo
            ' Subgroup 1 is the lowest value handled. A zero or negative iIdSubGrupo falls through
            ' the Select without touching oDrfDet, so oDrfDet keeps whatever values it held from
            ' any earlier call or setup.
            Case 1
                ' The With block evaluates oDrfDet once and applies every .RTPAnn assignment to
                ' that same object. Each sum is computed when its line runs, so later changes to
                ' either array do not reach oDrfDet until this method is called again.
                With oDrfDet
                    ' Row n goes to field RTPAnn, so row index 0 is never read. Because each field
                    ' is a plain sum of two Doubles, with no rounding, one field could be 100.10 +
                    ' 50.05 = 150.15.
                    .RTPA01 = vtDirfGlo(1, 133) + vtDirfAux(1, 133)
                    ' Each assignment finishes before the next one starts. If a read of either
                    ' array fails partway, for example on an index beyond its bounds, the fields
                    ' already written hold new sums and the later fields keep their old values.
                    .RTPA02 = vtDirfGlo(2, 133) + vtDirfAux(2, 133)
                    .RTPA03 = vtDirfGlo(3, 133) + vtDirfAux(3, 133)
                    .RTPA04 = vtDirfGlo(4, 133) + vtDirfAux(4, 133)
                    .RTPA05 = vtDirfGlo(5, 133) + vtDirfAux(5, 133)
                    .RTPA06 = vtDirfGlo(6, 133) + vtDirfAux(6, 133)
                    .RTPA07 = vtDirfGlo(7, 133) + vtDirfAux(7, 133)
                    .RTPA08 = vtDirfGlo(8, 133) + vtDirfAux(8, 133)
                    .RTPA09 = vtDirfGlo(9, 133) + vtDirfAux(9, 133)
                    .RTPA10 = vtDirfGlo(10, 133) + vtDirfAux(10, 133)
                    .RTPA11 = vtDirfGlo(11, 133) + vtDirfAux(11, 133)
                    .RTPA12 = vtDirfGlo(12, 133) + vtDirfAux(12, 133)
                    ' Rows 13 and 14 are copied the same way as rows 1 to 12, so all fourteen
                    ' fields are always written together for the chosen subgroup.
                    .RTPA13 = vtDirfGlo(13, 133) + vtDirfAux(13, 133)
                    .RTPA14 = vtDirfGlo(14, 133) + vtDirfAux(14, 133)
                End With
            ' Same pattern as subgroup 1, shifted by three columns. Every Case below must keep the
            ' same 14 rows and the same field order, or the values land in the wrong fields.
            Case 2
                ' Subgroup 2 reads column 130 + 3 * 2 = 136. With vtDirfGlo(5, 136) = 20 and
                ' vtDirfAux(5, 136) = 5, RTPA05 becomes 25, and the values in column 133 play no
                ' part.
                With oDrfDet
                    ' Both arrays are read at the same (row, column) cell, so they must share one
                    ' row and column layout. A value placed in one array at a different column
                    ' than its partner in the other array is never summed with it.
                    .RTPA01 = vtDirfGlo(1, 136) + vtDirfAux(1, 136)
                    .RTPA02 = vtDirfGlo(2, 136) + vtDirfAux(2, 136)
                    .RTPA03 = vtDirfGlo(3, 136) + vtDirfAux(3, 136)
                    .RTPA04 = vtDirfGlo(4, 136) + vtDirfAux(4, 136)
                    .RTPA05 = vtDirfGlo(5, 136) + vtDirfAux(5, 136)
                    .RTPA06 = vtDirfGlo(6, 136) + vtDirfAux(6, 136)
                    .RTPA07 = vtDirfGlo(7, 136) + vtDirfAux(7, 136)
                    .RTPA08 = vtDirfGlo(8, 136) + vtDirfAux(8, 136)
                    .RTPA09 = vtDirfGlo(9, 136) + vtDirfAux(9, 136)
                    .RTPA10 = vtDirfGlo(10, 136) + vtDirfAux(10, 136)
                    .RTPA11 = vtDirfGlo(11, 136) + vtDirfAux(11, 136)
                    .RTPA12 = vtDirfGlo(12, 136) + vtDirfAux(12, 136)
                    .RTPA13 = vtDirfGlo(13, 136) + vtDirfAux(13, 136)
                    .RTPA14 = vtDirfGlo(14, 136) + vtDirfAux(14, 136)
                End With
            ' Subgroup 3 reads column 139. Column 136 (subgroup 2) and column 142 (subgroup 4) sit
            ' on either side of it and are never read in the same call.
            Case 3
                ' Only one Case runs per call, so a single call fills oDrfDet from exactly one
                ' column. Combining fields from several subgroups would have to happen in the
                ' caller.
                With oDrfDet
                    .RTPA01 = vtDirfGlo(1, 139) + vtDirfAux(1, 139)
                    .RTPA02 = vtDirfGlo(2, 139) + vtDirfAux(2, 139)
                    .RTPA03 = vtDirfGlo(3, 139) + vtDirfAux(3, 139)
                    .RTPA04 = vtDirfGlo(4, 139) + vtDirfAux(4, 139)
                    .RTPA05 = vtDirfGlo(5, 139) + vtDirfAux(5, 139)
                    .RTPA06 = vtDirfGlo(6, 139) + vtDirfAux(6, 139)
                    .RTPA07 = vtDirfGlo(7, 139) + vtDirfAux(7, 139)
                    .RTPA08 = vtDirfGlo(8, 139) + vtDirfAux(8, 139)
                    .RTPA09 = vtDirfGlo(9, 139) + vtDirfAux(9, 139)
                    .RTPA10 = vtDirfGlo(10, 139) + vtDirfAux(10, 139)
                    .RTPA11 = vtDirfGlo(11, 139) + vtDirfAux(11, 139)
                    .RTPA12 = vtDirfGlo(12, 139) + vtDirfAux(12, 139)
                    .RTPA13 = vtDirfGlo(13, 139) + vtDirfAux(13, 139)
                    .RTPA14 = vtDirfGlo(14, 139) + vtDirfAux(14, 139)
                End With
            ' Subgroup 4 maps to 130 + 12 = 142. If the arrays held only zeros in column 142, all
            ' fourteen fields would become 0, even if column 133 held data.
            Case 4
                With oDrfDet
                    ' The arrays are read but never written here, so vtDirfGlo and vtDirfAux keep
                    ' their contents. The method can therefore be called again with another
                    ' iIdSubGrupo to reload oDrfDet from a different column.
                    .RTPA01 = vtDirfGlo(1, 142) + vtDirfAux(1, 142)
                    .RTPA02 = vtDirfGlo(2, 142) + vtDirfAux(2, 142)
                    .RTPA03 = vtDirfGlo(3, 142) + vtDirfAux(3, 142)
                    .RTPA04 = vtDirfGlo(4, 142) + vtDirfAux(4, 142)
                    .RTPA05 = vtDirfGlo(5, 142) + vtDirfAux(5, 142)
                    .RTPA06 = vtDirfGlo(6, 142) + vtDirfAux(6, 142)
                    .RTPA07 = vtDirfGlo(7, 142) + vtDirfAux(7, 142)
                    .RTPA08 = vtDirfGlo(8, 142) + vtDirfAux(8, 142)
                    .RTPA09 = vtDirfGlo(9, 142) + vtDirfAux(9, 142)
                    .RTPA10 = vtDirfGlo(10, 142) + vtDirfAux(10, 142)
                    .RTPA11 = vtDirfGlo(11, 142) + vtDirfAux(11, 142)
                    .RTPA12 = vtDirfGlo(12, 142) + vtDirfAux(12, 142)
                    .RTPA13 = vtDirfGlo(13, 142) + vtDirfAux(13, 142)
                    .RTPA14 = vtDirfGlo(14, 142) + vtDirfAux(14, 142)
                End With
            ' Subgroup 5 reads column 145 (130 + 15), the fifth of the ten columns this method
            ' reads.
            Case 5
                With oDrfDet
                    ' Rows 1 to 14 of column 145 must already be filled in both arrays before the
                    ' call. A cell that was never set contributes whatever value the array holds
                    ' there by default.
                    .RTPA01 = vtDirfGlo(1, 145) + vtDirfAux(1, 145)
                    .RTPA02 = vtDirfGlo(2, 145) + vtDirfAux(2, 145)
                    .RTPA03 = vtDirfGlo(3, 145) + vtDirfAux(3, 145)
                    .RTPA04 = vtDirfGlo(4, 145) + vtDirfAux(4, 145)
                    .RTPA05 = vtDirfGlo(5, 145) + vtDirfAux(5, 145)
                    .RTPA06 = vtDirfGlo(6, 145) + vtDirfAux(6, 145)
                    .RTPA07 = vtDirfGlo(7, 145) + vtDirfAux(7, 145)
                    .RTPA08 = vtDirfGlo(8, 145) + vtDirfAux(8, 145)
                    .RTPA09 = vtDirfGlo(9, 145) + vtDirfAux(9, 145)
                    .RTPA10 = vtDirfGlo(10, 145) + vtDirfAux(10, 145)
                    .RTPA11 = vtDirfGlo(11, 145) + vtDirfAux(11, 145)
                    .RTPA12 = vtDirfGlo(12, 145) + vtDirfAux(12, 145)
                    .RTPA13 = vtDirfGlo(13, 145) + vtDirfAux(13, 145)
                    .RTPA14 = vtDirfGlo(14, 145) + vtDirfAux(14, 145)
                End With
            ' Subgroup 6 reads column 148. For example, vtDirfGlo(14, 148) = 7.5 and vtDirfAux(14,
            ' 148) = 2.5 give RTPA14 = 10.
            Case 6
                With oDrfDet
                    .RTPA01 = vtDirfGlo(1, 148) + vtDirfAux(1, 148)
                    .RTPA02 = vtDirfGlo(2, 148) + vtDirfAux(2, 148)
                    .RTPA03 = vtDirfGlo(3, 148) + vtDirfAux(3, 148)
                    .RTPA04 = vtDirfGlo(4, 148) + vtDirfAux(4, 148)
                    .RTPA05 = vtDirfGlo(5, 148) + vtDirfAux(5, 148)
                    .RTPA06 = vtDirfGlo(6, 148) + vtDirfAux(6, 148)
                    .RTPA07 = vtDirfGlo(7, 148) + vtDirfAux(7, 148)
                    .RTPA08 = vtDirfGlo(8, 148) + vtDirfAux(8, 148)
                    .RTPA09 = vtDirfGlo(9, 148) + vtDirfAux(9, 148)
                    .RTPA10 = vtDirfGlo(10, 148) + vtDirfAux(10, 148)
                    .RTPA11 = vtDirfGlo(11, 148) + vtDirfAux(11, 148)
                    .RTPA12 = vtDirfGlo(12, 148) + vtDirfAux(12, 148)
                    .RTPA13 = vtDirfGlo(13, 148) + vtDirfAux(13, 148)
                    ' RTPA14 is the last field written in each Case. Once this line completes, all
                    ' fourteen fields of oDrfDet reflect column 148 only.
                    .RTPA14 = vtDirfGlo(14, 148) + vtDirfAux(14, 148)
                End With
            ' Subgroup 7 reads column 130 + 21 = 151.
            Case 7
                With oDrfDet
                    .RTPA01 = vtDirfGlo(1, 151) + vtDirfAux(1, 151)
                    .RTPA02 = vtDirfGlo(2, 151) + vtDirfAux(2, 151)
                    .RTPA03 = vtDirfGlo(3, 151) + vtDirfAux(3, 151)
                    .RTPA04 = vtDirfGlo(4, 151) + vtDirfAux(4, 151)
                    .RTPA05 = vtDirfGlo(5, 151) + vtDirfAux(5, 151)
                    .RTPA06 = vtDirfGlo(6, 151) + vtDirfAux(6, 151)
                    .RTPA07 = vtDirfGlo(7, 151) + vtDirfAux(7, 151)
                    .RTPA08 = vtDirfGlo(8, 151) + vtDirfAux(8, 151)
                    .RTPA09 = vtDirfGlo(9, 151) + vtDirfAux(9, 151)
                    .RTPA10 = vtDirfGlo(10, 151) + vtDirfAux(10, 151)
                    .RTPA11 = vtDirfGlo(11, 151) + vtDirfAux(11, 151)
                    .RTPA12 = vtDirfGlo(12, 151) + vtDirfAux(12, 151)
                    .RTPA13 = vtDirfGlo(13, 151) + vtDirfAux(13, 151)
                    .RTPA14 = vtDirfGlo(14, 151) + vtDirfAux(14, 151)
                End With
            ' Subgroup 8 reads column 154 (130 + 24). The subgroup number itself is not stored in
            ' oDrfDet here, so the fields alone do not show which column they came from.
            Case 8
                With oDrfDet
                    .RTPA01 = vtDirfGlo(1, 154) + vtDirfAux(1, 154)
                    .RTPA02 = vtDirfGlo(2, 154) + vtDirfAux(2, 154)
                    .RTPA03 = vtDirfGlo(3, 154) + vtDirfAux(3, 154)
                    .RTPA04 = vtDirfGlo(4, 154) + vtDirfAux(4, 154)
                    .RTPA05 = vtDirfGlo(5, 154) + vtDirfAux(5, 154)
                    .RTPA06 = vtDirfGlo(6, 154) + vtDirfAux(6, 154)
                    .RTPA07 = vtDirfGlo(7, 154) + vtDirfAux(7, 154)
                    .RTPA08 = vtDirfGlo(8, 154) + vtDirfAux(8, 154)
                    .RTPA09 = vtDirfGlo(9, 154) + vtDirfAux(9, 154)
                    .RTPA10 = vtDirfGlo(10, 154) + vtDirfAux(10, 154)
                    .RTPA11 = vtDirfGlo(11, 154) + vtDirfAux(11, 154)
                    .RTPA12 = vtDirfGlo(12, 154) + vtDirfAux(12, 154)
                    .RTPA13 = vtDirfGlo(13, 154) + vtDirfAux(13, 154)
                    .RTPA14 = vtDirfGlo(14, 154) + vtDirfAux(14, 154)
                End With
            ' Subgroup 9 reads column 157 (130 + 27), one step of three below the column used by
            ' subgroup 10.
            Case 9
                With oDrfDet
                    .RTPA01 = vtDirfGlo(1, 157) + vtDirfAux(1, 157)
                    .RTPA02 = vtDirfGlo(2, 157) + vtDirfAux(2, 157)
                    .RTPA03 = vtDirfGlo(3, 157) + vtDirfAux(3, 157)
                    .RTPA04 = vtDirfGlo(4, 157) + vtDirfAux(4, 157)
                    .RTPA05 = vtDirfGlo(5, 157) + vtDirfAux(5, 157)
                    .RTPA06 = vtDirfGlo(6, 157) + vtDirfAux(6, 157)
                    .RTPA07 = vtDirfGlo(7, 157) + vtDirfAux(7, 157)
                    .RTPA08 = vtDirfGlo(8, 157) + vtDirfAux(8, 157)
                    .RTPA09 = vtDirfGlo(9, 157) + vtDirfAux(9, 157)
                    .RTPA10 = vtDirfGlo(10, 157) + vtDirfAux(10, 157)
                    .RTPA11 = vtDirfGlo(11, 157) + vtDirfAux(11, 157)
                    .RTPA12 = vtDirfGlo(12, 157) + vtDirfAux(12, 157)
                    .RTPA13 = vtDirfGlo(13, 157) + vtDirfAux(13, 157)
                    .RTPA14 = vtDirfGlo(14, 157) + vtDirfAux(14, 157)
                End With
            ' Column 160 is the highest column read. Any resizing of the arrays must keep this
            ' cell in range.
            Case 10
                ' As in every Case, oDrfDet must refer to an object before the call, since every
                ' member assignment in the block goes through it.
                With oDrfDet
                    .RTPA01 = vtDirfGlo(1, 160) + vtDirfAux(1, 160)
                    .RTPA02 = vtDirfGlo(2, 160) + vtDirfAux(2, 160)
                    .RTPA03 = vtDirfGlo(3, 160) + vtDirfAux(3, 160)
                    .RTPA04 = vtDirfGlo(4, 160) + vtDirfAux(4, 160)
                    .RTPA05 = vtDirfGlo(5, 160) + vtDirfAux(5, 160)
                    .RTPA06 = vtDirfGlo(6, 160) + vtDirfAux(6, 160)
                    .RTPA07 = vtDirfGlo(7, 160) + vtDirfAux(7, 160)
                    .RTPA08 = vtDirfGlo(8, 160) + vtDirfAux(8, 160)
                    .RTPA09 = vtDirfGlo(9, 160) + vtDirfAux(9, 160)
                    .RTPA10 = vtDirfGlo(10, 160) + vtDirfAux(10, 160)
                    .RTPA11 = vtDirfGlo(11, 160) + vtDirfAux(11, 160)
                    .RTPA12 = vtDirfGlo(12, 160) + vtDirfAux(12, 160)
                    .RTPA13 = vtDirfGlo(13, 160) + vtDirfAux(13, 160)
                    ' This is the method's final write. After End Select, control returns to the
                    ' caller with no value and no flag telling whether any Case matched, so a
                    ' caller that needs to know must check iIdSubGrupo itself.
                    .RTPA14 = vtDirfGlo(14, 160) + vtDirfAux(14, 160)
                End With
        End Select

    End Sub

End Class
