' Builds one fixed-width type "1" record for the establishment that dsetRAI is positioned on,
' fills each Reg1 field, joins them into Reg1Tx and writes it with fGravaRAIS(1). Values come from
' three sources: the dsetRAI row, the per-branch parameter table vtPrFil, and group-level
' variables that fPesqGrp and fPesqParGrp are called to load when raiCodGRPS is nonzero. Where a
' group variable is non-blank it overrides the branch value. The option opTpProc(0) chooses
' between company-level and branch-level identity fields. The counters vrRegDisq, vrNrSeq and
' iNroPrefixo advance on entry, and UltTipo is set to 1 only after a successful write.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6SpecialMethods
Imports CRLib80.CRBiblioteca

Partial Friend Class f77Rais2017AvPrj
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Returns -1 on any failure. On success it reaches Exit Function without assigning a result,
	''' so it returns the Short default of 0.
	''' </summary>
	Private Function fGeraReg1() As Short
		Dim iPosHifen As Short
		Dim iRetPesqGrp As Short
		Dim iFilial As Short
		Dim lErro As Short
		Dim vDataEncerr As Object
		Dim bAchouVinc As Boolean
		Dim i As Short
		Dim wTelefone As String
		Dim WPrtPAT As String
		Dim WQtdTra As String
		Dim WQtdTerc As String
		On Error GoTo LbErro
		' The three counters advance before any check, so an early -1 return still leaves them
		' incremented for the next call.
		vrRegDisq += 1
		vrNrSeq += 1
		iNroPrefixo += 1
		
		' A nonzero group code triggers the group lookup first, before the group address branch
		' below reads rua, numero, cep and the other group variables. A -1 from the lookup aborts
		' the record.
		If dsetRAI.Fields("raiCodGRPS").Value <> 0 Then
			iRetPesqGrp = fPesqGrp(ByVal6(dsetRAI.Fields("raiCodGRPS").Value))
			If iRetPesqGrp = -1 Then
				fGeraReg1 = -1
				Exit Function
			End If
		End If
		
		' Six-digit zero-padded sequence, so vrNrSeq = 7 gives "000007".
		Reg1.Rais01NumSeq.Value = Format6(vrNrSeq, "000000")
		' With opTpProc(0) selected, empTipoEmpresa "1" takes filCGCCompleto and any other type
		' takes filCEINumero. Otherwise the branch CNPJ is used when it is non-null and non-blank,
		' with the CEI as fallback. Both are padded to 14 digits.
		If opTpProc(0).Value Then
			If dsetRAI.Fields("empTipoEmpresa").Value = "1" Then
				Reg1.Rais01Cgc.Value = Format6(dsetRAI.Fields("filCGCCompleto").Value, "00000000000000")
			Else
				Reg1.Rais01Cgc.Value = Format6(dsetRAI.Fields("filCEINumero").Value, "00000000000000")
			End If
		Else
			If Not IsDBNull(dsetRAI.Fields("filCGCCompleto").Value) AndAlso Trim(dsetRAI.Fields("filCGCCompleto").Value) <> "" Then
				Reg1.Rais01Cgc.Value = Format6(dsetRAI.Fields("filCGCCompleto").Value, "00000000000000")
			Else
				Reg1.Rais01Cgc.Value = Format6(dsetRAI.Fields("filCEINumero").Value, "00000000000000")
			End If
		End If
		' Keeps the formatted inscription in the form-level InscrFilial after it is built.
		InscrFilial = Reg1.Rais01Cgc.Value
		' Two-digit prefix from the per-call counter: the third call gives "03". A value of 100
		' formats as three characters.
		Reg1.Rais01Prefixo.Value = Format6(iNroPrefixo, "00")
		
		Reg1.Rais01Tipo.Value = "1"
		
		' The company name is used in company mode and the branch name in branch mode. A null name
		' becomes 52 spaces, and a non-null name goes through CR_fEliminaAcentos.
		If opTpProc(0).Value Then
			If IsDBNull(dsetRAI.Fields("empRazaoSocial").Value) Then
				Reg1.Rais01NomEmp.Value = Space(52)
			Else
				Reg1.Rais01NomEmp.Value = CR77Lib.oLib.CR_fEliminaAcentos(dsetRAI.Fields("empRazaoSocial").Value, True)
			End If
		Else
			If IsDBNull(dsetRAI.Fields("filNomeFilial").Value) Then
				Reg1.Rais01NomEmp.Value = Space(52)
			Else
				Reg1.Rais01NomEmp.Value = CR77Lib.oLib.CR_fEliminaAcentos(dsetRAI.Fields("filNomeFilial").Value, True)
			End If
		End If
		
		' Without a group code, the address and phone come from the branch's own dsetRAI columns.
		' With one, they come from the group variables in the Else branch.
		If dsetRAI.Fields("raiCodGRPS").Value = 0 Then
			
			If IsDBNull(dsetRAI.Fields("filEndRua").Value) Then
				Reg1.Rais01Endereco.Value = Space(40)
			Else
				' The street is prefixed with the code that CR_fGetCodPteCarac returns for table
				' "TPLOGRAD" and filCodTipoLogradouro, joined by one space. Concatenating "" turns
				' a null type code into an empty string.
				Reg1.Rais01Endereco.Value = CR77Lib.oLib.CR_fEliminaAcentos(CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetRAI.Fields("filCodTipoLogradouro").Value, 0) _
					& " " & Trim(dsetRAI.Fields("filEndRua").Value), True)
			End If
			
			If IsDBNull(dsetRAI.Fields("filEndNumero").Value) Then
				Reg1.Rais01EndNroResp.Value = String6(6, "0")
			Else
				' Left-pads with zeros and keeps the last six characters: "12" becomes "000012",
				' and "1234567" becomes "234567".
				Reg1.Rais01EndNroResp.Value = VB.Right("000000" & Trim(dsetRAI.Fields("filEndNumero").Value), 6)
			End If
			
			If IsDBNull(dsetRAI.Fields("filEndComplem").Value) Then
				Reg1.Rais01EndComplResp.Value = Space(21)
			Else
				Reg1.Rais01EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(dsetRAI.Fields("filEndComplem").Value, True)
			End If
			If IsDBNull(dsetRAI.Fields("filEndBairro").Value) Then
				Reg1.Rais01Bairro.Value = Space(19)
			Else
				Reg1.Rais01Bairro.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim(dsetRAI.Fields("filEndBairro").Value), True)
			End If
			If IsDBNull(dsetRAI.Fields("filEndCEP").Value) Then
				Reg1.Rais01Cep.Value = String6(8, "0")
			Else
				' The CEP is trimmed and formatted to eight digits. A null CEP becomes eight
				' zeros.
				Reg1.Rais01Cep.Value = Format6(Trim(dsetRAI.Fields("filEndCEP").Value), "00000000")
			End If
			
			If IsDBNull(dsetRAI.Fields("filCodMunIBGE").Value) Then
				Reg1.Rais01CdMun.Value = String6(7, "0")
			Else
				Reg1.Rais01CdMun.Value = Format6(Trim(dsetRAI.Fields("filCodMunIBGE").Value), "0000000")
			End If
			If IsDBNull(dsetRAI.Fields("filEndCidade").Value) Then
				Reg1.Rais01Munic.Value = Space(30)
			Else
				Reg1.Rais01Munic.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim(dsetRAI.Fields("filEndCidade").Value), True)
			End If
			If IsDBNull(dsetRAI.Fields("filEndEstado").Value) Then
				Reg1.Rais01UF.Value = Space(2)
			Else
				Reg1.Rais01UF.Value = Trim(dsetRAI.Fields("filEndEstado").Value)
			End If
			' Concatenating "" turns a null phone into "", which has no hyphen and so fails the
			' check below.
			wTelefone = Trim("" & dsetRAI.Fields("filTelefone").Value)
			' The phone must be "area-number" with numeric parts on both sides of the first
			' hyphen. A missing hyphen or a non-numeric part shows message 374 with the branch
			' number and returns -1. For "011-34567890" the hyphen is at position 4, the area part
			' is "011" and the number is "34567890".
			iPosHifen = InStr(wTelefone, "-")
			'Compara a posição do hífen
			If iPosHifen = 0 Then
				lErro = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetRAI.Fields("FilNroFilial").Value)
				fGeraReg1 = -1
				Exit Function
			Else
				If Not IsNumeric6(Mid(wTelefone, 1, iPosHifen - 1)) Then
					lErro = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetRAI.Fields("FilNroFilial").Value)
					fGeraReg1 = -1
					Exit Function
				Else
					' Mid with length Len6(wTelefone) simply takes everything after the hyphen.
					If Not IsNumeric6(Mid(wTelefone, iPosHifen + 1, Len6(wTelefone))) Then
						lErro = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetRAI.Fields("FilNroFilial").Value)
						fGeraReg1 = -1
						Exit Function
					End If
				End If
			End If
			
			' DDDTelefone and NroTelefone are form-level, so the split values stay available after
			' this call.
			DDDTelefone = Mid(wTelefone, 1, iPosHifen - 1)
			NroTelefone = Mid(wTelefone, iPosHifen + 1, Len6(wTelefone))
			
			' An area code longer than two characters keeps its last two, so "011" becomes "11". A
			' shorter code is stored unpadded, so "1" stays one character.
			If Len6(DDDTelefone) > 2 Then
				Reg1.Rais01DDDTelFax.Value = VB.Right(DDDTelefone, 2)
			Else
				Reg1.Rais01DDDTelFax.Value = DDDTelefone
			End If
			
			' Left-pads to nine digits and truncates from the left: "34567890" becomes
			' "034567890".
			Reg1.Rais01NroTelFax.Value = VB.Right("000000000" & NroTelefone, 9)
			
		Else
			
			' The group fields are plain strings tested for blanks with Trim. The fallbacks use
			' the same widths as the branch path: 40 spaces for the street, 6 zeros for the
			' number, and so on.
			If Trim(rua) = "" Then
				Reg1.Rais01Endereco.Value = Space(40)
			Else
				Reg1.Rais01Endereco.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim(rua), True)
			End If
			
			If Trim(numero) = "" Then
				Reg1.Rais01EndNroResp.Value = String6(6, "0")
			Else
				Reg1.Rais01EndNroResp.Value = VB.Right("000000" & Trim(numero), 6)
			End If
			If Trim(complem) = "" Then
				Reg1.Rais01EndComplResp.Value = Space(21)
			Else
				Reg1.Rais01EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(complem, True)
			End If
			If Trim(bairro) = "" Then
				Reg1.Rais01Bairro.Value = Space(19)
			Else
				Reg1.Rais01Bairro.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim(bairro), True)
			End If
			If Trim(cep) = "" Then
				Reg1.Rais01Cep.Value = String6(8, "0")
			Else
				Reg1.Rais01Cep.Value = Format6(Trim(cep), "00000000")
			End If
			
			If Trim(cdmunic) = "" Then
				Reg1.Rais01CdMun.Value = String6(7, "0")
			Else
				Reg1.Rais01CdMun.Value = Format6(Trim(cdmunic), "0000000")
			End If
			
			If Trim(cidade) = "" Then
				Reg1.Rais01Munic.Value = Space(30)
			Else
				Reg1.Rais01Munic.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim(cidade), True)
			End If
			If Trim(estado) = "" Then
				Reg1.Rais01UF.Value = Space(2)
			Else
				Reg1.Rais01UF.Value = Trim(estado)
			End If
			
			' The group phone arrives already split into DDDTelefoneGrp and NroTelefoneGrp, so no
			' hyphen validation is done here. The same two-digit and nine-digit rules apply.
			If Len6(DDDTelefoneGrp) > 2 Then
				Reg1.Rais01DDDTelFax.Value = VB.Right(DDDTelefoneGrp, 2)
			Else
				Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp
			End If
			
			Reg1.Rais01NroTelFax.Value = VB.Right("000000000" & NroTelefoneGrp, 9)
		End If
		
		' Loads the group parameters, whose grp* and gpr* variables are read below as overrides. A
		' -1 aborts the record.
		If dsetRAI.Fields("raiCodGRPS").Value <> 0 Then
			iRetPesqGrp = fPesqParGrp(ByVal6(dsetRAI.Fields("raiCodGRPS").Value))
			If iRetPesqGrp = -1 Then
				fGeraReg1 = -1
				Exit Function
			End If
		End If
		' Linear search of vtFil(1..NroFil) for the branch number. The matching index selects the
		' row of vtPrFil used for every remaining field. If no entry matches, the loop ends with
		' iFilial = NroFil + 1, and that index is used below.
		For iFilial = 1 To NroFil
			If vtFil(iFilial) = dsetRAI.Fields("FilNroFilial").Value Then
				Exit For
			End If
		Next
		' Column 6 of the branch row supplies the establishment e-mail, trimmed.
		Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(iFilial, 6))
		
		' Branch columns 2, 1, 3 and 4 feed activity (7 digits), nature (4), owners (4) and base
		' month (2). In the group case each field is overridden on its own: a non-blank
		' grpAtivEcon "123" with a blank grpNatJurid gives activity "0000123" and the nature from
		' column 1.
		If dsetRAI.Fields("raiCodGRPS").Value = 0 Then
			Reg1.Rais01Ativ.Value = Format6(Trim(vtPrFil(iFilial, 2)), "0000000")
			Reg1.Rais01Nat.Value = Format6(Trim(vtPrFil(iFilial, 1)), "0000")
			Reg1.Rais01Prop.Value = Format6(Trim(vtPrFil(iFilial, 3)), "0000")
			Reg1.Rais01DtBase.Value = Format6(Trim(vtPrFil(iFilial, 4)), "00")
		Else
			If Trim(grpAtivEcon) <> "" Then
				Reg1.Rais01Ativ.Value = Format6(Trim(grpAtivEcon), "0000000")
			Else
				Reg1.Rais01Ativ.Value = Format6(Trim(vtPrFil(iFilial, 2)), "0000000")
			End If
			If Trim(grpNatJurid) <> "" Then
				Reg1.Rais01Nat.Value = Format6(Trim(grpNatJurid), "0000")
			Else
				Reg1.Rais01Nat.Value = Format6(Trim(vtPrFil(iFilial, 1)), "0000")
			End If
			If Trim(grpNroProp) <> "" Then
				Reg1.Rais01Prop.Value = Format6(Trim(grpNroProp), "0000")
			Else
				Reg1.Rais01Prop.Value = Format6(Trim(vtPrFil(iFilial, 3)), "0000")
			End If
			If Trim(grpMesDtBase) <> "" Then
				Reg1.Rais01DtBase.Value = Format6(Trim(grpMesDtBase), "00")
			Else
				Reg1.Rais01DtBase.Value = Format6(Trim(vtPrFil(iFilial, 4)), "00")
			End If
		End If
		
		'Define Tipo de Inscr. Empresa
		If opTpProc(0).Value Then
			' Option Strict Off lets the trimmed string be compared with the number 1. Type "1"
			' gives inscription type "1", and anything else gives "3". Branch mode decides by
			' whether a CNPJ is present, matching the choice at the top.
			If Trim(dsetRAI.Fields("empTipoEmpresa").Value) = 1 Then
				Reg1.Rais01TpInsc.Value = "1"
			Else
				Reg1.Rais01TpInsc.Value = "3"
			End If
		Else
			If Not IsDBNull(dsetRAI.Fields("filCGCCompleto").Value) AndAlso Trim(dsetRAI.Fields("filCGCCompleto").Value) <> "" Then
				Reg1.Rais01TpInsc.Value = "1"
			Else
				Reg1.Rais01TpInsc.Value = "3"
			End If
		End If
		' raiNegativa 0 gives "0", and any other value gives "1".
		If dsetRAI.Fields("raiNegativa").Value = 0 Then
			Reg1.Rais01TpRAIS.Value = "0"
		Else
			Reg1.Rais01TpRAIS.Value = "1"
		End If
		
		Reg1.Rais01Fill00.Value = "00"
		' An all-zero 14-character link inscription becomes 12 zeros. Otherwise its first 12
		' characters are kept: "12345678000199" gives "123456780001".
		If dsetRAI.Fields("raiInscrVinc").Value = String6(14, "0") Then
			Reg1.Rais01CgcAnt.Value = String6(12, "0")
		Else
			Reg1.Rais01CgcAnt.Value = Format6(VB.Left(dsetRAI.Fields("raiInscrVinc").Value, 12), "000000000000")
		End If
		' The base year is copied as typed into txeAnoRef.
		Reg1.Rais01AnoBase.Value = GetTextBoxValue(txeAnoRef)
		
		' The first "S" wins: column 12 gives "1", then column 13 gives "2", then column 34 gives
		' "4". If none of them is "S", the value is "3".
		If UCase(vtPrFil(iFilial, 12)) = "S" Then
			Reg1.Rais01IndPorte.Value = "1"
		ElseIf UCase(vtPrFil(iFilial, 13)) = "S" Then
			Reg1.Rais01IndPorte.Value = "2"
		ElseIf UCase(vtPrFil(iFilial, 34)) = "S" Then
			Reg1.Rais01IndPorte.Value = "4"
		Else
			Reg1.Rais01IndPorte.Value = "3"
		End If
		
		' Column 14 equal to "S" gives "1", and anything else gives "2".
		If UCase(vtPrFil(iFilial, 14)) = "S" Then
			Reg1.Rais01Simples.Value = "1"
		Else
			Reg1.Rais01Simples.Value = "2"
		End If
		
		' PAT participation comes from column 11, or from grpPartPAT when a group is set and that
		' value is non-blank. Only "S" (case-insensitive) maps to "1".
		If dsetRAI.Fields("raiCodGRPS").Value = 0 Then
			If UCase(vtPrFil(iFilial, 11)) = "S" Then
				Reg1.Rais01PartPAT.Value = "1"
			Else
				Reg1.Rais01PartPAT.Value = "2"
			End If
		Else
			If Trim(grpPartPAT) <> "" Then
				If UCase(grpPartPAT) = "S" Then
					Reg1.Rais01PartPAT.Value = "1"
				Else
					Reg1.Rais01PartPAT.Value = "2"
				End If
			Else
				If UCase(vtPrFil(iFilial, 11)) = "S" Then
					Reg1.Rais01PartPAT.Value = "1"
				Else
					Reg1.Rais01PartPAT.Value = "2"
				End If
			End If
		End If
		
		' The locals start blank so that a non-numeric source leaves them non-numeric. The count
		' fields then fall back to the vtVincRais search below.
		WPrtPAT = ""
		WQtdTra = ""
		WQtdTerc = ""
		If dsetRAI.Fields("raiCodGRPS").Value = 0 Then
			' Counts come from columns 15 and 16 for a branch, or from grpVinc5SM and grpVincAc5SM
			' for a group. Each is pre-formatted to six digits only when numeric.
			WPrtPAT = UCase(vtPrFil(iFilial, 11))
			If IsNumeric6(vtPrFil(iFilial, 15)) Then
				WQtdTra = Format6(Trim(vtPrFil(iFilial, 15)), "000000")
			End If
			If IsNumeric6(vtPrFil(iFilial, 16)) Then
				WQtdTerc = Format6(Trim(vtPrFil(iFilial, 16)), "000000")
			End If
		Else
			If Trim(grpPartPAT) <> "" Then
				If UCase(Trim(grpPartPAT)) = "S" Then
					WPrtPAT = "S"
				Else
					WPrtPAT = "N"
				End If
			Else
				WPrtPAT = UCase(vtPrFil(iFilial, 11))
			End If
			If IsNumeric6(grpVinc5SM) Then
				WQtdTra = Format6(Trim(grpVinc5SM), "000000")
			End If
			If IsNumeric6(grpVincAc5SM) Then
				WQtdTerc = Format6(Trim(grpVincAc5SM), "000000")
			End If
		End If
		' Counts are filled only when the resolved PAT flag is "S". A numeric count is used
		' directly. Otherwise vtVincRais is searched for an entry matching both raiNroFilial and
		' raiInscrVinc, and zeros are used if none is found.
		If WPrtPAT = "S" Then
			If IsNumeric6(WQtdTra) Then
				Reg1.Rais01Vinc5SM.Value = Format6(Trim(WQtdTra), "000000")
			Else
				bAchouVinc = False
				' After Exit For, i still indexes the matching entry, and the Else branch reads
				' its Vinc5SM.
				For i = 0 To UBound6(vtVincRais)
					' Both comparisons use And, so both are evaluated on every entry.
					If vtVincRais(i).FilialPrinc = dsetRAI.Fields("raiNroFilial").Value And vtVincRais(i).InscrVinc = dsetRAI.Fields("raiInscrVinc").Value Then
						bAchouVinc = True
						Exit For
					End If
				Next
				If Not bAchouVinc Then
					Reg1.Rais01Vinc5SM.Value = String6(6, "0")
				Else
					Reg1.Rais01Vinc5SM.Value = Format6(vtVincRais(i).Vinc5SM, "000000")
				End If
			End If
			If IsNumeric6(WQtdTerc) Then
				Reg1.Rais01VincAc5SM.Value = Format6(Trim(WQtdTerc), "000000")
			Else
				bAchouVinc = False
				' Same search as above, repeated independently for the second count, which is read
				' from VincAc5SM.
				For i = 0 To UBound6(vtVincRais)
					If vtVincRais(i).FilialPrinc = dsetRAI.Fields("raiNroFilial").Value And vtVincRais(i).InscrVinc = dsetRAI.Fields("raiInscrVinc").Value Then
						bAchouVinc = True
						Exit For
					End If
				Next
				If Not bAchouVinc Then
					Reg1.Rais01VincAc5SM.Value = String6(6, "0")
				Else
					Reg1.Rais01VincAc5SM.Value = Format6(vtVincRais(i).VincAc5SM, "000000")
				End If
			End If
		Else
			' When PAT is not "S", both counts are six zeros.
			Reg1.Rais01Vinc5SM.Value = String6(6, "0")
			Reg1.Rais01VincAc5SM.Value = String6(6, "0")
		End If
		
		' Blank percentages in columns 17–22 are replaced by 0 inside vtPrFil itself, so later
		' reads of that row see 0. Each percentage is formatted to three digits, so "25" gives
		' "025".
		If dsetRAI.Fields("raiCodGRPS").Value = 0 Then
			If Trim(vtPrFil(iFilial, 17)) = "" Then
				vtPrFil(iFilial, 17) = 0
			End If
			If Trim(vtPrFil(iFilial, 18)) = "" Then
				vtPrFil(iFilial, 18) = 0
			End If
			If Trim(vtPrFil(iFilial, 19)) = "" Then
				vtPrFil(iFilial, 19) = 0
			End If
			If Trim(vtPrFil(iFilial, 20)) = "" Then
				vtPrFil(iFilial, 20) = 0
			End If
			If Trim(vtPrFil(iFilial, 21)) = "" Then
				vtPrFil(iFilial, 21) = 0
			End If
			If Trim(vtPrFil(iFilial, 22)) = "" Then
				vtPrFil(iFilial, 22) = 0
			End If
			Reg1.Rais01PorcServProprio.Value = Format6(Trim(vtPrFil(iFilial, 17)), "000")
			Reg1.Rais01PorcAdmCozinha.Value = Format6(Trim(vtPrFil(iFilial, 18)), "000")
			Reg1.Rais01PorcRefConvenio.Value = Format6(Trim(vtPrFil(iFilial, 19)), "000")
			Reg1.Rais01PorcRefTransp.Value = Format6(Trim(vtPrFil(iFilial, 20)), "000")
			Reg1.Rais01PorcCestaAlim.Value = Format6(Trim(vtPrFil(iFilial, 21)), "000")
			Reg1.Rais01PorcAlimConvenio.Value = Format6(Trim(vtPrFil(iFilial, 22)), "000")
			' The CNPJ columns 25, 27, 29 and 31 only default to 0. The value columns 26, 28, 30
			' and 32 also pass through fSoNumeros when non-blank, again writing the result back
			' into vtPrFil.
			If Trim(vtPrFil(iFilial, 25)) = "" Then
				vtPrFil(iFilial, 25) = 0
			End If
			If Trim(vtPrFil(iFilial, 26)) = "" Then
				vtPrFil(iFilial, 26) = 0
			Else
				vtPrFil(iFilial, 26) = fSoNumeros(vtPrFil(iFilial, 26))
			End If
			If Trim(vtPrFil(iFilial, 27)) = "" Then
				vtPrFil(iFilial, 27) = 0
			End If
			If Trim(vtPrFil(iFilial, 28)) = "" Then
				vtPrFil(iFilial, 28) = 0
			Else
				vtPrFil(iFilial, 28) = fSoNumeros(vtPrFil(iFilial, 28))
			End If
			If Trim(vtPrFil(iFilial, 29)) = "" Then
				vtPrFil(iFilial, 29) = 0
			End If
			If Trim(vtPrFil(iFilial, 30)) = "" Then
				vtPrFil(iFilial, 30) = 0
			Else
				vtPrFil(iFilial, 30) = fSoNumeros(vtPrFil(iFilial, 30))
			End If
			If Trim(vtPrFil(iFilial, 31)) = "" Then
				vtPrFil(iFilial, 31) = 0
			End If
			If Trim(vtPrFil(iFilial, 32)) = "" Then
				vtPrFil(iFilial, 32) = 0
			Else
				vtPrFil(iFilial, 32) = fSoNumeros(vtPrFil(iFilial, 32))
			End If
			' CNPJs take 14 digits and amounts take 9. For example, a cleaned amount "12345" gives
			' "000012345".
			Reg1.Rais01CNPJSindPatrContrAssoc.Value = Format6(Trim(vtPrFil(iFilial, 25)), "00000000000000")
			Reg1.Rais01ValorSindPatrContrAssoc.Value = Format6(Trim(vtPrFil(iFilial, 26)), "000000000")
			Reg1.Rais01CNPJSindPatrContrSind.Value = Format6(Trim(vtPrFil(iFilial, 27)), "00000000000000")
			Reg1.Rais01ValorSindPatrContrSind.Value = Format6(Trim(vtPrFil(iFilial, 28)), "000000000")
			Reg1.Rais01CNPJSindPatrContrAssist.Value = Format6(Trim(vtPrFil(iFilial, 29)), "00000000000000")
			Reg1.Rais01ValorSindPatrContrAssist.Value = Format6(Trim(vtPrFil(iFilial, 30)), "000000000")
			Reg1.Rais01CNPJSindPatrContrConfed.Value = Format6(Trim(vtPrFil(iFilial, 31)), "00000000000000")
			Reg1.Rais01ValorSindPatrContrConfed.Value = Format6(Trim(vtPrFil(iFilial, 32)), "000000000")
		Else
			If Trim(grpPorcServProp) = "" Then
				grpPorcServProp = 0
			End If
			If Trim(grpPorcAdmCozinha) = "" Then
				grpPorcAdmCozinha = 0
			End If
			If Trim(grpPorcRefConv) = "" Then
				grpPorcRefConv = 0
			End If
			If Trim(grpPorcRefTransp) = "" Then
				grpPorcRefTransp = 0
			End If
			If Trim(grpPorcCestaAlim) = "" Then
				grpPorcCestaAlim = 0
			End If
			If Trim(grpPorcAlimConv) = "" Then
				grpPorcAlimConv = 0
			End If
			Reg1.Rais01PorcServProprio.Value = Format6(Trim(grpPorcServProp), "000")
			Reg1.Rais01PorcAdmCozinha.Value = Format6(Trim(grpPorcAdmCozinha), "000")
			Reg1.Rais01PorcRefConvenio.Value = Format6(Trim(grpPorcRefConv), "000")
			Reg1.Rais01PorcRefTransp.Value = Format6(Trim(grpPorcRefTransp), "000")
			Reg1.Rais01PorcCestaAlim.Value = Format6(Trim(grpPorcCestaAlim), "000")
			Reg1.Rais01PorcAlimConvenio.Value = Format6(Trim(grpPorcAlimConv), "000")
			If Trim(grpCNPJSindPatrContrAssoc) = "" Then
				grpCNPJSindPatrContrAssoc = 0
			End If
			' fSoNumeros is applied only to the non-blank value fields, just as on the branch
			' path.
			If Trim(gprValorSindPatrContrAssoc) = "" Then
				gprValorSindPatrContrAssoc = 0
			Else
				gprValorSindPatrContrAssoc = fSoNumeros(gprValorSindPatrContrAssoc)
			End If
			If Trim(gprCNPJSindPatrContrSind) = "" Then
				gprCNPJSindPatrContrSind = 0
			End If
			If Trim(gprValorSindPatrContrSind) = "" Then
				gprValorSindPatrContrSind = 0
			Else
				gprValorSindPatrContrSind = fSoNumeros(gprValorSindPatrContrSind)
			End If
			If Trim(gprCNPJSindPatrContrAssist) = "" Then
				gprCNPJSindPatrContrAssist = 0
			End If
			If Trim(gprValorSindPatrContrAssist) = "" Then
				gprValorSindPatrContrAssist = 0
			Else
				gprValorSindPatrContrAssist = fSoNumeros(gprValorSindPatrContrAssist)
			End If
			If Trim(gprCNPJSindPatrContrConfed) = "" Then
				gprCNPJSindPatrContrConfed = 0
			End If
			If Trim(gprValorSindPatrContrConfed) = "" Then
				gprValorSindPatrContrConfed = 0
			Else
				gprValorSindPatrContrConfed = fSoNumeros(gprValorSindPatrContrConfed)
			End If
			Reg1.Rais01CNPJSindPatrContrAssoc.Value = Format6(Trim(grpCNPJSindPatrContrAssoc), "00000000000000")
			Reg1.Rais01ValorSindPatrContrAssoc.Value = Format6(Trim(gprValorSindPatrContrAssoc), "000000000")
			Reg1.Rais01CNPJSindPatrContrSind.Value = Format6(Trim(gprCNPJSindPatrContrSind), "00000000000000")
			Reg1.Rais01ValorSindPatrContrSind.Value = Format6(Trim(gprValorSindPatrContrSind), "000000000")
			Reg1.Rais01CNPJSindPatrContrAssist.Value = Format6(Trim(gprCNPJSindPatrContrAssist), "00000000000000")
			Reg1.Rais01ValorSindPatrContrAssist.Value = Format6(Trim(gprValorSindPatrContrAssist), "000000000")
			Reg1.Rais01CNPJSindPatrContrConfed.Value = Format6(Trim(gprCNPJSindPatrContrConfed), "00000000000000")
			Reg1.Rais01ValorSindPatrContrConfed.Value = Format6(Trim(gprValorSindPatrContrConfed), "000000000")
		End If
		
		' When column 23 is "S", the closure flag is "1" and the date in column 24 is written as
		' day, month and four-digit year, each zero-padded: day 5 of month 3 gives "0503" followed
		' by the year. An invalid date gives eight zeros. When column 23 is not "S", the flag is
		' "2" with zeros.
		If dsetRAI.Fields("raiCodGRPS").Value = 0 Then
			If UCase(vtPrFil(iFilial, 23)) = "S" Then
				Reg1.Rais01IndEncerr.Value = "1"
				If Not IsDate6(vtPrFil(iFilial, 24)) Then
					Reg1.Rais01DataEncerr.Value = String6(8, "0")
				Else
					vDataEncerr = CDate6(vtPrFil(iFilial, 24))
					Reg1.Rais01DataEncerr.Value = Format6(VB.Day(CDate(vDataEncerr)), "00") & Format6(VB.Month(CDate(vDataEncerr)), "00") & Format6(VB.Year(CDate(vDataEncerr)), "0000")
				End If
			Else
				Reg1.Rais01IndEncerr.Value = "2"
				Reg1.Rais01DataEncerr.Value = String6(8, "0")
			End If
		Else
			' A non-blank grpIndEncer decides the flag for a group. In that case the date is still
			' read from branch column 24. A blank grpIndEncer falls back to column 23.
			If Trim(grpIndEncer) <> "" Then
				If UCase(Trim(grpIndEncer)) = "S" Then
					Reg1.Rais01IndEncerr.Value = "1"
					If Not IsDate6(vtPrFil(iFilial, 24)) Then
						Reg1.Rais01DataEncerr.Value = String6(8, "0")
					Else
						vDataEncerr = CDate6(vtPrFil(iFilial, 24))
						Reg1.Rais01DataEncerr.Value = Format6(VB.Day(CDate(vDataEncerr)), "00") & Format6(VB.Month(CDate(vDataEncerr)), "00") & Format6(VB.Year(CDate(vDataEncerr)), "0000")
					End If
				Else
					Reg1.Rais01IndEncerr.Value = "2"
					Reg1.Rais01DataEncerr.Value = String6(8, "0")
				End If
			Else
				If UCase(vtPrFil(iFilial, 23)) = "S" Then
					Reg1.Rais01IndEncerr.Value = "1"
					If Not IsDate6(vtPrFil(iFilial, 24)) Then
						Reg1.Rais01DataEncerr.Value = String6(8, "0")
					Else
						vDataEncerr = CDate6(vtPrFil(iFilial, 24))
						Reg1.Rais01DataEncerr.Value = Format6(VB.Day(CDate(vDataEncerr)), "00") & Format6(VB.Month(CDate(vDataEncerr)), "00") & Format6(VB.Year(CDate(vDataEncerr)), "0000")
					End If
				Else
					Reg1.Rais01IndEncerr.Value = "2"
					Reg1.Rais01DataEncerr.Value = String6(8, "0")
				End If
			End If
		End If
		
		' Column 33, or a non-blank gprAtividade in the group case, gives "1" for "S" and "2"
		' otherwise.
		If dsetRAI.Fields("raiCodGRPS").Value = 0 Then
			If UCase(vtPrFil(iFilial, 33)) = "S" Then
				Reg1.Rais01Atividade.Value = "1"
			Else
				Reg1.Rais01Atividade.Value = "2"
			End If
		Else
			If Trim(gprAtividade) <> "" Then
				If UCase(Trim(gprAtividade)) = "S" Then
					Reg1.Rais01Atividade.Value = "1"
				Else
					Reg1.Rais01Atividade.Value = "2"
				End If
			Else
				If UCase(vtPrFil(iFilial, 33)) = "S" Then
					Reg1.Rais01Atividade.Value = "1"
				Else
					Reg1.Rais01Atividade.Value = "2"
				End If
			End If
		End If
		' A blank column 7 gives 14 zeros with indicator "2". Otherwise the column is formatted to
		' 14 digits with indicator "1".
		If Trim(vtPrFil(iFilial, 7)) = "" Then
			Reg1.Rais01CNPJCentralizadora.Value = String6(14, "0")
			Reg1.Rais01IdCentralPgContrSind.Value = "2"
		Else
			Reg1.Rais01CNPJCentralizadora.Value = Format6(Trim(vtPrFil(iFilial, 7)), "00000000000000")
			Reg1.Rais01IdCentralPgContrSind.Value = "1"
		End If
		
		' Column 8 is copied trimmed, with no padding or formatting.
		Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(iFilial, 8))
		
		' Val of the year text decides: 2013 or later copies column 35 trimmed, and an earlier or
		' non-numeric year (Val gives 0) leaves two spaces.
		If Val(txeAnoRef.Text) >= 2013 Then
			Reg1.Rais01TpCtrlPonto.Value = Trim(vtPrFil(iFilial, 35))
		Else
			Reg1.Rais01TpCtrlPonto.Value = Space(2)
		End If
		
		Reg1.Rais01Fill01.Value = Space(85)
		Reg1.Rais01UsoEmpr.Value = Space(11)
		Reg1.Rais01UltPos.Value = "1"
		' The order of these concatenations sets each field's position in Reg1Tx. Moving or
		' dropping a line shifts every field after it.
		Reg1Tx = Reg1.Rais01NumSeq.Value & Reg1.Rais01Cgc.Value & Reg1.Rais01Prefixo.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Tipo.Value & Reg1.Rais01NomEmp.Value & Reg1.Rais01Endereco.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01EndNroResp.Value & Reg1.Rais01EndComplResp.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Bairro.Value & Reg1.Rais01Cep.Value & Reg1.Rais01CdMun.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Munic.Value & Reg1.Rais01UF.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01DDDTelFax.Value & Reg1.Rais01NroTelFax.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01EmailEstabelecimento.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Ativ.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Nat.Value & Reg1.Rais01Prop.Value & Reg1.Rais01DtBase.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01TpInsc.Value & Reg1.Rais01TpRAIS.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Fill00.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01CgcAnt.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01AnoBase.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01IndPorte.Value & Reg1.Rais01Simples.Value & Reg1.Rais01PartPAT.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Vinc5SM.Value & Reg1.Rais01VincAc5SM.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01PorcServProprio.Value & Reg1.Rais01PorcAdmCozinha.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01PorcRefConvenio.Value & Reg1.Rais01PorcRefTransp.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01PorcCestaAlim.Value & Reg1.Rais01PorcAlimConvenio.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01IndEncerr.Value & Reg1.Rais01DataEncerr.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01CNPJSindPatrContrAssoc.Value & Reg1.Rais01ValorSindPatrContrAssoc.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01CNPJSindPatrContrSind.Value & Reg1.Rais01ValorSindPatrContrSind.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01CNPJSindPatrContrAssist.Value & Reg1.Rais01ValorSindPatrContrAssist.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01CNPJSindPatrContrConfed.Value & Reg1.Rais01ValorSindPatrContrConfed.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Atividade.Value & Reg1.Rais01IdCentralPgContrSind.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01CNPJCentralizadora.Value & Reg1.Rais01IndSindicalizada.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01TpCtrlPonto.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01Fill01.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01UsoEmpr.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01UltPos.Value
		' fGravaRAIS(1) writes Reg1Tx. A -1 from it makes this function return -1 without setting
		' UltTipo.
		RsFun = fGravaRAIS(1)
		If RsFun = -1 Then
			fGeraReg1 = -1
			Exit Function
		End If
		
		' UltTipo records that the last record written was type 1.
		UltTipo = 1
		
		Exit Function
LbErro:
		' CR_TrataErros decides the outcome. Retry re-executes the failing statement, Ignore
		' continues with the statement after it, and any other answer falls through to return -1.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-1 Filial: " & dsetRAI.Fields("FilNroFilial").Value)
			Case vbRetry
				Resume
			Case vbIgnore
				Resume Next
		End Select
		fGeraReg1 = -1
		Exit Function
		Resume
	End Function
End Class
