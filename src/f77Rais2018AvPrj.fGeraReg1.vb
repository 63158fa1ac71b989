' Builds the type-1 record of the RAIS output for the current row of dsetrai. Each Reg1 field
' comes from the row, from the per-branch settings table vtPrFil, or, when raiCodGRPS is non-zero,
' from form-level group fields that replace the branch values when they are non-blank. The fields
' are then joined in a fixed order into Reg1Tx and passed to fGravaRAIS(1). The function shares
' state with the rest of the form through the counters vrRegDisq, vrNrSeq and iNroPrefixo, and
' through InscrFilial, the phone fields and UltTipo. It returns 0 on success and -1 after a failed
' lookup, a rejected phone, a failed write or an error the handler does not resolve.
Imports VBLibrary

Partial Class f77Rais2018AvPrj
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Expects dsetrai to be positioned on the row being exported and vtFil, vtPrFil and vtVincRais
    ''' to be filled. The Short result is 0 when the record was written and -1 otherwise.
    ''' </summary>
    Private Function fGeraReg1() As Short

        '/// Função que monta o Registro 1
        Dim iVinc As Short
        Dim iResp As Short
        Dim i As Short
        Dim Mens As String
        Dim ind As Short
        ' Texto receives the CDate6 conversion of the closing date so that Day, Month and Year can
        ' be taken from it.
        Dim Texto As Object
        ' Resp records whether a vtVincRais search found a match. It is reset before each of the
        ' two searches below.
        Dim Resp As Boolean
        ' Grp5SM, GrpVinc5SM and GrpVincAc5SM collect the flag and the two counts from either the
        ' branch row or the group settings. This lets both kinds of row share the emission logic
        ' further down.
        Dim Grp5SM As String
        Dim GrpVinc5SM As String
        Dim GrpVincAc5SM As String

        ' Any runtime error jumps to RotErro, where CR_TrataErros decides whether to rerun the
        ' failing statement, skip it, or return -1.
        On Error GoTo RotErro

        ' The three counters advance on every call, before any check that can return -1. vrNrSeq
        ' becomes the record's sequence number and iNroPrefixo its two-digit prefix.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1
        iNroPrefixo = iNroPrefixo + 1
        ' For rows that belong to a group (raiCodGRPS non-zero), fPesqGrp must succeed first. A -1
        ' result ends the record before any field is filled.
        If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
            ind = fPesqGrp(dsetrai.Fields("raiCodGRPS").Value)
            If ind = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If
        End If
        ' The mask pads the counter to six digits, so a vrNrSeq of 7 is written as 000007.
        Reg1.Rais01NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
        ' The registration falls back through a chain of sources. When opTpProc(0) is set, an
        ' empTipoEmpresa of "1" uses filCGCCompleto alone, and any other type tries filCEINumero
        ' and then filCAEPFNumero. A source is skipped when it is null or blank, and if every
        ' source is skipped the field is an empty string.
        If opTpProc(0).Value = True Then
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                If Not IsDBNull(dsetrai.Fields("filCEINumero").Value) Then
                    If Trim(dsetrai.Fields("filCEINumero").Value) <> "" Then
                        Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                    Else
                        If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) Then
                            If Trim(dsetrai.Fields("filCAEPFNumero").Value) <> "" Then
                                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000", 0, 0)
                            Else
                                Reg1.Rais01Cgc.Value = ""
                            End If
                        Else
                            Reg1.Rais01Cgc.Value = ""
                        End If
                    End If
                Else
                    If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) Then
                        If Trim(dsetrai.Fields("filCAEPFNumero").Value) <> "" Then
                            Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000", 0, 0)
                        Else
                            Reg1.Rais01Cgc.Value = ""
                        End If
                    Else
                        Reg1.Rais01Cgc.Value = ""
                    End If
                End If
            End If
        Else
            ' Outside opTpProc(0), filCGCCompleto is checked first. Its null and blank cases both
            ' fall through to the same CEI and then CAEPF checks.
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
                If Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                    Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                Else
                    If Not IsDBNull(dsetrai.Fields("filCEINumero").Value) Then
                        If Trim(dsetrai.Fields("filCEINumero").Value) <> "" Then
                            Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                        Else
                            If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) Then
                                If Trim(dsetrai.Fields("filCAEPFNumero").Value) <> "" Then
                                    Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000", 0, 0)
                                Else
                                    Reg1.Rais01Cgc.Value = ""
                                End If
                            Else
                                Reg1.Rais01Cgc.Value = ""
                            End If
                        End If
                    Else
                        If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) Then
                            If Trim(dsetrai.Fields("filCAEPFNumero").Value) <> "" Then
                                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000", 0, 0)
                            Else
                                Reg1.Rais01Cgc.Value = ""
                            End If
                        Else
                            Reg1.Rais01Cgc.Value = ""
                        End If
                    End If
                End If
            Else
                If Not IsDBNull(dsetrai.Fields("filCEINumero").Value) Then
                    If Trim(dsetrai.Fields("filCEINumero").Value) <> "" Then
                        Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                    Else
                        If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) Then
                            If Trim(dsetrai.Fields("filCAEPFNumero").Value) <> "" Then
                                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000", 0, 0)
                            Else
                                Reg1.Rais01Cgc.Value = ""
                            End If
                        Else
                            Reg1.Rais01Cgc.Value = ""
                        End If
                    End If
                Else
                    If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) Then
                        If Trim(dsetrai.Fields("filCAEPFNumero").Value) <> "" Then
                            Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000", 0, 0)
                        Else
                            Reg1.Rais01Cgc.Value = ""
                        End If
                    Else
                        Reg1.Rais01Cgc.Value = ""
                    End If
                End If
            End If
        End If
        ' InscrFilial keeps the chosen registration, possibly empty, in form state after this call
        ' returns.
        InscrFilial = Reg1.Rais01Cgc.Value

        ' The prefix is the two-digit counter, so an iNroPrefixo of 3 is written as "03".
        Reg1.Rais01Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
        Reg1.Rais01Tipo.Value = "1"
        ' The name comes from empRazaoSocial when opTpProc(0) is set and from filNomeFilial
        ' otherwise. A null name becomes 52 spaces, while a present name only has its accents
        ' removed.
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

        ' Address and phone come from the branch row when raiCodGRPS is 0. Group rows use the form
        ' fields rua, numero, complem, bairro, cep, cdmunic, cidade, estado, DDDTelefoneGrp and
        ' NroTelefoneGrp instead. In both paths a missing text value becomes spaces and a missing
        ' numeric value becomes zeros.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If IsDBNull(dsetrai.Fields("filEndRua").Value) Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                ' The street line is the value oModObj.CR_fGetCodPteCarac returns for "TPLOGRAD"
                ' and filCodTipoLogradouro, then a space, then the trimmed street name. Accents
                ' are removed from the whole line.
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetrai.Fields("filCodTipoLogradouro").Value, 0) & " " & Trim("" & dsetrai.Fields("filEndRua").Value), True)
            End If
            If IsDBNull(dsetrai.Fields("filEndNumero").Value) Then
                Reg1.Rais01EndNroResp.Value = VB6Methods.String6(6, "0")
            Else
                ' Strings.Right keeps the last six characters, so "123" becomes "000123", and a
                ' longer value keeps only its rightmost six characters.
                Reg1.Rais01EndNroResp.Value = Strings.Right("000000" & Trim("" & dsetrai.Fields("filEndNumero").Value), 6)
            End If
            If IsDBNull(dsetrai.Fields("filEndComplem").Value) Then
                Reg1.Rais01EndComplResp.Value = Space(21)
            Else
                Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos("" & dsetrai.Fields("filEndComplem").Value, True)
            End If
            If IsDBNull(dsetrai.Fields("filEndBairro").Value) Then
                Reg1.Rais01Bairro.Value = Space(19)
            Else
                Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim("" & dsetrai.Fields("filEndBairro").Value), True)
            End If
            If IsDBNull(dsetrai.Fields("filEndCEP").Value) Then
                Reg1.Rais01Cep.Value = VB6Methods.String6(8, "0")
            Else
                ' CEP and municipality code are padded to eight and seven digits. Null values are
                ' replaced by that many zeros through String6.
                Reg1.Rais01Cep.Value = VB6Methods.Format6(Trim("" & dsetrai.Fields("filEndCEP").Value), "00000000", 0, 0)
            End If
            If IsDBNull(dsetrai.Fields("filCodMunIBGE").Value) Then
                Reg1.Rais01CdMun.Value = VB6Methods.String6(7, "0")
            Else
                Reg1.Rais01CdMun.Value = VB6Methods.Format6(Trim("" & dsetrai.Fields("filCodMunIBGE").Value), "0000000", 0, 0)
            End If
            If IsDBNull(dsetrai.Fields("filEndCidade").Value) Then
                Reg1.Rais01Munic.Value = Space(30)
            Else
                Reg1.Rais01Munic.Value = oLib.CR_fEliminaAcentos(Trim("" & dsetrai.Fields("filEndCidade").Value), True)
            End If
            If IsDBNull(dsetrai.Fields("filEndEstado").Value) Then
                Reg1.Rais01UF.Value = Space(2)
            Else
                ' UF is trimmed but not padded, unlike the two spaces written when it is null.
                Reg1.Rais01UF.Value = Trim("" & dsetrai.Fields("filEndEstado").Value)
            End If
            ' filTelefone must hold the DDD and the number separated by a hyphen, with both sides
            ' numeric. Otherwise CR_Msg shows message 374 with the branch number and the record is
            ' abandoned. For "11-98765432", ind is 3, the DDD is "11" and the number is
            ' "98765432".
            Mens = Trim("" & dsetrai.Fields("filTelefone").Value)
            ind = InStr(Mens, "-")
            If ind = 0 Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                fGeraReg1 = -1
                Exit Function
            End If
            If VB6Methods.IsNumeric6(Mid(Mens, 1, ind - 1)) = False Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                fGeraReg1 = -1
                Exit Function
            End If
            If VB6Methods.IsNumeric6(Mid(Mens, ind + 1, VB6Methods.Len6(Mens))) = False Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                fGeraReg1 = -1
                Exit Function
            End If
            ' DDDTelefone and NroTelefone are not declared locally, so the split values stay in
            ' form state after the call.
            DDDTelefone = Mid(Mens, 1, ind - 1)
            NroTelefone = Mid(Mens, ind + 1, VB6Methods.Len6(Mens))
            ' Only the last two DDD digits are kept, so "011" is written as "11". The number is
            ' left-padded to nine characters, so "98765432" becomes "098765432".
            If VB6Methods.Len6(DDDTelefone) > 2 Then
                Reg1.Rais01DDDTelFax.Value = Strings.Right(DDDTelefone, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefone
            End If
            Reg1.Rais01NroTelFax.Value = Strings.Right("000000000" & NroTelefone, 9)
        Else
            If Trim(rua) = "" Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(Trim(rua), True)
            End If
            If Trim(numero) = "" Then
                Reg1.Rais01EndNroResp.Value = VB6Methods.String6(6, "0")
            Else
                Reg1.Rais01EndNroResp.Value = Strings.Right("000000" & Trim(numero), 6)
            End If
            If Trim(complem) = "" Then
                Reg1.Rais01EndComplResp.Value = Space(21)
            Else
                Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos(complem, True)
            End If
            If Trim(bairro) = "" Then
                Reg1.Rais01Bairro.Value = Space(19)
            Else
                Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim(bairro), True)
            End If
            If Trim(cep) = "" Then
                Reg1.Rais01Cep.Value = VB6Methods.String6(8, "0")
            Else
                Reg1.Rais01Cep.Value = VB6Methods.Format6(Trim(cep), "00000000", 0, 0)
            End If
            If Trim(cdmunic) = "" Then
                Reg1.Rais01CdMun.Value = VB6Methods.String6(7, "0")
            Else
                Reg1.Rais01CdMun.Value = VB6Methods.Format6(Trim(cdmunic), "0000000", 0, 0)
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
            ' Group phone values are used as they stand, without the hyphen and numeric checks
            ' applied to branch rows.
            If VB6Methods.Len6(DDDTelefoneGrp) > 2 Then
                Reg1.Rais01DDDTelFax.Value = Strings.Right(DDDTelefoneGrp, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp
            End If
            Reg1.Rais01NroTelFax.Value = Strings.Right("000000000" & NroTelefoneGrp, 9)
        End If

        ' fPesqParGrp runs only for group rows, and it runs before the grp and gpr fields below
        ' are read. A -1 result ends the record.
        If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
            '/// Pesquisa código paramêtro para geração EFPW
            i = fPesqParGrp(dsetrai.Fields("raiCodGRPS").Value)
            If i = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If
        End If
        ' i, which just held the fPesqParGrp result, becomes the 1-based position of FilNroFilial
        ' in vtFil. From here on it indexes vtPrFil for every per-branch setting.
        For i = 1 To NroFil
            If vtFil(i) = dsetrai.Fields("FilNroFilial").Value Then Exit For
        Next i

        ' Column 6 of vtPrFil is written trimmed, for branch and group rows alike.
        Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(i, 6))

        ' For branch rows, Rais01Ativ, Rais01Nat, Rais01Prop and Rais01DtBase come from columns 2,
        ' 1, 3 and 4, padded to 7, 4, 4 and 2 digits. Group rows take each non-blank group value
        ' instead and fall back, field by field, to the same column.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(vtPrFil(i, 2)), "0000000", 0, 0)
            Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(vtPrFil(i, 1)), "0000", 0, 0)
            Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(vtPrFil(i, 3)), "0000", 0, 0)
            Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(vtPrFil(i, 4)), "00", 0, 0)
        Else
            If Trim(grpAtivEcon) <> "" Then Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(grpAtivEcon), "0000000", 0, 0) Else Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(vtPrFil(i, 2)), "0000000", 0, 0)
            If Trim(grpNatJurid) <> "" Then Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(grpNatJurid), "0000", 0, 0) Else Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(vtPrFil(i, 1)), "0000", 0, 0)
            If Trim(grpNroProp) <> "" Then Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(grpNroProp), "0000", 0, 0) Else Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(vtPrFil(i, 3)), "0000", 0, 0)
            If Trim(grpMesDtBase) <> "" Then Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(grpMesDtBase), "00", 0, 0) Else Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(vtPrFil(i, 4)), "00", 0, 0)
        End If
        ' Rais01TpInsc is "1" when the registration came from filCGCCompleto and "3" otherwise,
        ' following the same chain that filled Rais01Cgc.
        If opTpProc(0).Value = True Then
            If Trim(dsetrai.Fields("empTipoEmpresa").Value) = 1 Then
                Reg1.Rais01TpInsc.Value = "1"
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        Else
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
                If Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                    Reg1.Rais01TpInsc.Value = "1"
                Else
                    Reg1.Rais01TpInsc.Value = "3"
                End If
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        End If
        ' A raiNegativa of zero gives "0"; any other value gives "1".
        If dsetrai.Fields("raiNegativa").Value = 0 Then Reg1.Rais01TpRAIS.Value = "0" Else Reg1.Rais01TpRAIS.Value = "1"
        Reg1.Rais01Fill00.Value = "00"
        ' An all-zero raiInscrVinc yields twelve zeros. Otherwise its first twelve characters are
        ' kept, so "12345678000190" gives "123456780001".
        If dsetrai.Fields("raiInscrVinc").Value = VB6Methods.String6(14, "0") Then
            Reg1.Rais01CgcAnt.Value = VB6Methods.String6(12, "0")
        Else
            Reg1.Rais01CgcAnt.Value = VB6Methods.Format6(Strings.Left(dsetrai.Fields("raiInscrVinc").Value, 12), "000000000000", 0, 0)
        End If
        ' The base year is the text of txeAnoRef, the same control that selects the
        ' Rais01TpCtrlPonto rule further down.
        Reg1.Rais01AnoBase.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        ' Columns 12, 13 and 34 are checked in that order: the first "S" gives "1", "2" or "4",
        ' and no "S" gives "3". UCase makes the test accept "s" as well.
        If UCase(vtPrFil(i, 12)) = "S" Then
            Reg1.Rais01IndPorte.Value = "1"
        Else
            If UCase(vtPrFil(i, 13)) = "S" Then
                Reg1.Rais01IndPorte.Value = "2"
            Else
                If UCase(vtPrFil(i, 34)) = "S" Then
                    Reg1.Rais01IndPorte.Value = "4"
                Else
                    Reg1.Rais01IndPorte.Value = "3"
                End If
            End If
        End If
        ' Column 14 set to "S" gives "1"; anything else, blank included, gives "2".
        If UCase(vtPrFil(i, 14)) = "S" Then Reg1.Rais01Simples.Value = "1" Else Reg1.Rais01Simples.Value = "2"
        ' Branch rows take Rais01PartPAT from column 11. For group rows a non-blank grpPartPAT
        ' decides, and a blank one falls back to column 11.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(i, 11)) = "S" Then
                Reg1.Rais01PartPAT.Value = "1"
            Else
                Reg1.Rais01PartPAT.Value = "2"
            End If
        Else
            If Trim(grpPartPAT) <> "" Then
                If UCase(grpPartPAT) = "S" Then Reg1.Rais01PartPAT.Value = "1" Else Reg1.Rais01PartPAT.Value = "2"
            Else
                If UCase(vtPrFil(i, 11)) = "S" Then
                    Reg1.Rais01PartPAT.Value = "1"
                Else
                    Reg1.Rais01PartPAT.Value = "2"
                End If
            End If
        End If
        ' The three locals are cleared first, so a non-numeric source leaves its count blank,
        ' which sends the code below to the vtVincRais search.
        Grp5SM = ""
        GrpVinc5SM = ""
        GrpVincAc5SM = ""
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            ' Branch rows take the flag from column 11, the same column used for Rais01PartPAT.
            ' The counts come from columns 15 and 16, and only when those are numeric.
            Grp5SM = UCase(vtPrFil(i, 11))
            If VB6Methods.IsNumeric6(vtPrFil(i, 15)) Then GrpVinc5SM = VB6Methods.Format6(Trim(vtPrFil(i, 15)), "000000", 0, 0)
            If VB6Methods.IsNumeric6(vtPrFil(i, 16)) Then GrpVincAc5SM = VB6Methods.Format6(Trim(vtPrFil(i, 16)), "000000", 0, 0)
        Else
            If Trim(grpPartPAT) <> "" Then
                If UCase(Trim(grpPartPAT)) = "S" Then Grp5SM = "S" Else Grp5SM = "N"
            Else
                Grp5SM = UCase(vtPrFil(i, 11))
            End If
            ' Group rows read the counts from the form fields grpVinc5SM and grpVincAc5SM. Me. is
            ' required because the locals differ only in letter case and would otherwise shadow
            ' them.
            If VB6Methods.IsNumeric6(Me.grpVinc5SM) Then GrpVinc5SM = VB6Methods.Format6(Trim(Me.grpVinc5SM), "000000", 0, 0)
            If VB6Methods.IsNumeric6(Me.grpVincAc5SM) Then GrpVincAc5SM = VB6Methods.Format6(Trim(Me.grpVincAc5SM), "000000", 0, 0)
        End If
        ' Both counts are written only when the flag is "S"; otherwise each is six zeros. A
        ' numeric value from the step above is used directly, and only a missing one triggers the
        ' search.
        If Grp5SM = "S" Then
            If VB6Methods.IsNumeric6(GrpVinc5SM) Then
                Reg1.Rais01Vinc5SM.Value = VB6Methods.Format6(Trim(GrpVinc5SM), "000000", 0, 0)
            Else
                '///Pesquisa o vinculo da filial  
                Resp = False
                ' The search looks for the entry whose FilialPrinc and InscrVinc match this row.
                ' After Exit For, iVinc still holds that entry's index. With no match, the count is
                ' six zeros.
                For iVinc = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(iVinc).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And vtVincRais(iVinc).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                        Resp = True
                        Exit For
                    End If
                Next iVinc
                If Resp = False Then
                    Reg1.Rais01Vinc5SM.Value = VB6Methods.String6(6, "0")
                Else
                    Reg1.Rais01Vinc5SM.Value = VB6Methods.Format6(vtVincRais(iVinc).Vinc5SM, "000000", 0, 0)
                End If
            End If
            If VB6Methods.IsNumeric6(GrpVincAc5SM) Then
                Reg1.Rais01VincAc5SM.Value = VB6Methods.Format6(Trim(GrpVincAc5SM), "000000", 0, 0)
            Else
                '///Pesquisa o vinculo da filial  
                Resp = False
                ' This repeats the match on FilialPrinc and InscrVinc, this time reading VincAc5SM
                ' from the matched entry.
                For iVinc = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(iVinc).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And vtVincRais(iVinc).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                        Resp = True
                        Exit For
                    End If
                Next iVinc
                If Resp = False Then
                    Reg1.Rais01VincAc5SM.Value = VB6Methods.String6(6, "0")
                Else
                    Reg1.Rais01VincAc5SM.Value = VB6Methods.Format6(vtVincRais(iVinc).VincAc5SM, "000000", 0, 0)
                End If
            End If
        Else
            Reg1.Rais01Vinc5SM.Value = VB6Methods.String6(6, "0")
            Reg1.Rais01VincAc5SM.Value = VB6Methods.String6(6, "0")
        End If
        ' Blank percentage columns 17 to 22 are replaced by 0 inside vtPrFil itself, so the change
        ' lasts for later calls that reach the same index. Each value is then padded to three
        ' digits, so 5 becomes "005".
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If Trim(vtPrFil(i, 17)) = "" Then vtPrFil(i, 17) = 0
            If Trim(vtPrFil(i, 18)) = "" Then vtPrFil(i, 18) = 0
            If Trim(vtPrFil(i, 19)) = "" Then vtPrFil(i, 19) = 0
            If Trim(vtPrFil(i, 20)) = "" Then vtPrFil(i, 20) = 0
            If Trim(vtPrFil(i, 21)) = "" Then vtPrFil(i, 21) = 0
            If Trim(vtPrFil(i, 22)) = "" Then vtPrFil(i, 22) = 0
            Reg1.Rais01PorcServProprio.Value = VB6Methods.Format6(Trim(vtPrFil(i, 17)), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = VB6Methods.Format6(Trim(vtPrFil(i, 18)), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = VB6Methods.Format6(Trim(vtPrFil(i, 19)), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = VB6Methods.Format6(Trim(vtPrFil(i, 20)), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = VB6Methods.Format6(Trim(vtPrFil(i, 21)), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = VB6Methods.Format6(Trim(vtPrFil(i, 22)), "000", 0, 0)
            ' Columns 25, 27, 29 and 31 are padded to 14 digits and columns 26, 28, 30 and 32 to
            ' nine. Blanks become 0, and non-blank values in the nine-digit columns pass through
            ' fSoNumeros and are stored back into vtPrFil before formatting.
            If Trim(vtPrFil(i, 25)) = "" Then vtPrFil(i, 25) = 0
            If Trim(vtPrFil(i, 26)) = "" Then
                vtPrFil(i, 26) = 0
            Else
                vtPrFil(i, 26) = fSoNumeros(vtPrFil(i, 26))
            End If
            If Trim(vtPrFil(i, 27)) = "" Then vtPrFil(i, 27) = 0
            If Trim(vtPrFil(i, 28)) = "" Then
                vtPrFil(i, 28) = 0
            Else
                vtPrFil(i, 28) = fSoNumeros(vtPrFil(i, 28))
            End If
            If Trim(vtPrFil(i, 29)) = "" Then vtPrFil(i, 29) = 0
            If Trim(vtPrFil(i, 30)) = "" Then
                vtPrFil(i, 30) = 0
            Else
                vtPrFil(i, 30) = fSoNumeros(vtPrFil(i, 30))
            End If
            If Trim(vtPrFil(i, 31)) = "" Then vtPrFil(i, 31) = 0
            If Trim(vtPrFil(i, 32)) = "" Then
                vtPrFil(i, 32) = 0
            Else
                vtPrFil(i, 32) = fSoNumeros(vtPrFil(i, 32))
            End If
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(vtPrFil(i, 25)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(vtPrFil(i, 26)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = VB6Methods.Format6(Trim(vtPrFil(i, 27)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = VB6Methods.Format6(Trim(vtPrFil(i, 28)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = VB6Methods.Format6(Trim(vtPrFil(i, 29)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = VB6Methods.Format6(Trim(vtPrFil(i, 30)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = VB6Methods.Format6(Trim(vtPrFil(i, 31)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = VB6Methods.Format6(Trim(vtPrFil(i, 32)), "000000000", 0, 0)
        Else
            ' Group rows apply the same defaults to the form-level grp and gpr fields, so those
            ' fields also keep the 0 or the fSoNumeros result after the call.
            If Trim(grpPorcServProp) = "" Then grpPorcServProp = 0
            If Trim(grpPorcAdmCozinha) = "" Then grpPorcAdmCozinha = 0
            If Trim(grpPorcRefConv) = "" Then grpPorcRefConv = 0
            If Trim(grpPorcRefTransp) = "" Then grpPorcRefTransp = 0
            If Trim(grpPorcCestaAlim) = "" Then grpPorcCestaAlim = 0
            If Trim(grpPorcAlimConv) = "" Then grpPorcAlimConv = 0
            Reg1.Rais01PorcServProprio.Value = VB6Methods.Format6(Trim(grpPorcServProp), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = VB6Methods.Format6(Trim(grpPorcAdmCozinha), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = VB6Methods.Format6(Trim(grpPorcRefConv), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = VB6Methods.Format6(Trim(grpPorcRefTransp), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = VB6Methods.Format6(Trim(grpPorcCestaAlim), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = VB6Methods.Format6(Trim(grpPorcAlimConv), "000", 0, 0)

            If Trim(grpCNPJSindPatrContrAssoc) = "" Then grpCNPJSindPatrContrAssoc = 0
            If Trim(gprValorSindPatrContrAssoc) = "" Then
                gprValorSindPatrContrAssoc = 0
            Else
                gprValorSindPatrContrAssoc = fSoNumeros(gprValorSindPatrContrAssoc)
            End If
            If Trim(gprCNPJSindPatrContrSind) = "" Then gprCNPJSindPatrContrSind = 0
            If Trim(gprValorSindPatrContrSind) = "" Then
                gprValorSindPatrContrSind = 0
            Else
                gprValorSindPatrContrSind = fSoNumeros(gprValorSindPatrContrSind)
            End If
            If Trim(gprCNPJSindPatrContrAssist) = "" Then gprCNPJSindPatrContrAssist = 0
            If Trim(gprValorSindPatrContrAssist) = "" Then
                gprValorSindPatrContrAssist = 0
            Else
                gprValorSindPatrContrAssist = fSoNumeros(gprValorSindPatrContrAssist)
            End If
            If Trim(gprCNPJSindPatrContrConfed) = "" Then gprCNPJSindPatrContrConfed = 0
            If Trim(gprValorSindPatrContrConfed) = "" Then
                gprValorSindPatrContrConfed = 0
            Else
                gprValorSindPatrContrConfed = fSoNumeros(gprValorSindPatrContrConfed)
            End If
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(grpCNPJSindPatrContrAssoc), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrAssoc), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrSind), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrSind), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrAssist), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrAssist), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrConfed), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrConfed), "000000000", 0, 0)
        End If
        ' A column 23 flag of "S" gives Rais01IndEncerr "1" and a date written as day, month and
        ' four-digit year, each part zero-padded (day 5 becomes "05"). A column 24 value that
        ' IsDate6 rejects gives eight zeros. Any other flag gives "2" with eight zeros.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(i, 23)) = "S" Then
                Reg1.Rais01IndEncerr.Value = "1"
                If Not VB6Methods.IsDate6(vtPrFil(i, 24)) Then
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                Else
                    Texto = VB6Methods.CDate6(vtPrFil(i, 24))
                    Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(Texto), "00", 0, 0) & VB6Methods.Format6(Month(Texto), "00", 0, 0) & VB6Methods.Format6(Year(Texto), "0000", 0, 0)
                End If
            Else
                Reg1.Rais01IndEncerr.Value = "2"
                Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
            End If
        Else
            ' For group rows a non-blank grpIndEncer replaces the column 23 flag, but the date is
            ' still read from vtPrFil column 24.
            If Trim(grpIndEncer) <> "" Then
                If UCase(Trim(grpIndEncer)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not VB6Methods.IsDate6(vtPrFil(i, 24)) Then
                        Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                    Else
                        Texto = VB6Methods.CDate6(vtPrFil(i, 24))
                        Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(Texto), "00", 0, 0) & VB6Methods.Format6(Month(Texto), "00", 0, 0) & VB6Methods.Format6(Year(Texto), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                End If
            Else
                If UCase(vtPrFil(i, 23)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not VB6Methods.IsDate6(vtPrFil(i, 24)) Then
                        Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                    Else
                        Texto = VB6Methods.CDate6(vtPrFil(i, 24))
                        Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(Texto), "00", 0, 0) & VB6Methods.Format6(Month(Texto), "00", 0, 0) & VB6Methods.Format6(Year(Texto), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                End If
            End If
        End If
        ' Branch rows read column 33. For groups, the group's activity setting (gprAtividade, group
        ' parameter 68) sets this field when it is non-blank.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(i, 33)) = "S" Then Reg1.Rais01Atividade.Value = "1" Else Reg1.Rais01Atividade.Value = "2"
        Else
            If Trim(gprAtividade) <> "" Then
                If UCase(Trim(gprAtividade)) = "S" Then
                    Reg1.Rais01Atividade.Value = "1"
                Else
                    Reg1.Rais01Atividade.Value = "2"
                End If
            Else
                If UCase(vtPrFil(i, 33)) = "S" Then Reg1.Rais01Atividade.Value = "1" Else Reg1.Rais01Atividade.Value = "2"
            End If
        End If
        ' A blank column 7 writes fourteen zeros with indicator "2". A filled column 7 writes the
        ' padded value with indicator "1".
        If Trim(vtPrFil(i, 7)) = "" Then
            Reg1.Rais01CNPJCentralizadora.Value = VB6Methods.String6(14, "0")
            Reg1.Rais01IdCentralPgContrSind.Value = "2"
        Else
            Reg1.Rais01CNPJCentralizadora.Value = VB6Methods.Format6(Trim(vtPrFil(i, 7)), "00000000000000", 0, 0)
            Reg1.Rais01IdCentralPgContrSind.Value = "1"
        End If
        ' Column 8 is copied trimmed, with no padding or default.
        Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(i, 8))
        ' Val takes the leading number of txeAnoRef. Reference years from 2013 on use column 35,
        ' and earlier years get two spaces.
        If Val(txeAnoRef.Text) >= 2013 Then
            Reg1.Rais01TpCtrlPonto.Value = Trim(vtPrFil(i, 35))
        Else
            Reg1.Rais01TpCtrlPonto.Value = Space(2)
        End If
        ' These are fixed filler and trailing fields; Rais01UltPos is always "1".
        Reg1.Rais01Fill01.Value = Space(85)
        Reg1.Rais01UsoEmpr.Value = Space(44)
        Reg1.Rais01UltPos.Value = "1"
        ' The concatenation order is the record layout: each field follows the previous one
        ' directly. Inserting, removing or reordering a line here, or changing a field width
        ' above, shifts every later field.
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
        ' fGravaRAIS(1) writes Reg1Tx. UltTipo becomes 1 only when that call does not return -1,
        ' so a failed write leaves UltTipo unchanged.
        RsFun = fGravaRAIS(1)
        If RsFun = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If
        UltTipo = 1
        fGeraReg1 = 0
        Exit Function
RotErro:
        ' CR_TrataErros receives the error text and the branch number. vbRetry reruns the failing
        ' statement, vbIgnore continues with the next statement, and any other answer returns -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-1 Filial: " & dsetrai.Fields("FilNroFilial").Value)
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
            Case Else
                fGeraReg1 = -1
        End Select
        Exit Function
        Resume
    End Function
End Class
