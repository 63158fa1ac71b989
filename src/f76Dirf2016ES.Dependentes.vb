Partial Friend Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form
	
	'==========================================================================================
	' Modulo   : Rotinas
	' Sistema  : Anuais
	' Programa : Dirf2016EStaduais.frm
	' Objetivo : Tem como objetivo gerar o arquivo da Dirf por Estados
	
	' Projeto  : 008533
	
	' Vers„o   : 6.13
	' Data     : 22/08/2016
	' Hora     : 15:52
	'------------------------------------------------------------------------------------------------------------
	
	Private Sub sMoveDepPaPLRDef()
		
		' Subgroup n (1 to 10) reads column 130 + 3n, so 1 gives 133 and 10 gives 160. Each
		' subgroup owns a block of three columns, and this routine reads only the third one. The
		' RTPA fields are overwritten, not added to, so a later call with another subgroup
		' replaces these values.
		Select Case iIdSubGrupo
			
			' Each Case arm differs only in its column index. The row-to-field mapping and the sum
			' of the two tables are the same in all ten arms, so a change to one arm's pattern has
			' to be repeated in the other nine to keep the subgroups consistent.
			Case 1
				
				' Row r of both tables goes to RTPAr, for rows 1 to 14. Both arrays must already
				' be sized to at least 14 rows and 160 columns, or these reads raise an index
				' error.
				oDrfDet.RTPA01 = vtDirfGlo(1, 133) + vtDirfAux(1, 133)
				' The assignments run top to bottom. If a read fails partway, for example because
				' the arrays hold only 10 rows, RTPA01 to RTPA10 already carry the new sums and
				' RTPA11 to RTPA14 keep their earlier values.
				oDrfDet.RTPA02 = vtDirfGlo(2, 133) + vtDirfAux(2, 133)
				oDrfDet.RTPA03 = vtDirfGlo(3, 133) + vtDirfAux(3, 133)
				oDrfDet.RTPA04 = vtDirfGlo(4, 133) + vtDirfAux(4, 133)
				oDrfDet.RTPA05 = vtDirfGlo(5, 133) + vtDirfAux(5, 133)
				oDrfDet.RTPA06 = vtDirfGlo(6, 133) + vtDirfAux(6, 133)
				oDrfDet.RTPA07 = vtDirfGlo(7, 133) + vtDirfAux(7, 133)
				oDrfDet.RTPA08 = vtDirfGlo(8, 133) + vtDirfAux(8, 133)
				oDrfDet.RTPA09 = vtDirfGlo(9, 133) + vtDirfAux(9, 133)
				oDrfDet.RTPA10 = vtDirfGlo(10, 133) + vtDirfAux(10, 133)
				oDrfDet.RTPA11 = vtDirfGlo(11, 133) + vtDirfAux(11, 133)
				oDrfDet.RTPA12 = vtDirfGlo(12, 133) + vtDirfAux(12, 133)
				oDrfDet.RTPA13 = vtDirfGlo(13, 133) + vtDirfAux(13, 133)
				oDrfDet.RTPA14 = vtDirfGlo(14, 133) + vtDirfAux(14, 133)
				
				
			' Subgroup 2 reads column 136, the third column of block 134 to 136. Column 134 of
			' vtDirfAux is where sMoveDepPaSalAux stores the RTPA values for this subgroup, so a
			' value stored there is never picked up by this arm.
			Case 2
				
				' A zero in both tables still replaces what the field held. With vtDirfGlo(1, 136)
				' = 0 and vtDirfAux(1, 136) = 0, RTPA01 becomes 0, whereas Case Else would leave
				' it unchanged.
				oDrfDet.RTPA01 = vtDirfGlo(1, 136) + vtDirfAux(1, 136)
				oDrfDet.RTPA02 = vtDirfGlo(2, 136) + vtDirfAux(2, 136)
				oDrfDet.RTPA03 = vtDirfGlo(3, 136) + vtDirfAux(3, 136)
				oDrfDet.RTPA04 = vtDirfGlo(4, 136) + vtDirfAux(4, 136)
				oDrfDet.RTPA05 = vtDirfGlo(5, 136) + vtDirfAux(5, 136)
				oDrfDet.RTPA06 = vtDirfGlo(6, 136) + vtDirfAux(6, 136)
				oDrfDet.RTPA07 = vtDirfGlo(7, 136) + vtDirfAux(7, 136)
				oDrfDet.RTPA08 = vtDirfGlo(8, 136) + vtDirfAux(8, 136)
				oDrfDet.RTPA09 = vtDirfGlo(9, 136) + vtDirfAux(9, 136)
				oDrfDet.RTPA10 = vtDirfGlo(10, 136) + vtDirfAux(10, 136)
				oDrfDet.RTPA11 = vtDirfGlo(11, 136) + vtDirfAux(11, 136)
				oDrfDet.RTPA12 = vtDirfGlo(12, 136) + vtDirfAux(12, 136)
				oDrfDet.RTPA13 = vtDirfGlo(13, 136) + vtDirfAux(13, 136)
				oDrfDet.RTPA14 = vtDirfGlo(14, 136) + vtDirfAux(14, 136)
				
			' Subgroup 3 reads column 139, which is 130 + 3 * 3, the last column of block 137 to
			' 139.
			Case 3
				
				' With vtDirfGlo(1, 139) = 12.3 and vtDirfAux(1, 139) = 0.7, RTPA01 becomes 13.
				oDrfDet.RTPA01 = vtDirfGlo(1, 139) + vtDirfAux(1, 139)
				oDrfDet.RTPA02 = vtDirfGlo(2, 139) + vtDirfAux(2, 139)
				oDrfDet.RTPA03 = vtDirfGlo(3, 139) + vtDirfAux(3, 139)
				oDrfDet.RTPA04 = vtDirfGlo(4, 139) + vtDirfAux(4, 139)
				oDrfDet.RTPA05 = vtDirfGlo(5, 139) + vtDirfAux(5, 139)
				oDrfDet.RTPA06 = vtDirfGlo(6, 139) + vtDirfAux(6, 139)
				oDrfDet.RTPA07 = vtDirfGlo(7, 139) + vtDirfAux(7, 139)
				oDrfDet.RTPA08 = vtDirfGlo(8, 139) + vtDirfAux(8, 139)
				oDrfDet.RTPA09 = vtDirfGlo(9, 139) + vtDirfAux(9, 139)
				oDrfDet.RTPA10 = vtDirfGlo(10, 139) + vtDirfAux(10, 139)
				oDrfDet.RTPA11 = vtDirfGlo(11, 139) + vtDirfAux(11, 139)
				oDrfDet.RTPA12 = vtDirfGlo(12, 139) + vtDirfAux(12, 139)
				oDrfDet.RTPA13 = vtDirfGlo(13, 139) + vtDirfAux(13, 139)
				oDrfDet.RTPA14 = vtDirfGlo(14, 139) + vtDirfAux(14, 139)
				
			' Subgroup 4 reads column 142, the last column of block 140 to 142. Column 140 is the
			' one sMoveDepPaSalAux fills for subgroup 4.
			Case 4
				
				' For subgroup 4 the column is 142. With vtDirfGlo(7, 142) = 100.5 and
				' vtDirfAux(7, 142) = 20, RTPA07 becomes 120.5.
				oDrfDet.RTPA01 = vtDirfGlo(1, 142) + vtDirfAux(1, 142)
				oDrfDet.RTPA02 = vtDirfGlo(2, 142) + vtDirfAux(2, 142)
				oDrfDet.RTPA03 = vtDirfGlo(3, 142) + vtDirfAux(3, 142)
				oDrfDet.RTPA04 = vtDirfGlo(4, 142) + vtDirfAux(4, 142)
				oDrfDet.RTPA05 = vtDirfGlo(5, 142) + vtDirfAux(5, 142)
				oDrfDet.RTPA06 = vtDirfGlo(6, 142) + vtDirfAux(6, 142)
				oDrfDet.RTPA07 = vtDirfGlo(7, 142) + vtDirfAux(7, 142)
				oDrfDet.RTPA08 = vtDirfGlo(8, 142) + vtDirfAux(8, 142)
				oDrfDet.RTPA09 = vtDirfGlo(9, 142) + vtDirfAux(9, 142)
				oDrfDet.RTPA10 = vtDirfGlo(10, 142) + vtDirfAux(10, 142)
				oDrfDet.RTPA11 = vtDirfGlo(11, 142) + vtDirfAux(11, 142)
				oDrfDet.RTPA12 = vtDirfGlo(12, 142) + vtDirfAux(12, 142)
				oDrfDet.RTPA13 = vtDirfGlo(13, 142) + vtDirfAux(13, 142)
				oDrfDet.RTPA14 = vtDirfGlo(14, 142) + vtDirfAux(14, 142)
				
				
			' Subgroup 5 reads column 145. Both tables are read at the same row and column, so a
			' value held in only one of them still reaches the RTPA field whenever the matching
			' cell in the other table is zero.
			Case 5
				
				oDrfDet.RTPA01 = vtDirfGlo(1, 145) + vtDirfAux(1, 145)
				oDrfDet.RTPA02 = vtDirfGlo(2, 145) + vtDirfAux(2, 145)
				oDrfDet.RTPA03 = vtDirfGlo(3, 145) + vtDirfAux(3, 145)
				oDrfDet.RTPA04 = vtDirfGlo(4, 145) + vtDirfAux(4, 145)
				oDrfDet.RTPA05 = vtDirfGlo(5, 145) + vtDirfAux(5, 145)
				oDrfDet.RTPA06 = vtDirfGlo(6, 145) + vtDirfAux(6, 145)
				oDrfDet.RTPA07 = vtDirfGlo(7, 145) + vtDirfAux(7, 145)
				oDrfDet.RTPA08 = vtDirfGlo(8, 145) + vtDirfAux(8, 145)
				oDrfDet.RTPA09 = vtDirfGlo(9, 145) + vtDirfAux(9, 145)
				oDrfDet.RTPA10 = vtDirfGlo(10, 145) + vtDirfAux(10, 145)
				oDrfDet.RTPA11 = vtDirfGlo(11, 145) + vtDirfAux(11, 145)
				oDrfDet.RTPA12 = vtDirfGlo(12, 145) + vtDirfAux(12, 145)
				oDrfDet.RTPA13 = vtDirfGlo(13, 145) + vtDirfAux(13, 145)
				oDrfDet.RTPA14 = vtDirfGlo(14, 145) + vtDirfAux(14, 145)
				
			' Subgroup 6 reads column 148, in block 146 to 148.
			Case 6
				
				oDrfDet.RTPA01 = vtDirfGlo(1, 148) + vtDirfAux(1, 148)
				oDrfDet.RTPA02 = vtDirfGlo(2, 148) + vtDirfAux(2, 148)
				oDrfDet.RTPA03 = vtDirfGlo(3, 148) + vtDirfAux(3, 148)
				oDrfDet.RTPA04 = vtDirfGlo(4, 148) + vtDirfAux(4, 148)
				oDrfDet.RTPA05 = vtDirfGlo(5, 148) + vtDirfAux(5, 148)
				oDrfDet.RTPA06 = vtDirfGlo(6, 148) + vtDirfAux(6, 148)
				oDrfDet.RTPA07 = vtDirfGlo(7, 148) + vtDirfAux(7, 148)
				oDrfDet.RTPA08 = vtDirfGlo(8, 148) + vtDirfAux(8, 148)
				oDrfDet.RTPA09 = vtDirfGlo(9, 148) + vtDirfAux(9, 148)
				oDrfDet.RTPA10 = vtDirfGlo(10, 148) + vtDirfAux(10, 148)
				oDrfDet.RTPA11 = vtDirfGlo(11, 148) + vtDirfAux(11, 148)
				oDrfDet.RTPA12 = vtDirfGlo(12, 148) + vtDirfAux(12, 148)
				oDrfDet.RTPA13 = vtDirfGlo(13, 148) + vtDirfAux(13, 148)
				oDrfDet.RTPA14 = vtDirfGlo(14, 148) + vtDirfAux(14, 148)
				
				
			' Subgroup 7 reads column 151. With vtDirfGlo(14, 151) = 0 and vtDirfAux(14, 151) =
			' 35, RTPA14 becomes 35.
			Case 7
				
				oDrfDet.RTPA01 = vtDirfGlo(1, 151) + vtDirfAux(1, 151)
				oDrfDet.RTPA02 = vtDirfGlo(2, 151) + vtDirfAux(2, 151)
				oDrfDet.RTPA03 = vtDirfGlo(3, 151) + vtDirfAux(3, 151)
				oDrfDet.RTPA04 = vtDirfGlo(4, 151) + vtDirfAux(4, 151)
				oDrfDet.RTPA05 = vtDirfGlo(5, 151) + vtDirfAux(5, 151)
				oDrfDet.RTPA06 = vtDirfGlo(6, 151) + vtDirfAux(6, 151)
				oDrfDet.RTPA07 = vtDirfGlo(7, 151) + vtDirfAux(7, 151)
				oDrfDet.RTPA08 = vtDirfGlo(8, 151) + vtDirfAux(8, 151)
				oDrfDet.RTPA09 = vtDirfGlo(9, 151) + vtDirfAux(9, 151)
				oDrfDet.RTPA10 = vtDirfGlo(10, 151) + vtDirfAux(10, 151)
				oDrfDet.RTPA11 = vtDirfGlo(11, 151) + vtDirfAux(11, 151)
				oDrfDet.RTPA12 = vtDirfGlo(12, 151) + vtDirfAux(12, 151)
				oDrfDet.RTPA13 = vtDirfGlo(13, 151) + vtDirfAux(13, 151)
				oDrfDet.RTPA14 = vtDirfGlo(14, 151) + vtDirfAux(14, 151)
				
			' Subgroup 8 reads column 154, which is 130 + 24, the last column of block 152 to 154.
			Case 8
				
				oDrfDet.RTPA01 = vtDirfGlo(1, 154) + vtDirfAux(1, 154)
				oDrfDet.RTPA02 = vtDirfGlo(2, 154) + vtDirfAux(2, 154)
				oDrfDet.RTPA03 = vtDirfGlo(3, 154) + vtDirfAux(3, 154)
				oDrfDet.RTPA04 = vtDirfGlo(4, 154) + vtDirfAux(4, 154)
				oDrfDet.RTPA05 = vtDirfGlo(5, 154) + vtDirfAux(5, 154)
				oDrfDet.RTPA06 = vtDirfGlo(6, 154) + vtDirfAux(6, 154)
				oDrfDet.RTPA07 = vtDirfGlo(7, 154) + vtDirfAux(7, 154)
				oDrfDet.RTPA08 = vtDirfGlo(8, 154) + vtDirfAux(8, 154)
				oDrfDet.RTPA09 = vtDirfGlo(9, 154) + vtDirfAux(9, 154)
				oDrfDet.RTPA10 = vtDirfGlo(10, 154) + vtDirfAux(10, 154)
				oDrfDet.RTPA11 = vtDirfGlo(11, 154) + vtDirfAux(11, 154)
				oDrfDet.RTPA12 = vtDirfGlo(12, 154) + vtDirfAux(12, 154)
				oDrfDet.RTPA13 = vtDirfGlo(13, 154) + vtDirfAux(13, 154)
				oDrfDet.RTPA14 = vtDirfGlo(14, 154) + vtDirfAux(14, 154)
				
			' Subgroup 9 reads column 157, in block 155 to 157.
			Case 9
				
				oDrfDet.RTPA01 = vtDirfGlo(1, 157) + vtDirfAux(1, 157)
				oDrfDet.RTPA02 = vtDirfGlo(2, 157) + vtDirfAux(2, 157)
				oDrfDet.RTPA03 = vtDirfGlo(3, 157) + vtDirfAux(3, 157)
				oDrfDet.RTPA04 = vtDirfGlo(4, 157) + vtDirfAux(4, 157)
				oDrfDet.RTPA05 = vtDirfGlo(5, 157) + vtDirfAux(5, 157)
				oDrfDet.RTPA06 = vtDirfGlo(6, 157) + vtDirfAux(6, 157)
				oDrfDet.RTPA07 = vtDirfGlo(7, 157) + vtDirfAux(7, 157)
				oDrfDet.RTPA08 = vtDirfGlo(8, 157) + vtDirfAux(8, 157)
				oDrfDet.RTPA09 = vtDirfGlo(9, 157) + vtDirfAux(9, 157)
				oDrfDet.RTPA10 = vtDirfGlo(10, 157) + vtDirfAux(10, 157)
				oDrfDet.RTPA11 = vtDirfGlo(11, 157) + vtDirfAux(11, 157)
				oDrfDet.RTPA12 = vtDirfGlo(12, 157) + vtDirfAux(12, 157)
				oDrfDet.RTPA13 = vtDirfGlo(13, 157) + vtDirfAux(13, 157)
				oDrfDet.RTPA14 = vtDirfGlo(14, 157) + vtDirfAux(14, 157)
				
				
			' Subgroup 10 reads column 160, the highest column either routine touches. This is the
			' arm that needs the widest second dimension in both arrays.
			Case 10
				
				oDrfDet.RTPA01 = vtDirfGlo(1, 160) + vtDirfAux(1, 160)
				oDrfDet.RTPA02 = vtDirfGlo(2, 160) + vtDirfAux(2, 160)
				oDrfDet.RTPA03 = vtDirfGlo(3, 160) + vtDirfAux(3, 160)
				oDrfDet.RTPA04 = vtDirfGlo(4, 160) + vtDirfAux(4, 160)
				oDrfDet.RTPA05 = vtDirfGlo(5, 160) + vtDirfAux(5, 160)
				oDrfDet.RTPA06 = vtDirfGlo(6, 160) + vtDirfAux(6, 160)
				oDrfDet.RTPA07 = vtDirfGlo(7, 160) + vtDirfAux(7, 160)
				oDrfDet.RTPA08 = vtDirfGlo(8, 160) + vtDirfAux(8, 160)
				oDrfDet.RTPA09 = vtDirfGlo(9, 160) + vtDirfAux(9, 160)
				oDrfDet.RTPA10 = vtDirfGlo(10, 160) + vtDirfAux(10, 160)
				oDrfDet.RTPA11 = vtDirfGlo(11, 160) + vtDirfAux(11, 160)
				oDrfDet.RTPA12 = vtDirfGlo(12, 160) + vtDirfAux(12, 160)
				oDrfDet.RTPA13 = vtDirfGlo(13, 160) + vtDirfAux(13, 160)
				oDrfDet.RTPA14 = vtDirfGlo(14, 160) + vtDirfAux(14, 160)
				
			' Any subgroup outside 1 to 10, including 0, leaves the RTPA fields holding whatever
			' they held before the call.
			Case Else
				
				'Nao faz nada
		End Select
		
	End Sub
	
	''' <summary>
	''' Copies the fourteen RTPA fields of oDrfDet back into vtDirfAux, the reverse direction of
	''' sMoveDepPaPLRDef. It takes no arguments. The subgroup comes from iIdSubGrupo and the values
	''' from oDrfDet, both set before the call, and vtDirfGlo is neither read nor written. Across
	''' all ten arms, the columns written here (131, 134, up to 158) and the columns
	''' sMoveDepPaPLRDef reads (133, 136, up to 160) never coincide. As a result, no subgroup's
	''' stored values feed any subgroup's sum.
	''' </summary>
	Private Sub sMoveDepPaSalAux()
		
		' Subgroup n writes column 128 + 3n, so 1 gives 131 and 10 gives 158. That is the first
		' column of the same three-column block whose third column sMoveDepPaPLRDef reads. Neither
		' routine touches the middle column of a block. Because the columns differ, this copy
		' never changes what sMoveDepPaPLRDef sums for the same subgroup.
		Select Case iIdSubGrupo
			
			' Subgroup 1 writes column 131, the first column of block 131 to 133. With RTPA05 =
			' 250, vtDirfAux(5, 131) becomes 250 whatever it held before.
			Case 1
				
				' The current RTPA values are copied as they stand and replace the cell. If
				' sMoveDepPaPLRDef ran earlier on the same record, the values stored here are
				' already the summed ones.
				vtDirfAux(1, 131) = oDrfDet.RTPA01
				' Writes run in row order. If vtDirfAux has fewer than 14 rows, the rows before
				' the failing one are already overwritten and the rest keep their old values.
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
				vtDirfAux(14, 131) = oDrfDet.RTPA14
				
				
			' Subgroup 2 writes column 134. Traced together with sMoveDepPaPLRDef, vtDirfGlo(7,
			' 136) = 50 and vtDirfAux(7, 136) = 10 give RTPA07 = 60. This arm then stores 60 in
			' vtDirfAux(7, 134), while vtDirfAux(7, 136) stays 10.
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
				
			' Subgroup 3 writes column 137. Each cell is replaced, not added to, so two calls with
			' the same subgroup and unchanged RTPA values leave the table as one call would.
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
				
			' Subgroup 4 writes column 140, two columns before the 142 that sMoveDepPaPLRDef reads
			' for the same subgroup.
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
				
			' Subgroup 5 writes column 143, the first column of block 143 to 145.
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
				
			' Subgroup 6 writes column 146. Only iIdSubGrupo selects the column, and the RTPA
			' fields carry no subgroup of their own. If iIdSubGrupo changes between
			' sMoveDepPaPLRDef and this routine, one subgroup's sums are stored under another
			' subgroup's column.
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
				
			' Subgroup 7 writes column 149, the first column of block 149 to 151.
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
				
			' Subgroup 8 writes column 152.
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
				
			' Subgroup 9 writes column 155, which is 128 + 27.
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
				
			' Subgroup 10 writes column 158, the highest column this routine writes. The other two
			' columns of its block, 159 and 160, are not written here.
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
				
			' Outside 1 to 10 no column is written, so vtDirfAux keeps its earlier contents.
			Case Else
				
				'Nao faz nada
		End Select
		
	End Sub
End Class
