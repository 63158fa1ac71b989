' Builds one type-1 record of the RAIS file for the current row of dsetrai. It fills each field of
' Reg1 as fixed-width text, joins the fields in layout order into Reg1Tx and passes the result to
' fGravaRAIS(1). Values come from three places: the dataset row, the branch parameter table
' vtPrFil (whose row is found by matching FilNroFilial in vtFil), and, when raiCodGRPS is nonzero,
' group-level module fields that override branch values when they are non-blank. The shared
' counters vrRegDisq, vrNrSeq and iNroPrefixo advance at the start of every call. UltTipo becomes
' 1 only after a successful write.
Imports VBLibrary

Partial Class f77Rais2014
    Inherits VB6Form

    ''' <summary>
    ''' Returns 0 after the record is written. Returns -1 when the group lookup fails, when the
    ''' branch phone fails validation, when the write fails, or when the error handler does not
    ''' choose to resume.
    ''' </summary>
    Private Function fGeraReg1() As Short
        '************************************************************************
        ' Gera o Reg 1 da Rais
        '************************************************************************
        Dim iCodGrps As Short
        ' Holds the result of fPesqGrp only so that -1 can abort the record.
        Dim RetPesq As Short
        Dim iResp As Short
        ' Holds the fPesqParGrp result only long enough to test it for -1. The search loop then
        ' reuses it as the row index into vtFil and vtPrFil.
        Dim iPosFil As Short
        Dim icTelef As String
        ' Position of the hyphen inside the phone text, not a phone number.
        Dim iNroTelefone As Short
        Dim vlPartPAT As String
        Dim vlVinc5SM As String
        Dim vlVincAc5SM As String
        Dim iPosVinc As Short
        Dim lAchouVinc As Boolean
        ' Closing date converted from vtPrFil column 24; it is read only through Day, Month and
        ' Year.
        Dim vDtEncer As Object

' Any runtime error below jumps to ErrTrata, where oErr decides whether to retry, skip or fail.
On Error GoTo ErrTrata

        ' Counters are incremented before any validation, so a record that later returns -1 still
        ' uses up a sequence number and a prefix. For example, vrNrSeq = 42 becomes "000042"
        ' below.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1
        iNroPrefixo = iNroPrefixo + 1

        ' A nonzero group code sends the lookup to fPesqGrp; -1 aborts before any field is filled.
        ' The Else branches further down read module values (rua, cep, grp*, gpr*) that this
        ' method never sets itself.
        If ((dsetrai.Fields("raiCodGRPS").Value) <> 0) Then
            iCodGrps = ByVal6(dsetrai.Fields("raiCodGRPS").Value)
            RetPesq = fPesqGrp(iCodGrps)
            If RetPesq = -1 Then
                Return -1
            End If
        End If

        Reg1.Rais01NumSeq.Value = Format6(vrNrSeq, "000000")
        ' With opTpProc(0) selected, the company type decides the number: "1" uses filCGCCompleto
        ' and anything else uses filCEINumero. Otherwise the branch CNPJ is used when it is
        ' non-null and non-blank, with CEI as the fallback. Either value is zero-padded to 14
        ' digits, e.g. 123456789012 gives "00123456789012".
        If opTpProc(0).Value = True Then
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
            Else
                Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
            End If
        Else
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
                If Not Trim(dsetrai.Fields("filCGCCompleto").Value) = "" Then
                    Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
                Else
                    Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
                End If
            Else
                Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
            End If
        End If
        ' The chosen inscription is also kept in the form-level InscrFilial.
        InscrFilial = Reg1.Rais01Cgc.Value
        Reg1.Rais01Prefixo.Value = Format6(iNroPrefixo, "00")
        Reg1.Rais01Tipo.Value = "1"
        ' The name source follows the same company/branch switch as the inscription. Only the null
        ' case is forced to 52 spaces; a present name is passed through CR_fEliminaAcentos with no
        ' width applied here.
        If opTpProc(0).Value = True Then
            If IsDBNull(dsetrai.Fields("empRazaoSocial").Value) Then
                Reg1.Rais01NomEmp.Value = Space(52)
            Else
                Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields("empRazaoSocial").Value, True)
            End If
        Else
            If IsDBNull(dsetrai.Fields("filNomeFilial").Value) Then
                Reg1.Rais01NomEmp.Value = Space(52)
            Else
                Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields("filNomeFilial").Value, True)
            End If
        End If

        ' Group code 0 takes the address from the branch columns of the row, with each null
        ' replaced by spaces (text) or zeros (numeric) of the field's width. Any other code uses
        ' the module address values, treating blank strings the same way.
        If ((dsetrai.Fields("raiCodGRPS").Value) = 0) Then
            If IsDBNull(dsetrai.Fields("filEndRua").Value) Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                ' The street is the text returned by CR_fGetCodPteCarac for the TPLOGRAD code,
                ' then a space, then the trimmed street. Concatenating with "" turns a null type
                ' code into an empty string.
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetrai.Fields("filCodTipoLogradouro").Value, 0) & " " & Trim(dsetrai.Fields("filEndRua").Value), True)
            End If
            If IsDBNull(dsetrai.Fields("filEndNumero").Value) Then
                Reg1.Rais01EndNroResp.Value = String6(6, "0")
            Else
                ' Left-pads with zeros and keeps only the last 6 characters, so "123" gives
                ' "000123" and "1234567" gives "234567".
                Reg1.Rais01EndNroResp.Value = Strings.Right("000000" & Trim(dsetrai.Fields("filEndNumero").Value), 6)
            End If
            If IsDBNull(dsetrai.Fields("filEndComplem").Value) Then
                Reg1.Rais01EndComplResp.Value = Space(21)
            Else
                ' Unlike the neighbourhood and city, the complement is not trimmed before
                ' conversion.
                Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields("filEndComplem").Value, True)
            End If
            If IsDBNull(dsetrai.Fields("filEndBairro").Value) Then
                Reg1.Rais01Bairro.Value = Space(19)
            Else
                Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim(dsetrai.Fields("filEndBairro").Value), True)
            End If
            If IsDBNull(dsetrai.Fields("filEndCEP").Value) Then
                Reg1.Rais01Cep.Value = String6(8, "0")
            Else
                ' The CEP is formatted to 8 digits and the municipality code below to 7, e.g. a
                ' CEP of 1310100 becomes "01310100".
                Reg1.Rais01Cep.Value = Format6(Trim(dsetrai.Fields("filEndCEP").Value), "00000000")
            End If
            If IsDBNull(dsetrai.Fields("filCodMunIBGE").Value) Then
                Reg1.Rais01CdMun.Value = String6(7, "0")
            Else
                Reg1.Rais01CdMun.Value = Format6(Trim(dsetrai.Fields("filCodMunIBGE").Value), "0000000")
            End If
            If IsDBNull(dsetrai.Fields("filEndCidade").Value) Then
                Reg1.Rais01Munic.Value = Space(30)
            Else
                Reg1.Rais01Munic.Value = oLib.CR_fEliminaAcentos(Trim(dsetrai.Fields("filEndCidade").Value), True)
            End If
            If IsDBNull(dsetrai.Fields("filEndEstado").Value) Then
                Reg1.Rais01UF.Value = Space(2)
            Else
                Reg1.Rais01UF.Value = Trim(dsetrai.Fields("filEndEstado").Value)
            End If

            ' The branch phone must have the form DDD-number; "" & keeps a null from failing Trim.
            ' For "011-34567890" the hyphen is at 4, so the DDD is "011" and the number is
            ' "34567890". A missing hyphen or a non-numeric part shows message 374 with the branch
            ' number and returns -1, and the counters stay advanced.
            icTelef = Trim("" & dsetrai.Fields("filTelefone").Value)
            iNroTelefone = CShort(InStr(icTelef, "-"))
            If iNroTelefone = 0 Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                Return -1
            End If
            ' Mid with length iNroTelefone - 1 takes everything before the hyphen.
            If Not IsNumeric6(Mid(icTelef, 1, (iNroTelefone - 1))) Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                Return -1
            End If
            ' Passing the full length as the Mid length simply takes everything after the hyphen.
            If Not IsNumeric6(Mid(icTelef, iNroTelefone + 1, Len6(icTelef))) Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                Return -1
            End If

            ' DDDTelefone and NroTelefone are form-level, so these split values persist after the
            ' call.
            DDDTelefone = Mid(icTelef, 1, (iNroTelefone - 1))
            NroTelefone = Mid(icTelef, iNroTelefone + 1, Len6(icTelef))
            ' A longer DDD keeps its last two characters ("011" gives "11"). Shorter values are
            ' written unpadded.
            If Len6(DDDTelefone) > 2 Then
                Reg1.Rais01DDDTelFax.Value = Strings.Right(DDDTelefone, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefone
            End If
            ' The number is left-padded with zeros and cut to 9 characters: "34567890" gives
            ' "034567890".
            Reg1.Rais01NroTelFax.Value = Strings.Right("000000000" & NroTelefone, 9)
        Else
            ' In group mode these values are plain strings, so emptiness is tested with Trim
            ' rather than IsDBNull, and the same default widths apply.
            If Trim(rua) = "" Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(Trim(rua), True)
            End If
            If Trim(numero) = "" Then
                Reg1.Rais01EndNroResp.Value = String6(6, "0")
            Else
                Reg1.Rais01EndNroResp.Value = Strings.Right("000000" & Trim(numero), 6)
            End If
            If Trim(complem) = "" Then
                Reg1.Rais01EndComplResp.Value = Space(21)
            Else
                ' As in the branch case, the complement goes through untrimmed.
                Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos(complem, True)
            End If
            If Trim(bairro) = "" Then
                Reg1.Rais01Bairro.Value = Space(19)
            Else
                Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim(bairro), True)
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
                Reg1.Rais01Munic.Value = oLib.CR_fEliminaAcentos(Trim(cidade), True)
            End If
            If Trim(estado) = "" Then
                Reg1.Rais01UF.Value = Space(2)
            Else
                Reg1.Rais01UF.Value = Trim(estado)
            End If
            ' The group phone parts are used directly, without the hyphen and numeric checks
            ' applied to branch phones. They are trimmed to 2 and padded to 9 in the same way.
            If Len6(DDDTelefoneGrp) > 2 Then
                Reg1.Rais01DDDTelFax.Value = Strings.Right(DDDTelefoneGrp, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp
            End If
            Reg1.Rais01NroTelFax.Value = Strings.Right("000000000" & NroTelefoneGrp, 9)
        End If

        ' fPesqParGrp is called only for group rows, and only its -1 result matters here.
        If ((dsetrai.Fields("raiCodGRPS").Value) <> 0) Then
            iCodGrps = ByVal6(dsetrai.Fields("raiCodGRPS").Value)
            iPosFil = fPesqParGrp(iCodGrps)
            If iPosFil = -1 Then
                Return -1
            End If
        End If

        ' Linear search of vtFil(1..NroFil) for the row's branch number. Every later vtPrFil read
        ' uses this index, so the branch must be listed in vtFil.
        For iPosFil = 1 To NroFil
            If vtFil(iPosFil) = dsetrai.Fields("FilNroFilial").Value Then Exit For
        Next
        ' Column 6 of vtPrFil supplies the establishment e-mail, trimmed and not padded.
        Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(iPosFil, 6))
        ' Branch mode reads vtPrFil columns 2 (activity, 7 digits), 1 (nature, 4), 3 (owners, 4)
        ' and 4 (base month, 2). In group mode each group value wins when non-blank, and the
        ' branch column is the fallback field by field.
        If ((dsetrai.Fields("raiCodGRPS").Value) = 0) Then
            Reg1.Rais01Ativ.Value = Format6(Trim(vtPrFil(iPosFil, 2)), "0000000")
            Reg1.Rais01Nat.Value = Format6(Trim(vtPrFil(iPosFil, 1)), "0000")
            Reg1.Rais01Prop.Value = Format6(Trim(vtPrFil(iPosFil, 3)), "0000")
            Reg1.Rais01DtBase.Value = Format6(Trim(vtPrFil(iPosFil, 4)), "00")
        Else
            If Trim(grpAtivEcon) <> "" Then
                Reg1.Rais01Ativ.Value = Format6(Trim(grpAtivEcon), "0000000")
            Else
                Reg1.Rais01Ativ.Value = Format6(Trim(vtPrFil(iPosFil, 2)), "0000000")
            End If
            If Trim(grpNatJurid) <> "" Then
                Reg1.Rais01Nat.Value = Format6(Trim(grpNatJurid), "0000")
            Else
                Reg1.Rais01Nat.Value = Format6(Trim(vtPrFil(iPosFil, 1)), "0000")
            End If
            If Trim(grpNroProp) <> "" Then
                Reg1.Rais01Prop.Value = Format6(Trim(grpNroProp), "0000")
            Else
                Reg1.Rais01Prop.Value = Format6(Trim(vtPrFil(iPosFil, 3)), "0000")
            End If
            If Trim(grpMesDtBase) <> "" Then
                Reg1.Rais01DtBase.Value = Format6(Trim(grpMesDtBase), "00")
            Else
                Reg1.Rais01DtBase.Value = Format6(Trim(vtPrFil(iPosFil, 4)), "00")
            End If
        End If
        ' The inscription type follows the same choice made for Rais01Cgc: "1" when the CNPJ was
        ' emitted and "3" when the CEI was. This keeps the type consistent with the number.
        If opTpProc(0).Value = True Then ' empresa
            If Trim(dsetrai.Fields("empTipoEmpresa").Value) = 1 Then ' cgc
                Reg1.Rais01TpInsc.Value = "1"
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        Else
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
                If Not Trim(dsetrai.Fields("filCGCCompleto").Value) = "" Then
                    Reg1.Rais01TpInsc.Value = "1"
                Else
                    Reg1.Rais01TpInsc.Value = "3"
                End If
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        End If

        ' raiNegativa = 0 gives "0"; any other value gives "1".
        If ((dsetrai.Fields("raiNegativa").Value) = 0) Then
            Reg1.Rais01TpRAIS.Value = "0"
        Else
            Reg1.Rais01TpRAIS.Value = "1"
        End If

        Reg1.Rais01Fill00.Value = "00"
        ' Fourteen zeros map to twelve zeros. Otherwise the first 12 characters are kept, so
        ' "12345678000190" gives "123456780001".
        If dsetrai.Fields("raiInscrVinc").Value = String6(14, "0") Then
            Reg1.Rais01CgcAnt.Value = String6(12, "0")
        Else
            Reg1.Rais01CgcAnt.Value = Format6(Strings.Left(dsetrai.Fields("raiInscrVinc").Value, 12), "000000000000")
        End If
        Reg1.Rais01AnoBase.Value = oLib.GetTextBoxValue(txeAnoRef)
        ' Columns 12, 13 and 34 are checked in that order, and the first "S" decides: "1", "2" or
        ' "4". If none is "S" the result is "3". For example, column 12 = "N", 13 = "S" and 34 =
        ' "S" gives "2".
        If UCase(vtPrFil(iPosFil, 12)) = "S" Then
            Reg1.Rais01IndPorte.Value = "1"
        Else
            If UCase(vtPrFil(iPosFil, 13)) = "S" Then
                Reg1.Rais01IndPorte.Value = "2"
            Else
                If UCase(vtPrFil(iPosFil, 34)) = "S" Then
                    Reg1.Rais01IndPorte.Value = "4"
                Else
                    Reg1.Rais01IndPorte.Value = "3"
                End If
            End If
        End If
        ' Column 14 equal to "S" in any case gives "1"; anything else, including blank, gives "2".
        If UCase(vtPrFil(iPosFil, 14)) = "S" Then 'Optante Simples
            Reg1.Rais01Simples.Value = "1"
        Else
            Reg1.Rais01Simples.Value = "2"
        End If

        ' The PAT flag comes from column 11, or from grpPartPAT when it is non-blank. Only "S"
        ' yields "1".
        If ((dsetrai.Fields("raiCodGRPS").Value) = 0) Then
            If UCase(vtPrFil(iPosFil, 11)) = "S" Then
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
                If UCase(vtPrFil(iPosFil, 11)) = "S" Then
                    Reg1.Rais01PartPAT.Value = "1"
                Else
                    Reg1.Rais01PartPAT.Value = "2"
                End If
            End If
        End If

        ' Empty means "not supplied". A Vinc value left empty here is filled from vtVincRais
        ' below.
        vlPartPAT = ""
        vlVinc5SM = ""
        vlVincAc5SM = ""

        ' Only numeric inputs are kept, formatted to 6 digits. The PAT source follows the same
        ' group-over-branch rule as the output field above.
        If ((dsetrai.Fields("raiCodGRPS").Value) = 0) Then
            vlPartPAT = UCase(vtPrFil(iPosFil, 11))
            If IsNumeric6(vtPrFil(iPosFil, 15)) Then
                vlVinc5SM = Format6(Trim(vtPrFil(iPosFil, 15)), "000000")
            End If
            If IsNumeric6(vtPrFil(iPosFil, 16)) Then
                vlVincAc5SM = Format6(Trim(vtPrFil(iPosFil, 16)), "000000")
            End If
        Else
            If Trim(grpPartPAT) <> "" Then
                If UCase(Trim(grpPartPAT)) = "S" Then
                    vlPartPAT = "S"
                Else
                    vlPartPAT = "N"
                End If
            Else
                vlPartPAT = UCase(vtPrFil(iPosFil, 11))
            End If
            If IsNumeric6(grpVinc5SM) Then
                vlVinc5SM = Format6(Trim(grpVinc5SM), "000000")
            End If
            If IsNumeric6(grpVincAc5SM) Then
                vlVincAc5SM = Format6(Trim(grpVincAc5SM), "000000")
            End If
        End If
        ' With PAT "S", a supplied numeric count is used as is. Otherwise vtVincRais is searched
        ' for an entry whose FilialPrinc and InscrVinc match raiNroFilial and raiInscrVinc; its
        ' count is used when found, and six zeros are used when not. Without PAT both counts are
        ' always zero.
        If vlPartPAT = "S" Then 'Part PAT
            If IsNumeric6(vlVinc5SM) Then
                Reg1.Rais01Vinc5SM.Value = Format6(Trim(vlVinc5SM), "000000")
            Else
                lAchouVinc = False
                ' Exit For leaves iPosVinc on the matching entry, which is read right after the
                ' loop.
                For iPosVinc = 0 To UBound6(vtVincRais)
                    If vtVincRais(iPosVinc).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And
                        vtVincRais(iPosVinc).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                        lAchouVinc = True
                        Exit For
                    End If
                Next
                If lAchouVinc = False Then
                    Reg1.Rais01Vinc5SM.Value = String6(6, "0")
                Else
                    Reg1.Rais01Vinc5SM.Value = Format6(vtVincRais(iPosVinc).Vinc5SM, "000000")
                End If
            End If
            If IsNumeric6(vlVincAc5SM) Then
                Reg1.Rais01VincAc5SM.Value = Format6(Trim(vlVincAc5SM), "000000")
            Else
                lAchouVinc = False
                ' Same search criteria as above, repeated independently for the second count.
                For iPosVinc = 0 To UBound6(vtVincRais)
                    If vtVincRais(iPosVinc).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And
                        vtVincRais(iPosVinc).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                        lAchouVinc = True
                        Exit For
                    End If
                Next
                If lAchouVinc = False Then
                    Reg1.Rais01VincAc5SM.Value = String6(6, "0")
                Else
                    Reg1.Rais01VincAc5SM.Value = Format6(vtVincRais(iPosVinc).VincAc5SM, "000000")
                End If
            End If
        Else
            Reg1.Rais01Vinc5SM.Value = String6(6, "0")
            Reg1.Rais01VincAc5SM.Value = String6(6, "0")
        End If

        ' Blank percentage columns 17 to 22 are replaced by 0 inside vtPrFil itself, so later
        ' reads of this branch row see 0. Each value becomes 3 digits, e.g. 25 gives "025".
        If ((dsetrai.Fields("raiCodGRPS").Value) = 0) Then
            If Trim(vtPrFil(iPosFil, 17)) = "" Then
                vtPrFil(iPosFil, 17) = 0
            End If
            If Trim(vtPrFil(iPosFil, 18)) = "" Then
                vtPrFil(iPosFil, 18) = 0
            End If
            If Trim(vtPrFil(iPosFil, 19)) = "" Then
                vtPrFil(iPosFil, 19) = 0
            End If
            If Trim(vtPrFil(iPosFil, 20)) = "" Then
                vtPrFil(iPosFil, 20) = 0
            End If
            If Trim(vtPrFil(iPosFil, 21)) = "" Then
                vtPrFil(iPosFil, 21) = 0
            End If
            If Trim(vtPrFil(iPosFil, 22)) = "" Then
                vtPrFil(iPosFil, 22) = 0
            End If
            Reg1.Rais01PorcServProprio.Value = Format6(Trim(vtPrFil(iPosFil, 17)), "000")
            Reg1.Rais01PorcAdmCozinha.Value = Format6(Trim(vtPrFil(iPosFil, 18)), "000")
            Reg1.Rais01PorcRefConvenio.Value = Format6(Trim(vtPrFil(iPosFil, 19)), "000")
            Reg1.Rais01PorcRefTransp.Value = Format6(Trim(vtPrFil(iPosFil, 20)), "000")
            Reg1.Rais01PorcCestaAlim.Value = Format6(Trim(vtPrFil(iPosFil, 21)), "000")
            Reg1.Rais01PorcAlimConvenio.Value = Format6(Trim(vtPrFil(iPosFil, 22)), "000")

            ' Union data sits in pairs: columns 25, 27, 29 and 31 hold a CNPJ, and 26, 28, 30 and
            ' 32 hold a value. Blanks become 0; non-blank values go through fSoNumeros. The
            ' results are written back into vtPrFil.
            If Trim(vtPrFil(iPosFil, 25)) = "" Then
                vtPrFil(iPosFil, 25) = 0
            End If
            If Trim(vtPrFil(iPosFil, 26)) = "" Then
                vtPrFil(iPosFil, 26) = 0
            Else
                vtPrFil(iPosFil, 26) = fSoNumeros(vtPrFil(iPosFil, 26))
            End If
            If Trim(vtPrFil(iPosFil, 27)) = "" Then
                vtPrFil(iPosFil, 27) = 0
            End If
            If Trim(vtPrFil(iPosFil, 28)) = "" Then
                vtPrFil(iPosFil, 28) = 0
            Else
                vtPrFil(iPosFil, 28) = fSoNumeros(vtPrFil(iPosFil, 28))
            End If
            If Trim(vtPrFil(iPosFil, 29)) = "" Then
                vtPrFil(iPosFil, 29) = 0
            End If
            If Trim(vtPrFil(iPosFil, 30)) = "" Then
                vtPrFil(iPosFil, 30) = 0
            Else
                vtPrFil(iPosFil, 30) = fSoNumeros(vtPrFil(iPosFil, 30))
            End If
            If Trim(vtPrFil(iPosFil, 31)) = "" Then
                vtPrFil(iPosFil, 31) = 0
            End If
            If Trim(vtPrFil(iPosFil, 32)) = "" Then
                vtPrFil(iPosFil, 32) = 0
            Else
                vtPrFil(iPosFil, 32) = fSoNumeros(vtPrFil(iPosFil, 32))
            End If

            ' CNPJs are padded to 14 digits and values to 9, e.g. 123456 gives "000123456".
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = Format6(Trim(vtPrFil(iPosFil, 25)), "00000000000000")
            Reg1.Rais01ValorSindPatrContrAssoc.Value = Format6(Trim(vtPrFil(iPosFil, 26)), "000000000")
            Reg1.Rais01CNPJSindPatrContrSind.Value = Format6(Trim(vtPrFil(iPosFil, 27)), "00000000000000")
            Reg1.Rais01ValorSindPatrContrSind.Value = Format6(Trim(vtPrFil(iPosFil, 28)), "000000000")
            Reg1.Rais01CNPJSindPatrContrAssist.Value = Format6(Trim(vtPrFil(iPosFil, 29)), "00000000000000")
            Reg1.Rais01ValorSindPatrContrAssist.Value = Format6(Trim(vtPrFil(iPosFil, 30)), "000000000")
            Reg1.Rais01CNPJSindPatrContrConfed.Value = Format6(Trim(vtPrFil(iPosFil, 31)), "00000000000000")
            Reg1.Rais01ValorSindPatrContrConfed.Value = Format6(Trim(vtPrFil(iPosFil, 32)), "000000000")
        Else
            ' Group mode applies the same blank-to-0 and fSoNumeros rules to the module group
            ' variables, overwriting them in place.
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

        ' Column 23 = "S" sets the closing flag "1" and writes column 24 as DDMMYYYY when IsDate6
        ' accepts it, so 15/03/2014 becomes "15032014". An invalid date gives eight zeros. Any
        ' other flag gives "2" with zeros.
        If ((dsetrai.Fields("raiCodGRPS").Value) = 0) Then
            If UCase(vtPrFil(iPosFil, 23)) = "S" Then
                Reg1.Rais01IndEncerr.Value = "1"
                If Not IsDate6(vtPrFil(iPosFil, 24)) Then
                    Reg1.Rais01DataEncerr.Value = String6(8, "0")
                Else
                    vDtEncer = CDate6(vtPrFil(iPosFil, 24))
                    Reg1.Rais01DataEncerr.Value = Format6(Day(vDtEncer), "00") &
                                                Format6(Month(vDtEncer), "00") & Format6(Year(vDtEncer), "0000")
                End If
            Else
                Reg1.Rais01IndEncerr.Value = "2"
                Reg1.Rais01DataEncerr.Value = String6(8, "0")
            End If
        Else
            ' A non-blank grpIndEncer decides only the flag. The closing date still comes from
            ' branch column 24.
            If Trim(grpIndEncer) <> "" Then
                If UCase(Trim(grpIndEncer)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not IsDate6(vtPrFil(iPosFil, 24)) Then
                        Reg1.Rais01DataEncerr.Value = String6(8, "0")
                    Else
                        vDtEncer = CDate6(vtPrFil(iPosFil, 24))
                        Reg1.Rais01DataEncerr.Value = Format6(Day(vDtEncer), "00") &
                                                    Format6(Month(vDtEncer), "00") & Format6(Year(vDtEncer), "0000")
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = String6(8, "0")
                End If
            Else
                If UCase(vtPrFil(iPosFil, 23)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not IsDate6(vtPrFil(iPosFil, 24)) Then
                        Reg1.Rais01DataEncerr.Value = String6(8, "0")
                    Else
                        vDtEncer = CDate6(vtPrFil(iPosFil, 24))
                        Reg1.Rais01DataEncerr.Value = Format6(Day(vDtEncer), "00") &
                                                    Format6(Month(vDtEncer), "00") & Format6(Year(vDtEncer), "0000")
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = String6(8, "0")
                End If
            End If
        End If

        ' The activity indicator comes from column 33, or from gprAtividade when non-blank: "S"
        ' gives "1", anything else "2".
        If ((dsetrai.Fields("raiCodGRPS").Value) = 0) Then
            If UCase(vtPrFil(iPosFil, 33)) = "S" Then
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
                If UCase(vtPrFil(iPosFil, 33)) = "S" Then
                    Reg1.Rais01Atividade.Value = "1"
                Else
                    Reg1.Rais01Atividade.Value = "2"
                End If
            End If
        End If

        ' A blank column 7 means no centralizing CNPJ: 14 zeros and indicator "2". Otherwise the
        ' padded CNPJ and "1".
        If Trim(vtPrFil(iPosFil, 7)) = "" Then
            Reg1.Rais01CNPJCentralizadora.Value = String6(14, "0")
            Reg1.Rais01IdCentralPgContrSind.Value = "2"
        Else
            Reg1.Rais01CNPJCentralizadora.Value = Format6(Trim(vtPrFil(iPosFil, 7)), "00000000000000")
            Reg1.Rais01IdCentralPgContrSind.Value = "1"
        End If
        ' Column 8 is trimmed but not padded, so its width depends on the stored value.
        Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(iPosFil, 8))                ' Sindicalizada

        ' Column 35 is used only for years 2013 and later. Val of non-numeric text is 0, which
        ' leaves two spaces.
        If Val(txeAnoRef.Text) >= 2013 Then
            Reg1.Rais01TpCtrlPonto.Value = Trim(vtPrFil(iPosFil, 35))      ' Tipo de Controle de Ponto
        Else
            Reg1.Rais01TpCtrlPonto.Value = Space(2)      ' Tipo de Controle de Ponto
        End If

        ' Fixed fillers and the closing position "1" complete the layout.
        Reg1.Rais01Fill01.Value = Space(85)
        Reg1.Rais01UsoEmpr.Value = Space(11)
        Reg1.Rais01UltPos.Value = "1"

        ' The order of this concatenation is the record layout. Reordering, or any field whose
        ' length differs from its slot, shifts every following field in the line.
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

        ' A write failure returns -1, and UltTipo stays unchanged.
        RsFun = fGravaRAIS(1)
        If RsFun = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If
        UltTipo = 1
        Return 0

ErrTrata:
        ' The handler's answer decides the path: 4 retries the failing statement, 5 continues
        ' after it, and any other value returns -1. The message identifies the branch of the
        ' current row.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-1 Filial: " & dsetrai.Fields("FilNroFilial").Value)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Return -1
        Resume

    End Function


End Class
