' Builds one fixed-width type-1 text line for the current dsetrai row and hands it to fGeraRAIS's
' writer, fGravaRAIS(1). Each field of Reg1 is filled from one of three places: the dsetrai row,
' the branch parameter row of vtPrFil, or group-level values (rua, cidade, grp*, gpr* and others).
' The group values are used when raiCodGRPS is nonzero, and fPesqGrp and fPesqParGrp are called
' with that code before they are read. opTpProc(0) chooses whether company-level or branch-level
' identity columns are used. Shared counters and the parameter table are changed along the way.
' The fields are then joined in a fixed order into Reg1Tx. On success UltTipo is set to 1.
Option Strict Off
Option Explicit On

Partial Friend Class f77Rais2011
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Returns 0 on success (False converts to 0 in a Short) and -1 when a group lookup fails, the
	''' phone check fails, the write fails or an error is not resumed.
	''' </summary>
	Private Function fGeraReg1() As Short
		
		'------------------------------------------------------------------------
		Dim j, i, RetPesq, Resp As Short
		Dim vlTel As String
		' Holds the closing date once a vtPrFil date column passes IsDate6. It is converted again
		' with CDate for Day, Month and Year.
		Dim DiaEnc As Object
		Dim Ind As Boolean
		Dim PartPAT, Vinc5SM, VincAc5SM As String
		'------------------------------------------------------------------------
		
		On Error GoTo Trata_Erro
		
		' The three counters are advanced before any check that can fail, so a call that returns
		' -1 still consumes a sequence number and a prefix number.
		vrRegDisq = vrRegDisq + 1
		vrNrSeq = vrNrSeq + 1
		iNroPrefixo = iNroPrefixo + 1
		
		' Group data is looked up only for rows whose raiCodGRPS is nonzero. A -1 from fPesqGrp
		' aborts the record before any Reg1 field is written.
		If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
			RetPesq = fPesqGrp(VBLibrary.VB6SpecialMethods.ByVal6(dsetrai.Fields("raiCodGRPS").Value))
			If RetPesq = -1 Then
				fGeraReg1 = -1
				Exit Function
			End If
		End If
		
		' The sequence counter is zero-padded to six digits. For example, vrNrSeq = 7 gives
		' "000007".
		Reg1.Rais01NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "000000")
		'------------------------------------------------------------------------------
		'  CGC da Empresa no OPCEM
		'------------------------------------------------------------------------------
		
		If opTpProc(0).Value Then
			' In company mode, empTipoEmpresa "1" selects the full CGC. Any other value selects
			' the CEI number. Either is padded to 14 digits.
			If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
				Reg1.Rais01Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
			Else
				Reg1.Rais01Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
			End If
		Else
			' In branch mode, a CGC that is null or blank after Trim falls back to the CEI number.
			' Rais01TpInsc is decided later by the same test, so the two fields stay consistent.
			If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
				If Trim(dsetrai.Fields("filCGCCompleto").Value) <> vbNullString Then
					Reg1.Rais01Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
				Else
					Reg1.Rais01Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
				End If
			Else
				Reg1.Rais01Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
			End If
		End If
		
		' InscrFilial keeps the formatted 14-digit inscription after this function returns.
		InscrFilial = Reg1.Rais01Cgc.Value
		
		' The prefix counter is padded to two digits. For example, iNroPrefixo = 3 gives "03".
		Reg1.Rais01Prefixo.Value = VBLibrary.VB6Methods.Format6(iNroPrefixo, "00")
		'------------------------------------------------------------------------------
		'  Tipo do Registro
		'------------------------------------------------------------------------------
		Reg1.Rais01Tipo.Value = "1"
		'------------------------------------------------------------------------------
		'  Razao Social da Empresa
		'------------------------------------------------------------------------------
		If opTpProc(0).Value Then
			' A null name becomes 52 spaces. A non-null name is passed through CR_fEliminaAcentos
			' and is not padded or cut to 52 here.
			If IsDBNull(dsetrai.Fields("empRazaoSocial").Value) Then
				Reg1.Rais01NomEmp.Value = Space(52)
			Else
				Reg1.Rais01NomEmp.Value = CR77Lib.oLib.CR_fEliminaAcentos(dsetrai.Fields("empRazaoSocial").Value, True)
			End If
		Else
			If IsDBNull(dsetrai.Fields("filNomeFilial").Value) Then
				Reg1.Rais01NomEmp.Value = Space(52)
			Else
				Reg1.Rais01NomEmp.Value = CR77Lib.oLib.CR_fEliminaAcentos(dsetrai.Fields("filNomeFilial").Value, True)
			End If
		End If
		'------------------------------------------------------------------------------
		'  Endereco da Empresa
		'------------------------------------------------------------------------------
		If dsetrai.Fields("raiCodGRPS").Value = 0 Then
			If IsDBNull(dsetrai.Fields("filEndRua").Value) Then
				Reg1.Rais01Endereco.Value = Space(40)
			Else
				' The street text is the value returned by CR_fGetCodPteCarac for table "TPLOGRAD"
				' and the filCodTipoLogradouro code, then a space, then the trimmed street. The ""
				' & prefix turns a null code into empty text before the call.
				Reg1.Rais01Endereco.Value = CR77Lib.oLib.CR_fEliminaAcentos(CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetrai.Fields("filCodTipoLogradouro").Value, 0) & " " & Trim("" & dsetrai.Fields("filEndRua").Value), True)
			End If
			'------------------------------------------------------------------------------
			If IsDBNull(dsetrai.Fields("filEndNumero").Value) Then
				Reg1.Rais01EndNroResp.Value = VBLibrary.VB6Methods.String6(6, "0")
			Else
				' Left-padding with six zeros and keeping the rightmost six characters fixes the
				' width at six. For example, "12" becomes "000012", and "1234567" keeps only
				' "234567".
				Reg1.Rais01EndNroResp.Value = Microsoft.VisualBasic.Right("000000" & Trim("" & dsetrai.Fields("filEndNumero").Value), 6)
			End If
			'------------------------------------------------------------------------------
			If IsDBNull(dsetrai.Fields("filEndComplem").Value) Then
				Reg1.Rais01EndComplResp.Value = Space(21)
			Else
				Reg1.Rais01EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos("" & dsetrai.Fields("filEndComplem").Value, True)
			End If
			'------------------------------------------------------------------------------
			If IsDBNull(dsetrai.Fields("filEndBairro").Value) Then
				Reg1.Rais01Bairro.Value = Space(19)
			Else
				Reg1.Rais01Bairro.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim("" & dsetrai.Fields("filEndBairro").Value), True)
			End If
			'------------------------------------------------------------------------------
			If IsDBNull(dsetrai.Fields("filEndCEP").Value) Then
				Reg1.Rais01Cep.Value = VBLibrary.VB6Methods.String6(8, "0")
			Else
				' Null CEP, municipality code and similar fields become all zeros at their field
				' width. Non-null ones are trimmed and padded with Format6. For example, CEP
				' 1310100 becomes "01310100".
				Reg1.Rais01Cep.Value = VBLibrary.VB6Methods.Format6(Trim(dsetrai.Fields("filEndCEP").Value), "00000000")
			End If
			'------------------------------------------------------------------------------
			If IsDBNull(dsetrai.Fields("filCodMunIBGE").Value) Then
				Reg1.Rais01CdMun.Value = VBLibrary.VB6Methods.String6(7, "0")
			Else
				Reg1.Rais01CdMun.Value = VBLibrary.VB6Methods.Format6(Trim(dsetrai.Fields("filCodMunIBGE").Value), "0000000")
			End If
			'------------------------------------------------------------------------------
			If IsDBNull(dsetrai.Fields("filEndCidade").Value) Then
				Reg1.Rais01Munic.Value = Space(30)
			Else
				Reg1.Rais01Munic.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim("" & dsetrai.Fields("filEndCidade").Value), True)
			End If
			'------------------------------------------------------------------------------
			If IsDBNull(dsetrai.Fields("filEndEstado").Value) Then
				Reg1.Rais01UF.Value = Space(2)
			Else
				' The state value is trimmed but not padded. A one-character value makes the whole
				' record one character shorter.
				Reg1.Rais01UF.Value = Trim("" & dsetrai.Fields("filEndEstado").Value)
			End If
			'------------------------------------------------------------------------------
			vlTel = Trim("" & dsetrai.Fields("filTelefone").Value)
			' The phone must have the form area-hyphen-number with both parts numeric. Otherwise
			' message 374 is shown and the record is not built. A null filTelefone is read as
			' empty text and also gets message 374.
			i = InStr(vlTel, "-")
			' InStr returns 0 when there is no hyphen. Otherwise i is the hyphen's position, used
			' to split the text.
			If i = 0 Then
				Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
				fGeraReg1 = -1
				Exit Function
			End If
			If Not VBLibrary.VB6Methods.IsNumeric6(Mid(vlTel, 1, i - 1)) Then
				Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
				fGeraReg1 = -1
				Exit Function
			End If
			' Mid with length Len6(vlTel) takes everything after the hyphen. That length is never
			' shorter than what remains.
			If Not VBLibrary.VB6Methods.IsNumeric6(Mid(vlTel, i + 1, VBLibrary.VB6Methods.Len6(vlTel))) Then
				Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
				fGeraReg1 = -1
				Exit Function
			End If
			' DDDTelefone and NroTelefone are module-level. For example, "11-34567890" gives i =
			' 3, DDD "11" and number "34567890".
			DDDTelefone = Mid(vlTel, 1, i - 1)
			NroTelefone = Mid(vlTel, i + 1, VBLibrary.VB6Methods.Len6(vlTel))
			' Only the last two digits of a longer area code are kept. For example, "011" becomes
			' "11". The phone number itself goes into the record untrimmed and unpadded.
			If VBLibrary.VB6Methods.Len6(DDDTelefone) > 2 Then
				Reg1.Rais01DDDTelFax.Value = Microsoft.VisualBasic.Right(DDDTelefone, 2)
			Else
				Reg1.Rais01DDDTelFax.Value = DDDTelefone
			End If
			Reg1.Rais01NroTelFax.Value = NroTelefone
		Else
			' The group branch has no null test, since these are strings. A blank value after Trim
			' gets the same spaces or zeros as a null branch column does in the other branch.
			If Trim(rua) = vbNullString Then
				Reg1.Rais01Endereco.Value = Space(40)
			Else
				Reg1.Rais01Endereco.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim(rua), True)
			End If
			'------------------------------------------------------------------------------
			If Trim(numero) = vbNullString Then
				Reg1.Rais01EndNroResp.Value = VBLibrary.VB6Methods.String6(6, "0")
			Else
				Reg1.Rais01EndNroResp.Value = Microsoft.VisualBasic.Right("000000" & Trim(numero), 6)
			End If
			'------------------------------------------------------------------------------
			If Trim(complem) = vbNullString Then
				Reg1.Rais01EndComplResp.Value = Space(21)
			Else
				Reg1.Rais01EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(complem, True)
			End If
			'------------------------------------------------------------------------------
			If Trim(bairro) = vbNullString Then
				Reg1.Rais01Bairro.Value = Space(19)
			Else
				Reg1.Rais01Bairro.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim(bairro), True)
			End If
			'------------------------------------------------------------------------------
			If Trim(cep) = vbNullString Then
				Reg1.Rais01Cep.Value = VBLibrary.VB6Methods.String6(8, "0")
			Else
				Reg1.Rais01Cep.Value = VBLibrary.VB6Methods.Format6(Trim(cep), "00000000")
			End If
			'------------------------------------------------------------------------------
			If Trim(cdmunic) = vbNullString Then
				Reg1.Rais01CdMun.Value = VBLibrary.VB6Methods.String6(7, "0")
			Else
				Reg1.Rais01CdMun.Value = VBLibrary.VB6Methods.Format6(Trim(cdmunic), "0000000")
			End If
			'------------------------------------------------------------------------------
			If Trim(cidade) = vbNullString Then
				Reg1.Rais01Munic.Value = Space(30)
			Else
				Reg1.Rais01Munic.Value = CR77Lib.oLib.CR_fEliminaAcentos(Trim(cidade), True)
			End If
			'------------------------------------------------------------------------------
			If Trim(estado) = vbNullString Then
				Reg1.Rais01UF.Value = Space(2)
			Else
				Reg1.Rais01UF.Value = Trim(estado)
			End If
			'------------------------------------------------------------------------------
			If VBLibrary.VB6Methods.Len6(DDDTelefoneGrp) > 2 Then
				Reg1.Rais01DDDTelFax.Value = Microsoft.VisualBasic.Right(DDDTelefoneGrp, 2)
			Else
				Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp
			End If
			Reg1.Rais01NroTelFax.Value = NroTelefoneGrp
		End If
		' fPesqParGrp must run before the activity, legal-nature, PAT, percentage, union and
		' closing fields below. Those read the grp* and gpr* values in the group case.
		If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
			RetPesq = fPesqParGrp(VBLibrary.VB6SpecialMethods.ByVal6(dsetrai.Fields("raiCodGRPS").Value))
			If RetPesq = -1 Then
				fGeraReg1 = -1
				Exit Function
			End If
		End If
		' Linear search of vtFil for the row's FilNroFilial. On a match, i is left at that index,
		' and every later vtPrFil(i, n) read uses it as the branch's parameter row.
		For i = 1 To NroFil
			If vtFil(i) = dsetrai.Fields("FilNroFilial").Value Then Exit For
		Next 
		' The e-mail is taken from column 6 of the branch parameter row, trimmed. It is not
		' padded.
		Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(i, 6))
		If dsetrai.Fields("raiCodGRPS").Value = 0 Then
			'------------------------------------------------------------------------------
			'  Atividade economica
			'------------------------------------------------------------------------------
			Reg1.Rais01Ativ.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 2)), "0000000")
			'------------------------------------------------------------------------------
			'  Natureza juridica
			'------------------------------------------------------------------------------
			Reg1.Rais01Nat.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 1)), "0000")
			'------------------------------------------------------------------------------
			'  Numero proprietario
			'------------------------------------------------------------------------------
			Reg1.Rais01Prop.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 3)), "00")
			'------------------------------------------------------------------------------
			'  Mes data base
			'------------------------------------------------------------------------------
			Reg1.Rais01DtBase.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 4)), "00")
		Else
			' For a group, each of these four fields takes the group value when it is non-blank.
			' Otherwise it falls back to the same vtPrFil column used for plain branches.
			If Trim(grpAtivEcon) <> vbNullString Then
				Reg1.Rais01Ativ.Value = VBLibrary.VB6Methods.Format6(Trim(grpAtivEcon), "0000000")
			Else
				Reg1.Rais01Ativ.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 2)), "0000000")
			End If
			'------------------------------------------------------------------------------
			'  Natureza juridica
			'------------------------------------------------------------------------------
			If Trim(grpNatJurid) <> vbNullString Then
				Reg1.Rais01Nat.Value = VBLibrary.VB6Methods.Format6(Trim(grpNatJurid), "0000")
			Else
				Reg1.Rais01Nat.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 1)), "0000")
			End If
			'------------------------------------------------------------------------------
			'  Numero proprietario
			'------------------------------------------------------------------------------
			If Trim(grpNroProp) <> vbNullString Then
				Reg1.Rais01Prop.Value = VBLibrary.VB6Methods.Format6(Trim(grpNroProp), "00")
			Else
				Reg1.Rais01Prop.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 3)), "00")
			End If
			'------------------------------------------------------------------------------
			'  Mes data base
			'------------------------------------------------------------------------------
			If Trim(grpMesDtBase) <> vbNullString Then
				Reg1.Rais01DtBase.Value = VBLibrary.VB6Methods.Format6(Trim(grpMesDtBase), "00")
			Else
				Reg1.Rais01DtBase.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 4)), "00")
			End If
		End If
		'------------------------------------------------------------------------------
		'  Tipo de inscricao
		'------------------------------------------------------------------------------
		If opTpProc(0).Value Then
			' With Option Strict Off, the trimmed text is compared to the number 1. "1" and "01"
			' both yield inscription type "1", and anything else yields "3".
			If Trim(dsetrai.Fields("empTipoEmpresa").Value) = 1 Then
				Reg1.Rais01TpInsc.Value = "1"
			Else
				Reg1.Rais01TpInsc.Value = "3"
			End If
		Else
			If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
				If Trim(dsetrai.Fields("filCGCCompleto").Value) <> vbNullString Then
					Reg1.Rais01TpInsc.Value = "1"
				Else
					Reg1.Rais01TpInsc.Value = "3"
				End If
			Else
				Reg1.Rais01TpInsc.Value = "3"
			End If
		End If
		'------------------------------------------------------------------------------
		'  Tipo da RAIS
		'------------------------------------------------------------------------------
		If dsetrai.Fields("raiNegativa").Value = 0 Then
			Reg1.Rais01TpRAIS.Value = "0"
		Else
			Reg1.Rais01TpRAIS.Value = "1"
		End If
		'------------------------------------------------------------------------------
		'  Preenchido com 00
		'------------------------------------------------------------------------------
		Reg1.Rais01Fill00.Value = "00"
		'------------------------------------------------------------------------------
		'  Inscricao vinculada (CGC anterior)
		'------------------------------------------------------------------------------
		If dsetrai.Fields("raiInscrVinc").Value = VBLibrary.VB6Methods.String6(14, "0") Then
			Reg1.Rais01CgcAnt.Value = VBLibrary.VB6Methods.String6(12, "0")
		Else
			Reg1.Rais01CgcAnt.Value = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Left(dsetrai.Fields("raiInscrVinc").Value, 12), "000000000000")
		End If
		'------------------------------------------------------------------------------
		'  Ano base
		'------------------------------------------------------------------------------
		Reg1.Rais01AnoBase.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
		'------------------------------------------------------------------------------
		'  Indicador de porte da empresa
		'------------------------------------------------------------------------------
		If UCase(vtPrFil(i, 12)) = "S" Then
			Reg1.Rais01IndPorte.Value = "1"
		ElseIf UCase(vtPrFil(i, 13)) = "S" Then 
			Reg1.Rais01IndPorte.Value = "2"
		ElseIf UCase(vtPrFil(i, 34)) = "S" Then 
			Reg1.Rais01IndPorte.Value = "4"
		Else
			Reg1.Rais01IndPorte.Value = "3"
		End If
		'------------------------------------------------------------------------------
		'  Indica 1 se for optante pelo simples
		'------------------------------------------------------------------------------
		If UCase(vtPrFil(i, 14)) = "S" Then
			Reg1.Rais01Simples.Value = "1"
		Else
			Reg1.Rais01Simples.Value = "2"
		End If
		'------------------------------------------------------------------------------
		'  Participacao PAT
		'------------------------------------------------------------------------------
		If dsetrai.Fields("raiCodGRPS").Value = 0 Then
			If UCase(vtPrFil(i, 11)) = "S" Then
				Reg1.Rais01PartPAT.Value = "1"
			Else
				Reg1.Rais01PartPAT.Value = "2"
			End If
		Else
			' A non-blank group value overrides column 11. A group value other than "S" gives "2"
			' even when column 11 is "S".
			If Trim(grpPartPAT) <> vbNullString Then
				If UCase(grpPartPAT) = "S" Then
					Reg1.Rais01PartPAT.Value = "1"
				Else
					Reg1.Rais01PartPAT.Value = "2"
				End If
			ElseIf UCase(vtPrFil(i, 11)) = "S" Then 
				Reg1.Rais01PartPAT.Value = "1"
			Else
				Reg1.Rais01PartPAT.Value = "2"
			End If
		End If
		
		' These locals restart empty on each call. An empty or non-numeric source leaves them
		' empty, which sends the code below into the vtVincRais search.
		PartPAT = vbNullString
		Vinc5SM = vbNullString
		VincAc5SM = vbNullString
		If dsetrai.Fields("raiCodGRPS").Value = 0 Then
			PartPAT = UCase(vtPrFil(i, 11))
			' The IsNumeric6 test is applied to the untrimmed column, and the trimmed value is
			' formatted. For example, "25" gives "000025".
			If VBLibrary.VB6Methods.IsNumeric6(vtPrFil(i, 15)) Then Vinc5SM = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 15)), "000000")
			If VBLibrary.VB6Methods.IsNumeric6(vtPrFil(i, 16)) Then VincAc5SM = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 16)), "000000")
		Else
			If Trim(grpPartPAT) <> vbNullString Then
				If UCase(Trim(grpPartPAT)) = "S" Then
					PartPAT = "S"
				Else
					PartPAT = "N"
				End If
			Else
				PartPAT = UCase(vtPrFil(i, 11))
			End If
			If VBLibrary.VB6Methods.IsNumeric6(grpVinc5SM) Then Vinc5SM = VBLibrary.VB6Methods.Format6(Trim(grpVinc5SM), "000000")
			If VBLibrary.VB6Methods.IsNumeric6(grpVincAc5SM) Then VincAc5SM = VBLibrary.VB6Methods.Format6(Trim(grpVincAc5SM), "000000")
		End If
		
		' The two counts are filled only when PartPAT is "S". The rule is: a numeric parameter
		' value first; else the vtVincRais entry whose FilialPrinc and InscrVinc both match
		' raiNroFilial and raiInscrVinc; else six zeros.
		If PartPAT = "S" Then
			If VBLibrary.VB6Methods.IsNumeric6(Vinc5SM) Then
				Reg1.Rais01Vinc5SM.Value = VBLibrary.VB6Methods.Format6(Trim(Vinc5SM), "000000")
			Else
				Ind = False
				' The search runs from index 0 to UBound6 of vtVincRais. Exit For leaves j at the
				' first matching entry, which is then read below.
				For j = 0 To VBLibrary.VB6ArrayMethods.UBound6(vtVincRais, 1)
					If CBool(vtVincRais(j).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And vtVincRais(j).InscrVinc = dsetrai.Fields("raiInscrVinc").Value) Then
						Ind = True
						Exit For
					End If
				Next 
				If Not Ind Then
					Reg1.Rais01Vinc5SM.Value = VBLibrary.VB6Methods.String6(6, "0")
				Else
					Reg1.Rais01Vinc5SM.Value = VBLibrary.VB6Methods.Format6(vtVincRais(j).Vinc5SM, "000000")
				End If
			End If
			If VBLibrary.VB6Methods.IsNumeric6(VincAc5SM) Then
				Reg1.Rais01VincAc5SM.Value = VBLibrary.VB6Methods.Format6(Trim(VincAc5SM), "000000")
			Else
				Ind = False
				' This search is a separate copy of the one above, with the same matching rule.
				' Each count can come from a different source. For example, Vinc5SM can come from
				' the parameters while VincAc5SM comes from vtVincRais.
				For j = 0 To VBLibrary.VB6ArrayMethods.UBound6(vtVincRais, 1)
					If CBool(vtVincRais(j).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And vtVincRais(j).InscrVinc = dsetrai.Fields("raiInscrVinc").Value) Then
						Ind = True
						Exit For
					End If
				Next 
				If Not Ind Then
					Reg1.Rais01VincAc5SM.Value = VBLibrary.VB6Methods.String6(6, "0")
				Else
					Reg1.Rais01VincAc5SM.Value = VBLibrary.VB6Methods.Format6(vtVincRais(j).VincAc5SM, "000000")
				End If
			End If
		Else
			' When PAT participation is not "S", both counts are written as six zeros, whatever
			' the sources hold.
			Reg1.Rais01Vinc5SM.Value = VBLibrary.VB6Methods.String6(6, "0")
			Reg1.Rais01VincAc5SM.Value = VBLibrary.VB6Methods.String6(6, "0")
		End If
		'------------------------------------------------------------------------------
		'  Percentuais do PAT por modalidade de atendimento
		'------------------------------------------------------------------------------
		If dsetrai.Fields("raiCodGRPS").Value = 0 Then
			' Blank percentage columns are written back into vtPrFil as 0, so the field comes out
			' as "000". The shared table is changed, and later reads of this branch's row see 0,
			' not blank.
			If Trim(vtPrFil(i, 17)) = vbNullString Then
				vtPrFil(i, 17) = 0
			End If
			If Trim(vtPrFil(i, 18)) = vbNullString Then
				vtPrFil(i, 18) = 0
			End If
			If Trim(vtPrFil(i, 19)) = vbNullString Then
				vtPrFil(i, 19) = 0
			End If
			If Trim(vtPrFil(i, 20)) = vbNullString Then
				vtPrFil(i, 20) = 0
			End If
			If Trim(vtPrFil(i, 21)) = vbNullString Then
				vtPrFil(i, 21) = 0
			End If
			If Trim(vtPrFil(i, 22)) = vbNullString Then
				vtPrFil(i, 22) = 0
			End If
			' Each of the six PAT percentages is padded to three digits. For example, 40 gives
			' "040".
			Reg1.Rais01PorcServProprio.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 17)), "000")
			Reg1.Rais01PorcAdmCozinha.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 18)), "000")
			Reg1.Rais01PorcRefConvenio.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 19)), "000")
			Reg1.Rais01PorcRefTransp.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 20)), "000")
			Reg1.Rais01PorcCestaAlim.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 21)), "000")
			Reg1.Rais01PorcAlimConvenio.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 22)), "000")
			'------------------------------------------------------------------------------
			'  CNPJ DO SINDICATO E VALOR DAS CONTRIBUICOES
			'------------------------------------------------------------------------------
			If Trim(vtPrFil(i, 25)) = vbNullString Then
				vtPrFil(i, 25) = 0
			End If
			If Trim(vtPrFil(i, 26)) = vbNullString Then
				vtPrFil(i, 26) = 0
			Else
				vtPrFil(i, 26) = fSoNumeros(vtPrFil(i, 26))
			End If
			If Trim(vtPrFil(i, 27)) = vbNullString Then
				vtPrFil(i, 27) = 0
			End If
			If Trim(vtPrFil(i, 28)) = vbNullString Then
				vtPrFil(i, 28) = 0
			Else
				vtPrFil(i, 28) = fSoNumeros(vtPrFil(i, 28))
			End If
			If Trim(vtPrFil(i, 29)) = vbNullString Then
				vtPrFil(i, 29) = 0
			End If
			If Trim(vtPrFil(i, 30)) = vbNullString Then
				vtPrFil(i, 30) = 0
			Else
				vtPrFil(i, 30) = fSoNumeros(vtPrFil(i, 30))
			End If
			If Trim(vtPrFil(i, 31)) = vbNullString Then
				vtPrFil(i, 31) = 0
			End If
			If Trim(vtPrFil(i, 32)) = vbNullString Then
				vtPrFil(i, 32) = 0
			Else
				vtPrFil(i, 32) = fSoNumeros(vtPrFil(i, 32))
			End If
			' The four CNPJ/value pairs are written as 14-digit and 9-digit fields, in the order
			' association, union, assistance, confederation.
			Reg1.Rais01CNPJSindPatrContrAssoc.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 25)), "00000000000000")
			Reg1.Rais01ValorSindPatrContrAssoc.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 26)), "000000000")
			Reg1.Rais01CNPJSindPatrContrSind.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 27)), "00000000000000")
			Reg1.Rais01ValorSindPatrContrSind.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 28)), "000000000")
			Reg1.Rais01CNPJSindPatrContrAssist.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 29)), "00000000000000")
			Reg1.Rais01ValorSindPatrContrAssist.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 30)), "000000000")
			Reg1.Rais01CNPJSindPatrContrConfed.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 31)), "00000000000000")
			Reg1.Rais01ValorSindPatrContrConfed.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 32)), "000000000")
		Else
			' The group case uses the same blank-to-0 rule, but the zeros are written back into
			' module-level grp* variables, which persist for later calls.
			If Trim(grpPorcServProp) = vbNullString Then
				grpPorcServProp = 0
			End If
			'------------------------------------------------------------------------
			If Trim(grpPorcAdmCozinha) = vbNullString Then
				grpPorcAdmCozinha = 0
			End If
			'------------------------------------------------------------------------
			If Trim(grpPorcRefConv) = vbNullString Then
				grpPorcRefConv = 0
			End If
			'------------------------------------------------------------------------
			If Trim(grpPorcRefTransp) = vbNullString Then
				grpPorcRefTransp = 0
			End If
			'------------------------------------------------------------------------
			If Trim(grpPorcCestaAlim) = vbNullString Then
				grpPorcCestaAlim = 0
			End If
			'------------------------------------------------------------------------
			If Trim(grpPorcAlimConv) = vbNullString Then
				grpPorcAlimConv = 0
			End If
			'------------------------------------------------------------------------
			Reg1.Rais01PorcServProprio.Value = VBLibrary.VB6Methods.Format6(Trim(grpPorcServProp), "000")
			Reg1.Rais01PorcAdmCozinha.Value = VBLibrary.VB6Methods.Format6(Trim(grpPorcAdmCozinha), "000")
			Reg1.Rais01PorcRefConvenio.Value = VBLibrary.VB6Methods.Format6(Trim(grpPorcRefConv), "000")
			Reg1.Rais01PorcRefTransp.Value = VBLibrary.VB6Methods.Format6(Trim(grpPorcRefTransp), "000")
			Reg1.Rais01PorcCestaAlim.Value = VBLibrary.VB6Methods.Format6(Trim(grpPorcCestaAlim), "000")
			Reg1.Rais01PorcAlimConvenio.Value = VBLibrary.VB6Methods.Format6(Trim(grpPorcAlimConv), "000")
			'------------------------------------------------------------------------------
			'  CNPJ DO SINDICATO E VALOR DAS CONTRIBUICOES
			'------------------------------------------------------------------------------
			If Trim(grpCNPJSindPatrContrAssoc) = vbNullString Then
				grpCNPJSindPatrContrAssoc = 0
			End If
			'------------------------------------------------------------------------
			If Trim(gprValorSindPatrContrAssoc) = vbNullString Then
				gprValorSindPatrContrAssoc = 0
			Else
				gprValorSindPatrContrAssoc = fSoNumeros(gprValorSindPatrContrAssoc)
			End If
			'------------------------------------------------------------------------
			If Trim(gprCNPJSindPatrContrSind) = vbNullString Then
				gprCNPJSindPatrContrSind = 0
			End If
			'------------------------------------------------------------------------
			If Trim(gprValorSindPatrContrSind) = vbNullString Then
				gprValorSindPatrContrSind = 0
			Else
				gprValorSindPatrContrSind = fSoNumeros(gprValorSindPatrContrSind)
			End If
			'------------------------------------------------------------------------
			If Trim(gprCNPJSindPatrContrAssist) = vbNullString Then
				gprCNPJSindPatrContrAssist = 0
			End If
			'------------------------------------------------------------------------
			If Trim(gprValorSindPatrContrAssist) = vbNullString Then
				gprValorSindPatrContrAssist = 0
			Else
				gprValorSindPatrContrAssist = fSoNumeros(gprValorSindPatrContrAssist)
			End If
			'------------------------------------------------------------------------
			If Trim(gprCNPJSindPatrContrConfed) = vbNullString Then
				gprCNPJSindPatrContrConfed = 0
			End If
			'------------------------------------------------------------------------
			If Trim(gprValorSindPatrContrConfed) = vbNullString Then
				gprValorSindPatrContrConfed = 0
			Else
				gprValorSindPatrContrConfed = fSoNumeros(gprValorSindPatrContrConfed)
			End If
			'------------------------------------------------------------------------
			Reg1.Rais01CNPJSindPatrContrAssoc.Value = VBLibrary.VB6Methods.Format6(Trim(grpCNPJSindPatrContrAssoc), "00000000000000")
			Reg1.Rais01ValorSindPatrContrAssoc.Value = VBLibrary.VB6Methods.Format6(Trim(gprValorSindPatrContrAssoc), "000000000")
			Reg1.Rais01CNPJSindPatrContrSind.Value = VBLibrary.VB6Methods.Format6(Trim(gprCNPJSindPatrContrSind), "00000000000000")
			Reg1.Rais01ValorSindPatrContrSind.Value = VBLibrary.VB6Methods.Format6(Trim(gprValorSindPatrContrSind), "000000000")
			Reg1.Rais01CNPJSindPatrContrAssist.Value = VBLibrary.VB6Methods.Format6(Trim(gprCNPJSindPatrContrAssist), "00000000000000")
			Reg1.Rais01ValorSindPatrContrAssist.Value = VBLibrary.VB6Methods.Format6(Trim(gprValorSindPatrContrAssist), "000000000")
			Reg1.Rais01CNPJSindPatrContrConfed.Value = VBLibrary.VB6Methods.Format6(Trim(gprCNPJSindPatrContrConfed), "00000000000000")
			Reg1.Rais01ValorSindPatrContrConfed.Value = VBLibrary.VB6Methods.Format6(Trim(gprValorSindPatrContrConfed), "000000000")
		End If
		'------------------------------------------------------------------------------
		'  Ind Encerramento / Data Encerramento
		'------------------------------------------------------------------------------
		If dsetrai.Fields("raiCodGRPS").Value = 0 Then
			' A closing flag of "S" writes "1" plus the date as DDMMYYYY, eight digits. A closing
			' value that fails IsDate6 gives eight zeros. A flag that is not "S" writes "2" and
			' eight zeros.
			If UCase(vtPrFil(i, 23)) = "S" Then
				Reg1.Rais01IndEncerr.Value = "1"
				If Not VBLibrary.VB6Methods.IsDate6(vtPrFil(i, 24)) Then
					Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.String6(8, "0")
				Else
					DiaEnc = VBLibrary.VB6Methods.CDate6(vtPrFil(i, 24))
					Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.Format6(Day(CDate(DiaEnc)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(DiaEnc)), "00") & VBLibrary.VB6Methods.Format6(Year(CDate(DiaEnc)), "0000")
				End If
			Else
				Reg1.Rais01IndEncerr.Value = "2"
				Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.String6(8, "0")
			End If
		Else
			' In the group case, a non-blank grpIndEncer decides the flag. The closing date is
			' still read from the branch's vtPrFil column 24.
			If Trim(grpIndEncer) <> vbNullString Then
				If UCase(Trim(grpIndEncer)) = "S" Then
					Reg1.Rais01IndEncerr.Value = "1"
					If Not VBLibrary.VB6Methods.IsDate6(vtPrFil(i, 24)) Then
						Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.String6(8, "0")
					Else
						DiaEnc = VBLibrary.VB6Methods.CDate6(vtPrFil(i, 24))
						Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.Format6(Day(CDate(DiaEnc)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(DiaEnc)), "00") & VBLibrary.VB6Methods.Format6(Year(CDate(DiaEnc)), "0000")
					End If
				Else
					Reg1.Rais01IndEncerr.Value = "2"
					Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.String6(8, "0")
				End If
			ElseIf UCase(vtPrFil(i, 23)) = "S" Then 
				Reg1.Rais01IndEncerr.Value = "1"
				If Not VBLibrary.VB6Methods.IsDate6(vtPrFil(i, 24)) Then
					Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.String6(8, "0")
				Else
					DiaEnc = VBLibrary.VB6Methods.CDate6(vtPrFil(i, 24))
					Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.Format6(Day(CDate(DiaEnc)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(DiaEnc)), "00") & VBLibrary.VB6Methods.Format6(Year(CDate(DiaEnc)), "0000")
				End If
			Else
				Reg1.Rais01IndEncerr.Value = "2"
				Reg1.Rais01DataEncerr.Value = VBLibrary.VB6Methods.String6(8, "0")
			End If
		End If
		'------------------------------------------------------------------------------
		'  Indicador se alguma das filiais manteve-se em atividade
		'------------------------------------------------------------------------------
		If dsetrai.Fields("raiCodGRPS").Value = 0 Then
			' Column 33 "S" writes "1". Anything else writes "2".
			If UCase(vtPrFil(i, 33)) = "S" Then
				Reg1.Rais01Atividade.Value = "1"
			Else
				Reg1.Rais01Atividade.Value = "2"
			End If
		Else
			' A non-blank group activity setting decides this field; column 33 is read only when
			' it is blank.
			If Trim(gprAtividade) <> vbNullString Then
				If UCase(Trim(gprAtividade)) = "S" Then
					Reg1.Rais01Atividade.Value = "1"
				Else
					Reg1.Rais01Atividade.Value = "2"
				End If
			ElseIf UCase(vtPrFil(i, 33)) = "S" Then 
				Reg1.Rais01Atividade.Value = "1"
			Else
				Reg1.Rais01Atividade.Value = "2"
			End If
		End If
		'------------------------------------------------------------------------------
		'  CNPJ da Centralizadora para registro de contribuicao associativa
		'------------------------------------------------------------------------------
		If Trim(vtPrFil(i, 7)) = vbNullString Then
			Reg1.Rais01CNPJCentralizadora.Value = VBLibrary.VB6Methods.String6(14, "0")
			Reg1.Rais01IdCentralPgContrSind.Value = "2"
		Else
			Reg1.Rais01CNPJCentralizadora.Value = VBLibrary.VB6Methods.Format6(Trim(vtPrFil(i, 7)), "00000000000000")
			Reg1.Rais01IdCentralPgContrSind.Value = "1"
		End If
		'------------------------------------------------------------------------------
		'  Indica sindicalizada
		'------------------------------------------------------------------------------
		Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(i, 8))
		'------------------------------------------------------------------------------
		'  Preencher com branco
		'------------------------------------------------------------------------------
		Reg1.Rais01Fill01.Value = Space(90)
		'------------------------------------------------------------------------------
		'  Preencher com branco
		'------------------------------------------------------------------------------
		Reg1.Rais01UsoEmpr.Value = Space(11)
		'------------------------------------------------------------------------------
		'  Tipo de posicao
		'------------------------------------------------------------------------------
		Reg1.Rais01UltPos.Value = "1"
		'------------------------------------------------------------------------------
		'  Concatenacao dos campos para montar o texto do registro
		'------------------------------------------------------------------------------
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
		Reg1Tx = Reg1Tx & Reg1.Rais01Fill01.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01UsoEmpr.Value
		Reg1Tx = Reg1Tx & Reg1.Rais01UltPos.Value
		'------------------------------------------------------------------------------
		RsFun = fGravaRAIS(1)
		If RsFun = -1 Then
			fGeraReg1 = -1
			Exit Function
		End If
		' UltTipo is set only after a successful write, so it records that the last line written
		' was type 1.
		UltTipo = 1
		fGeraReg1 = False
		Exit Function
		
Trata_Erro: 
		' The error text names the branch by FilNroFilial. The value returned by CR_TrataErros
		' chooses how execution goes on.
		Resp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-1 Filial: " & dsetrai.Fields("FilNroFilial").Value)
		Select Case Resp
			Case 4 'TenteNovamente:
				' Resume runs the failing statement again. Resume Next continues with the
				' statement after it. Neither reaches the -1 assignment below.
				Resume 
			Case 5 '"Pular":
				Resume Next
		End Select
		' Any other choice from the handler ends the function with -1.
		fGeraReg1 = -1
	End Function
End Class
