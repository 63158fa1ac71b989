Option Strict Off
Option Explicit On
Imports VBLibrary
Partial Class f77Rais2015
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 once the record is built and written. Returns -1 if a group lookup fails, the
    ''' branch phone is rejected, fGravaRAIS fails, or the error handler does not choose Retry or
    ''' Ignore.
    ''' </summary>
    Private Function fGeraReg1() As Short

        Dim vl As String
        Dim i As Short
        Dim wVinc As Short
        Dim wFilRais As Short
        Dim wTelefone As String
        Dim traco As Short
        Dim wCodGRPS As Short
        ' Holds the closing date after CDate6, so that Day, Month and Year can be taken from it.
        Dim z As Object
        Dim wAchei As Boolean
        ' wVinc5SM holds the upper-cased flag that decides whether the two counts are written. vl
        ' and wVincAc5SM hold the formatted counts, or stay empty when their source is not
        ' numeric.
        Dim wVinc5SM As String
        Dim wVincAc5SM As String
        Dim Msg As Short
        Dim RetFun As Short

        On Error GoTo vTrataErro
        ' The three counters advance before any check, so they rise even when the function later
        ' returns -1. vrNrSeq becomes the six-digit sequence and iNroPrefixo becomes the two-digit
        ' prefix of this record.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1
        iNroPrefixo = iNroPrefixo + 1

        ' A nonzero raiCodGRPS marks a group row. fPesqGrp runs before any Reg1 field is set, and
        ' a -1 from it aborts the record.
        If dsetrai.Fields.Item("raiCodGRPS").Value <> 0 Then
            wCodGRPS = dsetrai.Fields.Item("raiCodGRPS").Value
            wFilRais = fPesqGrp(wCodGRPS)
            If wFilRais = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If
        End If
        'Reg1
        Reg1.Rais01NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
        ' With opTpProc(0) selected, empTipoEmpresa "1" chooses filCGCCompleto and any other value
        ' chooses filCEINumero. Otherwise filCGCCompleto is used when it is non-null and
        ' non-blank, else filCEINumero. Rais01TpInsc below repeats this same choice as "1" or "3",
        ' so the two blocks must change together.
        If opTpProc(0).Value Then
            If dsetrai.Fields.Item("empTipoEmpresa").Value = "1" Then
                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields.Item("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields.Item("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        Else
            If Not IsDBNull(dsetrai.Fields.Item("filCGCCompleto").Value) Then
                If Trim(dsetrai.Fields.Item("filCGCCompleto").Value) <> "" Then
                    Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields.Item("filCGCCompleto").Value, "00000000000000", 0, 0)
                Else
                    Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields.Item("filCEINumero").Value, "00000000000000", 0, 0)
                End If
            Else
                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields.Item("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        End If
        ' Keeps the formatted inscription in form-level state.
        InscrFilial = Reg1.Rais01Cgc.Value
        Reg1.Rais01Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
        Reg1.Rais01Tipo.Value = "1"
        ' The name comes from the company column under opTpProc(0) and from the branch column
        ' otherwise. A null name gives 52 spaces, and any other value is passed through
        ' CR_fEliminaAcentos.
        If opTpProc(0).Value Then
            If IsDBNull(dsetrai.Fields.Item("empRazaoSocial").Value) Then
                Reg1.Rais01NomEmp.Value = Space(52)
            Else
                Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields.Item("empRazaoSocial").Value, True)
            End If
        Else
            If IsDBNull(dsetrai.Fields.Item("filNomeFilial").Value) Then
                Reg1.Rais01NomEmp.Value = Space(52)
            Else
                Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields.Item("filNomeFilial").Value, True)
            End If
        End If

        ' Non-group rows take the address from the branch columns of dsetrai. A null text field
        ' becomes spaces and a null numeric field becomes zeros, each at its field width.
        If dsetrai.Fields.Item("raiCodGRPS").Value = 0 Then
            If IsDBNull(dsetrai.Fields.Item("filEndRua").Value) Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                ' The street is prefixed with the text that CR_fGetCodPteCarac returns for
                ' filCodTipoLogradouro under "TPLOGRAD". The leading "" & turns a null code into
                ' an empty string.
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetrai.Fields.Item("filCodTipoLogradouro").Value, 0) & " " & Trim(dsetrai.Fields.Item("filEndRua").Value), True)

            End If
            If IsDBNull(dsetrai.Fields.Item("filEndNumero").Value) Then
                Reg1.Rais01EndNroResp.Value = VB6Methods.String6(6, "0")
            Else
                ' Right("000000" & x, 6) pads short numbers and keeps the last six characters of
                ' long ones. For example, "12" gives "000012" and "1234567" gives "234567".
                Reg1.Rais01EndNroResp.Value = Microsoft.VisualBasic.Right("000000" & Trim(dsetrai.Fields.Item("filEndNumero").Value), 6)
            End If
            If IsDBNull(dsetrai.Fields.Item("filEndComplem").Value) Then
                Reg1.Rais01EndComplResp.Value = Space(21)
            Else
                Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields.Item("filEndComplem").Value, True)
            End If
            If IsDBNull(dsetrai.Fields.Item("filEndBairro").Value) Then
                Reg1.Rais01Bairro.Value = Space(19)
            Else
                Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim(dsetrai.Fields.Item("filEndBairro").Value), True)
            End If
            If IsDBNull(dsetrai.Fields.Item("filEndCEP").Value) Then
                Reg1.Rais01Cep.Value = VB6Methods.String6(8, "0")
            Else
                Reg1.Rais01Cep.Value = VB6Methods.Format6(Trim(dsetrai.Fields.Item("filEndCEP").Value), "00000000", 0, 0)
            End If
            If IsDBNull(dsetrai.Fields.Item("filCodMunIBGE").Value) Then
                Reg1.Rais01CdMun.Value = VB6Methods.String6(7, "0")
            Else
                Reg1.Rais01CdMun.Value = VB6Methods.Format6(Trim(dsetrai.Fields.Item("filCodMunIBGE").Value), "0000000", 0, 0)
            End If
            If IsDBNull(dsetrai.Fields.Item("filEndCidade").Value) Then
                Reg1.Rais01Munic.Value = Space(30)
            Else
                Reg1.Rais01Munic.Value = oLib.CR_fEliminaAcentos(Trim(dsetrai.Fields.Item("filEndCidade").Value), True)

            End If
            If IsDBNull(dsetrai.Fields.Item("filEndEstado").Value) Then
                Reg1.Rais01UF.Value = Space(2)
            Else
                Reg1.Rais01UF.Value = Trim(dsetrai.Fields.Item("filEndEstado").Value)
            End If
            ' The phone must be written as DDD-number, with both parts numeric. A null becomes ""
            ' and has no dash, so it fails the first test. For example, "11-3456789" gives traco
            ' 3, DDD "11" and number "3456789", because Mid with length Len6 takes the rest of the
            ' string.
            wTelefone = Trim("" & dsetrai.Fields.Item("filTelefone").Value)
            traco = InStr(wTelefone, "-")
            If traco = 0 Then
                ' All three failures show message 374 with the branch number and return -1 before
                ' anything is written.
                Msg = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields.Item("FilNroFilial").Value) 'Telefone invalido
                fGeraReg1 = -1
                Exit Function
            ElseIf Not VB6Methods.IsNumeric6(Mid(wTelefone, 1, traco - 1)) Then
                Msg = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields.Item("FilNroFilial").Value) 'DDD Invalido
                fGeraReg1 = -1
                Exit Function
            ElseIf Not VB6Methods.IsNumeric6(Mid(wTelefone, traco + 1, VB6Methods.Len6(wTelefone))) Then
                Msg = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields.Item("FilNroFilial").Value) 'Numero do telefone invalido
                fGeraReg1 = -1
                Exit Function
            Else
                DDDTelefone = Mid(wTelefone, 1, traco - 1)
                NroTelefone = Mid(wTelefone, traco + 1, VB6Methods.Len6(wTelefone))
            End If
            ' A DDD longer than two characters keeps its last two, so "011" gives "11". A shorter
            ' DDD is kept as it is.
            If VB6Methods.Len6(DDDTelefone) > 2 Then
                Reg1.Rais01DDDTelFax.Value = Microsoft.VisualBasic.Right(DDDTelefone, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefone
            End If
            ' The number is padded or cut to nine characters, so "3456789" gives "003456789".
            Reg1.Rais01NroTelFax.Value = Microsoft.VisualBasic.Right("000000000" & NroTelefone, 9)
        Else
            ' Group rows take the address from form-level strings read after fPesqGrp. A value
            ' that is blank after Trim gets the same space or zero filler as a null column in the
            ' branch path.
            If Trim(rua) = "" Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(Trim(rua), True)
            End If
            If Trim(numero) = "" Then
                Reg1.Rais01EndNroResp.Value = VB6Methods.String6(6, "0")
            Else
                Reg1.Rais01EndNroResp.Value = Microsoft.VisualBasic.Right("000000" & Trim(numero), 6)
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
            ' The group phone comes from DDDTelefoneGrp and NroTelefoneGrp without the dash and
            ' numeric checks used for branches. It keeps the same two-digit and nine-digit
            ' shaping.
            If VB6Methods.Len6(DDDTelefoneGrp) > 2 Then
                Reg1.Rais01DDDTelFax.Value = Microsoft.VisualBasic.Right(DDDTelefoneGrp, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp
            End If
            Reg1.Rais01NroTelFax.Value = Microsoft.VisualBasic.Right("000000000" & NroTelefoneGrp, 9)
        End If
        ' The second group lookup runs before the grp* values are read below for activity, nature,
        ' owners, base month, PAT and the other indicators. A -1 from it aborts the record.
        If dsetrai.Fields.Item("raiCodGRPS").Value <> 0 Then
            wCodGRPS = dsetrai.Fields.Item("raiCodGRPS").Value
            wFilRais = fPesqParGrp(wCodGRPS)
            If wFilRais = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If
        End If
        ' wCodGRPS is reused as the upper bound of a linear search of vtFil for FilNroFilial. The
        ' resulting wFilRais is the row index used for every vtPrFil read below.
        wCodGRPS = NroFil
        For wFilRais = 1 To wCodGRPS
            If vtFil(wFilRais) = dsetrai.Fields.Item("FilNroFilial").Value Then
                Exit For
            End If
        Next wFilRais
        Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(wFilRais, 6))

        ' Non-group rows use vtPrFil columns 2, 1, 3 and 4 for activity, nature, owners and base
        ' month. Group rows decide each field on its own, using the grp value when it is non-blank
        ' and the same column otherwise.
        If dsetrai.Fields.Item("raiCodGRPS").Value = 0 Then
            Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 2)), "0000000", 0, 0)
            Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 1)), "0000", 0, 0)
            Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 3)), "0000", 0, 0)
            Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 4)), "00", 0, 0)
        Else
            If Trim(grpAtivEcon) <> "" Then
                Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(grpAtivEcon), "0000000", 0, 0)
            Else
                Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 2)), "0000000", 0, 0)
            End If
            If Trim(grpNatJurid) <> "" Then
                Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(grpNatJurid), "0000", 0, 0)
            Else
                Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 1)), "0000", 0, 0)
            End If
            If Trim(grpNroProp) <> "" Then
                Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(grpNroProp), "0000", 0, 0)
            Else
                Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 3)), "0000", 0, 0)
            End If
            If Trim(grpMesDtBase) <> "" Then
                Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(grpMesDtBase), "00", 0, 0)
            Else
                Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 4)), "00", 0, 0)
            End If

        End If
        ' This mirrors the inscription choice made for Rais01Cgc: "1" goes with filCGCCompleto and
        ' "3" with filCEINumero. If empTipoEmpresa is not numeric, CDbl raises an error, which
        ' goes to vTrataErro.
        If opTpProc(0).Value Then
            If CDbl(Trim(dsetrai.Fields.Item("empTipoEmpresa").Value)) = 1 Then
                Reg1.Rais01TpInsc.Value = "1"
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        Else
            If Not IsDBNull(dsetrai.Fields.Item("filCGCCompleto").Value) Then
                If Trim(dsetrai.Fields.Item("filCGCCompleto").Value) <> "" Then
                    Reg1.Rais01TpInsc.Value = "1"
                Else
                    Reg1.Rais01TpInsc.Value = "3"
                End If
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        End If
        ' A raiNegativa of 0 gives "0", and any other value gives "1".
        If dsetrai.Fields.Item("raiNegativa").Value = 0 Then
            Reg1.Rais01TpRAIS.Value = "0"
        Else
            Reg1.Rais01TpRAIS.Value = "1"
        End If
        Reg1.Rais01Fill00.Value = "00"
        ' A raiInscrVinc of fourteen zeros gives twelve zeros. Any other value has its first
        ' twelve characters formatted to twelve digits.
        If dsetrai.Fields.Item("raiInscrVinc").Value = VB6Methods.String6(14, "0") Then
            Reg1.Rais01CgcAnt.Value = VB6Methods.String6(12, "0")
        Else
            Reg1.Rais01CgcAnt.Value = VB6Methods.Format6(Microsoft.VisualBasic.Left(dsetrai.Fields.Item("raiInscrVinc").Value, 12), "000000000000", 0, 0)
        End If
        Reg1.Rais01AnoBase.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)

        ' The first "S" among columns 12, 13 and 34, checked in that order, gives "1", "2" or "4",
        ' and no "S" gives "3". If both 12 and 13 hold "S", the result is "1".
        If UCase(vtPrFil(wFilRais, 12)) = "S" Then
            Reg1.Rais01IndPorte.Value = "1"
        ElseIf UCase(vtPrFil(wFilRais, 13)) = "S" Then
            Reg1.Rais01IndPorte.Value = "2"
        ElseIf UCase(vtPrFil(wFilRais, 34)) = "S" Then
            Reg1.Rais01IndPorte.Value = "4"
        Else
            Reg1.Rais01IndPorte.Value = "3"
        End If

        ' Column 14 holding "S" gives "1", and anything else gives "2".
        If UCase(vtPrFil(wFilRais, 14)) = "S" Then
            Reg1.Rais01Simples.Value = "1"
        Else
            Reg1.Rais01Simples.Value = "2"
        End If
        ' For non-group rows column 11 decides the flag. For group rows a non-blank grpPartPAT
        ' decides it, and column 11 is used only when grpPartPAT is blank.
        If dsetrai.Fields.Item("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(wFilRais, 11)) = "S" Then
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
                If UCase(vtPrFil(wFilRais, 11)) = "S" Then
                    Reg1.Rais01PartPAT.Value = "1"
                Else
                    Reg1.Rais01PartPAT.Value = "2"
                End If
            End If
        End If

        ' Cleared so that a count remains empty unless its source passes IsNumeric6, which sends
        ' the code to the vtVincRais search below.
        wVinc5SM = ""
        vl = ""
        wVincAc5SM = ""
        If dsetrai.Fields.Item("raiCodGRPS").Value = 0 Then
            ' Column 11 also supplies this flag. The counts come from columns 15 and 16, padded to
            ' six digits.
            wVinc5SM = UCase(vtPrFil(wFilRais, 11))
            If VB6Methods.IsNumeric6(vtPrFil(wFilRais, 15)) Then
                vl = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 15)), "000000", 0, 0)
            End If
            If VB6Methods.IsNumeric6(vtPrFil(wFilRais, 16)) Then
                wVincAc5SM = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 16)), "000000", 0, 0)
            End If
        Else
            If Trim(grpPartPAT) <> "" Then
                ' A non-blank grpPartPAT is reduced to "S" or "N". Any value other than "S" gives
                ' "N".
                If UCase(Trim(grpPartPAT)) = "S" Then wVinc5SM = "S" Else wVinc5SM = "N"
            Else
                wVinc5SM = UCase(vtPrFil(wFilRais, 11))
            End If
            If VB6Methods.IsNumeric6(grpVinc5SM) Then
                vl = VB6Methods.Format6(Trim(grpVinc5SM), "000000", 0, 0)
            End If
            If VB6Methods.IsNumeric6(grpVincAc5SM) Then
                wVincAc5SM = VB6Methods.Format6(Trim(grpVincAc5SM), "000000", 0, 0)
            End If
        End If
        ' When the flag is "S" and vl is numeric, vl is used. Otherwise vtVincRais is searched for
        ' the entry whose FilialPrinc and InscrVinc match raiNroFilial and raiInscrVinc. Exit For
        ' leaves wVinc on that entry, which the Else branch reads, and no match gives six zeros. A
        ' flag other than "S" zeros both counts.
        If wVinc5SM = "S" Then
            If VB6Methods.IsNumeric6(vl) Then
                Reg1.Rais01Vinc5SM.Value = VB6Methods.Format6(Trim(vl), "000000", 0, 0)
            Else
                wAchei = False
                For wVinc = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(wVinc).FilialPrinc = dsetrai.Fields.Item("raiNroFilial").Value And vtVincRais(wVinc).InscrVinc = dsetrai.Fields.Item("raiInscrVinc").Value Then
                        wAchei = True
                        Exit For
                    End If
                Next wVinc
                If Not wAchei Then
                    Reg1.Rais01Vinc5SM.Value = VB6Methods.String6(6, "0")
                Else
                    Reg1.Rais01Vinc5SM.Value = VB6Methods.Format6(vtVincRais(wVinc).Vinc5SM, "000000", 0, 0)
                End If
            End If
            ' This follows the same rule for the accumulated count, falling back to the VincAc5SM
            ' of the matching vtVincRais entry.
            If VB6Methods.IsNumeric6(wVincAc5SM) Then
                Reg1.Rais01VincAc5SM.Value = VB6Methods.Format6(Trim(wVincAc5SM), "000000", 0, 0)
            Else
                wAchei = False
                For wVinc = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(wVinc).FilialPrinc = dsetrai.Fields.Item("raiNroFilial").Value And vtVincRais(wVinc).InscrVinc = dsetrai.Fields.Item("raiInscrVinc").Value Then
                        wAchei = True
                        Exit For
                    End If
                Next wVinc
                If Not wAchei Then
                    Reg1.Rais01VincAc5SM.Value = VB6Methods.String6(6, "0")
                Else
                    Reg1.Rais01VincAc5SM.Value = VB6Methods.Format6(vtVincRais(wVinc).VincAc5SM, "000000", 0, 0)
                End If
            End If
        Else
            Reg1.Rais01Vinc5SM.Value = VB6Methods.String6(6, "0")
            Reg1.Rais01VincAc5SM.Value = VB6Methods.String6(6, "0")
        End If
        ' Blank columns 17 to 22 are replaced with 0 in vtPrFil itself, so the shared array keeps
        ' the change. Each percentage is then formatted to three digits.
        If dsetrai.Fields.Item("raiCodGRPS").Value = 0 Then
            If Trim(vtPrFil(wFilRais, 17)) = "" Then
                vtPrFil(wFilRais, 17) = 0
            End If
            If Trim(vtPrFil(wFilRais, 18)) = "" Then
                vtPrFil(wFilRais, 18) = 0
            End If
            If Trim(vtPrFil(wFilRais, 19)) = "" Then
                vtPrFil(wFilRais, 19) = 0
            End If
            If Trim(vtPrFil(wFilRais, 20)) = "" Then
                vtPrFil(wFilRais, 20) = 0
            End If
            If Trim(vtPrFil(wFilRais, 21)) = "" Then
                vtPrFil(wFilRais, 21) = 0
            End If
            If Trim(vtPrFil(wFilRais, 22)) = "" Then
                vtPrFil(wFilRais, 22) = 0
            End If
            Reg1.Rais01PorcServProprio.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 17)), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 18)), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 19)), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 20)), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 21)), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 22)), "000", 0, 0)

            ' Columns 25 to 32 hold pairs of CNPJ and value. A blank CNPJ in 25, 27, 29 or 31
            ' becomes 0. A value in 26, 28, 30 or 32 becomes 0 when blank and otherwise passes
            ' through fSoNumeros, and is then formatted to nine digits, while CNPJs are formatted
            ' to fourteen.
            If Trim(vtPrFil(wFilRais, 25)) = "" Then
                vtPrFil(wFilRais, 25) = 0
            End If
            If Trim(vtPrFil(wFilRais, 26)) = "" Then
                vtPrFil(wFilRais, 26) = 0
            Else
                vtPrFil(wFilRais, 26) = fSoNumeros(vtPrFil(wFilRais, 26))
            End If
            If Trim(vtPrFil(wFilRais, 27)) = "" Then
                vtPrFil(wFilRais, 27) = 0
            End If
            If Trim(vtPrFil(wFilRais, 28)) = "" Then
                vtPrFil(wFilRais, 28) = 0
            Else
                vtPrFil(wFilRais, 28) = fSoNumeros(vtPrFil(wFilRais, 28))
            End If
            If Trim(vtPrFil(wFilRais, 29)) = "" Then
                vtPrFil(wFilRais, 29) = 0
            End If
            If Trim(vtPrFil(wFilRais, 30)) = "" Then
                vtPrFil(wFilRais, 30) = 0
            Else
                vtPrFil(wFilRais, 30) = fSoNumeros(vtPrFil(wFilRais, 30))
            End If
            If Trim(vtPrFil(wFilRais, 31)) = "" Then
                vtPrFil(wFilRais, 31) = 0
            End If
            If Trim(vtPrFil(wFilRais, 32)) = "" Then
                vtPrFil(wFilRais, 32) = 0
            Else
                vtPrFil(wFilRais, 32) = fSoNumeros(vtPrFil(wFilRais, 32))
            End If

            Reg1.Rais01CNPJSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 25)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 26)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 27)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 28)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 29)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 30)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 31)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 32)), "000000000", 0, 0)
        Else
            ' Group rows apply the same blank-to-0 defaults and fSoNumeros cleanup to the
            ' form-level grp/gpr variables, overwriting them in place.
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
            Reg1.Rais01PorcServProprio.Value = VB6Methods.Format6(Trim(grpPorcServProp), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = VB6Methods.Format6(Trim(grpPorcAdmCozinha), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = VB6Methods.Format6(Trim(grpPorcRefConv), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = VB6Methods.Format6(Trim(grpPorcRefTransp), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = VB6Methods.Format6(Trim(grpPorcCestaAlim), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = VB6Methods.Format6(Trim(grpPorcAlimConv), "000", 0, 0)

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

            Reg1.Rais01CNPJSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(grpCNPJSindPatrContrAssoc), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrAssoc), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrSind), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrSind), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrAssist), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrAssist), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrConfed), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrConfed), "000000000", 0, 0)
        End If
        ' An "S" flag gives "1" and a date written as day, month and four-digit year. The date
        ' comes from column 24, or is eight zeros when IsDate6 rejects it. Any other flag gives
        ' "2" with eight zeros. For group rows a non-blank grpIndEncer decides the flag, column 23
        ' is used only when it is blank, and the date always comes from column 24.
        If dsetrai.Fields.Item("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(wFilRais, 23)) = "S" Then
                Reg1.Rais01IndEncerr.Value = "1"
                If Not VB6Methods.IsDate6(vtPrFil(wFilRais, 24)) Then
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                Else
                    z = VB6Methods.CDate6(vtPrFil(wFilRais, 24))
                    Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(z), "00", 0, 0) & VB6Methods.Format6(Month(z), "00", 0, 0) & VB6Methods.Format6(Year(z), "0000", 0, 0)
                End If
            Else
                Reg1.Rais01IndEncerr.Value = "2"
                Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
            End If
        Else
            If Trim(grpIndEncer) <> "" Then
                If UCase(Trim(grpIndEncer)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not VB6Methods.IsDate6(vtPrFil(wFilRais, 24)) Then
                        Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                    Else
                        z = VB6Methods.CDate6(vtPrFil(wFilRais, 24))
                        Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(z), "00", 0, 0) & VB6Methods.Format6(Month(z), "00", 0, 0) & VB6Methods.Format6(Year(z), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                End If
            ElseIf UCase(vtPrFil(wFilRais, 23)) = "S" Then
                Reg1.Rais01IndEncerr.Value = "1"
                If Not VB6Methods.IsDate6(vtPrFil(wFilRais, 24)) Then
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                Else
                    z = VB6Methods.CDate6(vtPrFil(wFilRais, 24))
                    Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(z), "00", 0, 0) & VB6Methods.Format6(Month(z), "00", 0, 0) & VB6Methods.Format6(Year(z), "0000", 0, 0)
                End If
            Else
                Reg1.Rais01IndEncerr.Value = "2"
                Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
            End If
        End If
        ' Non-group rows use column 33, where "S" gives "1" and anything else gives "2".
        If dsetrai.Fields.Item("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(wFilRais, 33)) = "S" Then
                Reg1.Rais01Atividade.Value = "1"
            Else
                Reg1.Rais01Atividade.Value = "2"
            End If
        Else
            ' For groups a non-blank gprAtividade decides this activity flag. Column 33 is
            ' used only when it is blank.
            If Trim(gprAtividade) <> "" Then
                If UCase(Trim(gprAtividade)) = "S" Then
                    Reg1.Rais01Atividade.Value = "1"
                Else
                    Reg1.Rais01Atividade.Value = "2"
                End If
            ElseIf UCase(vtPrFil(wFilRais, 33)) = "S" Then
                Reg1.Rais01Atividade.Value = "1"
            Else
                Reg1.Rais01Atividade.Value = "2"
            End If
        End If
        ' A blank column 7 gives fourteen zeros with indicator "2". Otherwise its fourteen-digit
        ' CNPJ is written with indicator "1".
        If Trim(vtPrFil(wFilRais, 7)) = "" Then
            Reg1.Rais01CNPJCentralizadora.Value = VB6Methods.String6(14, "0")
            Reg1.Rais01IdCentralPgContrSind.Value = "2"
        Else
            Reg1.Rais01CNPJCentralizadora.Value = VB6Methods.Format6(Trim(vtPrFil(wFilRais, 7)), "00000000000000", 0, 0)
            Reg1.Rais01IdCentralPgContrSind.Value = "1"
        End If
        ' Column 8 is copied after Trim only, with no padding or check.
        Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(wFilRais, 8))
        ' Reference years of 2013 or later take column 35. Earlier years, and text that Val reads
        ' as 0, give two spaces.
        If Val(txeAnoRef.Text) >= 2013 Then
            Reg1.Rais01TpCtrlPonto.Value = Trim(vtPrFil(wFilRais, 35))
        Else
            Reg1.Rais01TpCtrlPonto.Value = Space(2)
        End If
        Reg1.Rais01Fill01.Value = Space(85)
        Reg1.Rais01UsoEmpr.Value = Space(11)
        Reg1.Rais01UltPos.Value = "1"
        ' The order of this concatenation is the record layout. Each field contributes only the
        ' text it holds, so the position of every field depends on the widths of all the fields
        ' before it.
        Reg1Tx = Reg1.Rais01NumSeq.Value & Reg1.Rais01Cgc.Value & Reg1.Rais01Prefixo.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Tipo.Value & Reg1.Rais01NomEmp.Value & Reg1.Rais01Endereco.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01EndNroResp.Value & Reg1.Rais01EndComplResp.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Bairro.Value & Reg1.Rais01Cep.Value & Reg1.Rais01CdMun.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Munic.Value & Reg1.Rais01UF.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01DDDTelFax.Value & Reg1.Rais01NroTelFax.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01EmailEstabelecimento.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Ativ.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Nat.Value & Reg1.Rais01Prop.Value & Reg1.Rais01DtBase.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01TpInsc.Value & Reg1.Rais01TpRAIS.Value & Reg1.Rais01Fill00.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01CgcAnt.Value & Reg1.Rais01AnoBase.Value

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
        Reg1Tx = Reg1Tx & Reg1.Rais01Fill01.Value & Reg1.Rais01UsoEmpr.Value & Reg1.Rais01UltPos.Value

        ' fGravaRAIS receives 1 through i as the record type. A -1 result aborts before UltTipo is
        ' changed.
        i = 1
        RsFun = fGravaRAIS(i)
        If RsFun = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If
        ' UltTipo is set only after a successful write, recording 1 as the last record type
        ' written.
        UltTipo = 1
        fGeraReg1 = 0

        Exit Function

' CR_TrataErros is given the branch number. Retry runs the failing statement again, Ignore
' continues with the statement after it, and any other answer returns -1.
vTrataErro:
        RetFun = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-1 Filial: " & dsetrai.Fields.Item("FilNroFilial").Value)
        Select Case RetFun
            Case MsgBoxResult.Retry : Resume
            Case MsgBoxResult.Ignore : Resume Next
            Case Else : fGeraReg1 = -1 : Exit Function
        End Select
    End Function
End Class
