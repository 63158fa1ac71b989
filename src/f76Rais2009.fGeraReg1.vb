' Builds the type-1 record of the RAIS file for the current dsetrai row, fills each Reg1 field as
' text, joins the fields into Reg1Tx and passes the record to fGravaRAIS(1). Values come from
' three sources: the dsetrai row, the per-filial matrix vtPrFil (located by FilNroFilial), and
' form-level group values used when raiCodGRPS is nonzero. In group mode a non-blank group value
' overrides the filial's value. The method reads and writes shared form state: it advances
' counters on entry, stores the inscription and phone parts, replaces blank cells of vtPrFil and
' the group variables with 0, and sets UltTipo after a successful write. It returns 0 on success
' and -1 on any failure.
Imports VBLibrary
Imports VBLibrary.VB6Methods

Partial Class f76Rais2009
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns -1 when a group lookup, the phone check or the write fails, or when the error
    ''' handler does not resume. On success the return value is never assigned, so the Short default
    ''' 0 comes back, and callers should test for -1 rather than for a specific success code.
    ''' </summary>
    Private Function fGeraReg1() As Short

        ' Li has two uses: first it holds the dash position inside the filial phone, then it
        ' becomes the vtPrFil row index, overwritten by the filial search loop.
        Dim wcod_msg As Short, Li As Short, RetPesq As Short
        Dim wTelefone As String = ""
        Dim iPosVinc As Short, wdata As Object, lAchouVinc As Boolean
        Dim CpoAux0 As String = "", CpoAux1 As String = "", CpoAux2 As String = ""

        On Error GoTo erro_processo

        ' These three counters advance before any check, so they stay advanced even when the
        ' function later returns -1. vrNrSeq feeds the six-digit sequence field and iNroPrefixo
        ' the two-digit prefix: 7 gives "000007" and 3 gives "03".
        vrRegDisq += 1
        vrNrSeq += 1 : iNroPrefixo += 1

        ' For group rows fPesqGrp runs first. The group branch further down reads form-level
        ' values (rua, numero, complem, bairro, cep, cdmunic, cidade, estado, DDDTelefoneGrp,
        ' NroTelefoneGrp) that this method never assigns, so they must already hold this group's
        ' data when that branch runs.
        If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
            RetPesq = fPesqGrp(VB6SpecialMethods.ByVal6(dsetrai.Fields("raiCodGRPS").Value))
            If RetPesq = -1 Then
                Return -1
            End If
        End If

        Reg1.Rais01NumSeq.Value = Format6(vrNrSeq, "000000", 0, 0)

        ' With opTpProc(0) selected, empTipoEmpresa "1" picks the full CNPJ and any other value
        ' picks the CEI. Otherwise the CNPJ is used whenever it is non-null and non-blank, with
        ' the CEI as fallback. Both are zero-padded to 14 digits. The Rais01TpInsc block further
        ' down repeats this same decision to emit "1" or "3", so the two blocks must change
        ' together.
        If opTpProc(0).Value Then
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        Else
            'PIS deve ser o mesmo de entrega e recebimento
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        End If

        'Prefixo de cada estabelecimento é diferente ???????
        InscrFilial = Reg1.Rais01Cgc.Value
        Reg1.Rais01Prefixo.Value = Format6(iNroPrefixo, "00", 0, 0)

        Reg1.Rais01Tipo.Value = "1"

        'Nome da empresa em caracteres maisculos e minusculos e sem caracteres especiais
        If opTpProc(0).Value Then
            ' The name comes from the company's razao social when opTpProc(0) is selected and from
            ' the filial's own name otherwise. A null source becomes 52 spaces, while a present
            ' name only has its accents removed and is neither padded nor cut here.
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

        'Endereco completo do responsavel da empresa
        'Telefone de contato da Empresa
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then ' Opção de usar os dados da filial
            ' In filial mode each null address field falls back to a filler: spaces for text and
            ' zeros for numbers, with widths 40, 6, 21, 19, 8, 7, 30 and 2. The street line starts
            ' with the description looked up for filCodTipoLogradouro in the "TPLOGRAD" table,
            ' then a space and the trimmed street name.
            If IsDBNull(dsetrai.Fields("filEndRua").Value) Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetrai.Fields("filCodTipoLogradouro").Value, 0) & " " & Trim("" & dsetrai.Fields("filEndRua").Value), True)
            End If

            'Endereco do responsavel da empresa
            If IsDBNull(dsetrai.Fields("filEndNumero").Value) Then
                Reg1.Rais01EndNroResp.Value = String6(6, "0")
            Else
                ' Prepending six zeros and keeping the rightmost six characters pads short numbers
                ' and cuts long ones from the left: "45" becomes "000045" and "1234567" becomes
                ' "234567".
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
                Reg1.Rais01Cep.Value = String6(8, "0")
            Else
                ' The CEP and the IBGE municipality code are trimmed and zero-padded to 8 and 7
                ' digits; for example "1310100" gives "01310100".
                Reg1.Rais01Cep.Value = Format6(Trim("" & dsetrai.Fields("filEndCEP").Value), "00000000", 0, 0)
            End If

            If IsDBNull(dsetrai.Fields("filCodMunIBGE").Value) Then
                Reg1.Rais01CdMun.Value = String6(7, "0")
            Else
                Reg1.Rais01CdMun.Value = Format6(Trim("" & dsetrai.Fields("filCodMunIBGE").Value), "0000000", 0, 0)
            End If

            If IsDBNull(dsetrai.Fields("filEndCidade").Value) Then
                Reg1.Rais01Munic.Value = Space(30)
            Else
                Reg1.Rais01Munic.Value = oLib.CR_fEliminaAcentos(Trim("" & dsetrai.Fields("filEndCidade").Value), True)
            End If

            If IsDBNull(dsetrai.Fields("filEndEstado").Value) Then
                Reg1.Rais01UF.Value = Space(2)
            Else
                Reg1.Rais01UF.Value = Trim("" & dsetrai.Fields("filEndEstado").Value)
            End If

            ' The filial phone must have the form area code, dash, number. A missing dash, or a
            ' non-numeric part on either side, raises message 374 naming the filial and returns -1
            ' before any record is written.
            wTelefone = Trim("" & dsetrai.Fields("filTelefone").Value)
            Li = InStr(wTelefone, "-")
            If Li = 0 Then
                'Erro
                wcod_msg = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                Return -1
            Else
                If Not IsNumeric6(Mid(wTelefone, 1, Li - 1)) Then
                    'Erro
                    wcod_msg = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                    Return -1
                End If
                If Not IsNumeric6(Mid(wTelefone, Li + 1, Len6(wTelefone))) Then
                    'Erro
                    wcod_msg = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
                    Return -1
                End If
                ' Worked case: "011-32345678" gives Li = 4, area code "011" and number "32345678".
                ' Because the area code is longer than two characters, only its last two, "11",
                ' are kept. The split parts are stored in the form-level DDDTelefone and
                ' NroTelefone.
                DDDTelefone = Mid(wTelefone, 1, Li - 1)
                NroTelefone = Mid(wTelefone, Li + 1, Len6(wTelefone))
                If Len6(DDDTelefone) > 2 Then
                    Reg1.Rais01DDDTelFax.Value = Strings.Right(DDDTelefone, 2)
                Else
                    Reg1.Rais01DDDTelFax.Value = DDDTelefone
                End If
                Reg1.Rais01NroTelFax.Value = NroTelefone
            End If
        Else ' Opção de usar os dados do Grupo
            ' Group mode uses the same fillers and widths as filial mode. Here a value counts as
            ' missing when it trims to blank rather than when it is null, and the street gets no
            ' logradouro-type prefix.
            If Trim(rua) = "" Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(Trim(rua), True)
            End If

            'Endereco do responsavel da empresa
            If Trim(numero) = "" Then
                Reg1.Rais01EndNroResp.Value = String6(6, "0")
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
                Reg1.Rais01Cep.Value = String6(8, "0")
            Else
                Reg1.Rais01Cep.Value = Format6(Trim(cep), "00000000", 0, 0)
            End If

            If Trim(cdmunic) = "" Then
                Reg1.Rais01CdMun.Value = String6(7, "0")
            Else
                Reg1.Rais01CdMun.Value = Format6(Trim(cdmunic), "0000000", 0, 0)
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

            ' The group phone parts are used as they are, with no dash or numeric check; the only
            ' change is that an area code longer than two characters is cut to its last two.
            If Len6(DDDTelefoneGrp) > 2 Then
                Reg1.Rais01DDDTelFax.Value = Strings.Right(DDDTelefoneGrp, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp
            End If
            Reg1.Rais01NroTelFax.Value = NroTelefoneGrp

        End If

        ' fPesqParGrp runs after the address block and before the grp and gpr parameters below are
        ' read (grpAtivEcon, grpNatJurid, grpPartPAT and the others).
        If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
            RetPesq = fPesqParGrp(VB6SpecialMethods.ByVal6(dsetrai.Fields("raiCodGRPS").Value))
            If RetPesq = -1 Then
                Return -1
            End If
        End If
        ' This is a linear search for the current filial in vtFil from 1 to NroFil. If no entry
        ' matches, the loop ends with Li at NroFil + 1, and every vtPrFil(Li, ...) read below uses
        ' that index.
        For Li = 1 To NroFil
            If vtFil(Li) = dsetrai.Fields("FilNroFilial").Value Then
                Exit For
            End If
        Next

        ' vtPrFil columns feed fields by position: 1 Nat, 2 Ativ, 3 Prop, 4 DtBase, 6 email, 7
        ' CNPJCentralizadora, 8 IndSindicalizada, 11 PartPAT, 12/13/34 IndPorte, 14 Simples, 15/16
        ' the link counts, 17-22 the percentages, 23/24 the closing flag and date, 25-32 the union
        ' CNPJ/value pairs, and 33 Atividade.
        Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(Li, 6))

        ' Group rows take activity, nature, owners and base month from the group when that value
        ' is not blank, and from the filial's column otherwise. These four fields are padded to 7,
        ' 4, 2 and 2 digits.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            Reg1.Rais01Ativ.Value = Format6(Trim(vtPrFil(Li, 2)), "0000000", 0, 0)
            Reg1.Rais01Nat.Value = Format6(Trim(vtPrFil(Li, 1)), "0000", 0, 0)
            Reg1.Rais01Prop.Value = Format6(Trim(vtPrFil(Li, 3)), "00", 0, 0)
            Reg1.Rais01DtBase.Value = Format6(Trim(vtPrFil(Li, 4)), "00", 0, 0)
        Else
            If Trim(grpAtivEcon) <> "" Then
                Reg1.Rais01Ativ.Value = Format6(Trim(grpAtivEcon), "0000000", 0, 0)
            Else
                Reg1.Rais01Ativ.Value = Format6(Trim(vtPrFil(Li, 2)), "0000000", 0, 0)
            End If
            If Trim(grpNatJurid) <> "" Then
                Reg1.Rais01Nat.Value = Format6(Trim(grpNatJurid), "0000", 0, 0)
            Else
                Reg1.Rais01Nat.Value = Format6(Trim(vtPrFil(Li, 1)), "0000", 0, 0)
            End If
            If Trim(grpNroProp) <> "" Then
                Reg1.Rais01Prop.Value = Format6(Trim(grpNroProp), "00", 0, 0)
            Else
                Reg1.Rais01Prop.Value = Format6(Trim(vtPrFil(Li, 3)), "00", 0, 0)
            End If
            If Trim(grpMesDtBase) <> "" Then
                Reg1.Rais01DtBase.Value = Format6(Trim(grpMesDtBase), "00", 0, 0)
            Else
                Reg1.Rais01DtBase.Value = Format6(Trim(vtPrFil(Li, 4)), "00", 0, 0)
            End If
        End If

        'Tipo de inscricao da empresa
        If opTpProc(0).Value Then
            If Trim(dsetrai.Fields("empTipoEmpresa").Value) = 1 Then
                Reg1.Rais01TpInsc.Value = "1"
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        Else
            'PIS deve ser o mesmo de entrega e recebimento
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                Reg1.Rais01TpInsc.Value = "1"
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        End If

        'Tipo da RAIS
        If dsetrai.Fields("raiNegativa").Value = 0 Then
            Reg1.Rais01TpRAIS.Value = "0"
        Else
            Reg1.Rais01TpRAIS.Value = "1"
        End If

        Reg1.Rais01Fill00.Value = "00"

        'Inscricao cei alterada ??????????
        If dsetrai.Fields("raiInscrVinc").Value = String6(14, "0") Then
            ' When raiInscrVinc is fourteen zeros, the previous-inscription field is twelve zeros.
            ' Otherwise only the first 12 characters are kept, so "12345678000190" becomes
            ' "123456780001".
            Reg1.Rais01CgcAnt.Value = String6(12, "0")
        Else
            Reg1.Rais01CgcAnt.Value = Format6((Strings.Left(dsetrai.Fields("raiInscrVinc").Value, 12)), "000000000000", 0, 0)
        End If

        'Ano Base da RAIS
        Reg1.Rais01AnoBase.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)

        'Porte da Empresa
        If UCase(vtPrFil(Li, 12)) = "S" Then
            ' The size flags are tested in a fixed order: column 12, then 13, then 34, and the
            ' first "S" wins. Column 12 gives "1", 13 gives "2", 34 gives "4", and no "S" gives
            ' "3". If columns 12 and 13 are both "S", the result is "1".
            Reg1.Rais01IndPorte.Value = "1"
        ElseIf UCase(vtPrFil(Li, 13)) = "S" Then
            Reg1.Rais01IndPorte.Value = "2"
        ElseIf UCase(vtPrFil(Li, 34)) = "S" Then
            Reg1.Rais01IndPorte.Value = "4"
        Else
            Reg1.Rais01IndPorte.Value = "3"
        End If

        If UCase(vtPrFil(Li, 14)) = "S" Then
            Reg1.Rais01Simples.Value = "1"
        Else
            Reg1.Rais01Simples.Value = "2"
        End If

        ' In filial mode the PAT field reads column 11. In group mode a non-blank grpPartPAT
        ' decides, and any value other than "S" (in any case) yields "2"; column 11 is used only
        ' when the group value is blank.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(Li, 11)) = "S" Then
                Reg1.Rais01PartPAT.Value = "1"
            Else
                Reg1.Rais01PartPAT.Value = "2"
            End If
        Else  'Pega do grupo
            If Trim(grpPartPAT) <> "" Then
                If UCase(grpPartPAT) = "S" Then
                    Reg1.Rais01PartPAT.Value = "1"
                Else
                    Reg1.Rais01PartPAT.Value = "2"
                End If
            Else
                If UCase(vtPrFil(Li, 11)) = "S" Then
                    Reg1.Rais01PartPAT.Value = "1"
                Else
                    Reg1.Rais01PartPAT.Value = "2"
                End If
            End If

        End If

        'Nro de vinculos serviços unificados nos ultimos 12 meses
        CpoAux0 = ""
        ' CpoAux0 holds the PAT flag again and gates the two link counts. CpoAux1 and CpoAux2
        ' receive a six-digit count only when their source is numeric; otherwise they stay "". In
        ' filial mode the flag is uppercased but not trimmed, so the cell must be exactly "S". In
        ' group mode a non-blank grpPartPAT is normalised to "S" or "N".
        CpoAux1 = ""
        CpoAux2 = ""
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            CpoAux0 = UCase(vtPrFil(Li, 11))
            If IsNumeric6(vtPrFil(Li, 15)) Then
                CpoAux1 = Format6(Trim(vtPrFil(Li, 15)), "000000", 0, 0)
            End If
            If IsNumeric6(vtPrFil(Li, 16)) Then
                CpoAux2 = Format6(Trim(vtPrFil(Li, 16)), "000000", 0, 0)
            End If
        Else  'Opção Usar dados por unidade com grupo
            If Trim(grpPartPAT) <> "" Then
                If UCase(Trim(grpPartPAT)) = "S" Then
                    CpoAux0 = "S"
                Else
                    CpoAux0 = "N"
                End If
            Else
                CpoAux0 = UCase(vtPrFil(Li, 11))
            End If
            If IsNumeric6(grpVinc5SM) Then
                CpoAux1 = Format6(Trim(grpVinc5SM), "000000", 0, 0)
            End If
            If IsNumeric6(grpVincAc5SM) Then
                CpoAux2 = Format6(Trim(grpVincAc5SM), "000000", 0, 0)
            End If
        End If

        ' With PAT set, each count comes from CpoAux1 or CpoAux2 when that holds a number.
        ' Otherwise it comes from the vtVincRais entry whose FilialPrinc and InscrVinc equal this
        ' row's raiNroFilial and raiInscrVinc, or is six zeros when no entry matches. Without PAT,
        ' both counts are six zeros.
        If CpoAux0 = "S" Then
            If IsNumeric6(CpoAux1) Then
                Reg1.Rais01Vinc5SM.Value = Format6(Trim(CpoAux1), "000000", 0, 0)
            Else
                lAchouVinc = False
                ' lAchouVinc records whether the loop broke on a match. After a full pass with no match,
                ' iPosVinc points one past the last entry, so vtVincRais(iPosVinc) is read only when lAchouVinc
                ' is True.
                For iPosVinc = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(iPosVinc).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And vtVincRais(iPosVinc).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                        lAchouVinc = True
                        Exit For
                    End If
                Next
                If lAchouVinc = False Then
                    Reg1.Rais01Vinc5SM.Value = String6(6, "0")
                Else
                    Reg1.Rais01Vinc5SM.Value = Format6(vtVincRais(iPosVinc).Vinc5SM, "000000", 0, 0)
                End If
            End If
            If IsNumeric6(CpoAux2) Then
                Reg1.Rais01VincAc5SM.Value = Format6(Trim(CpoAux2), "000000", 0, 0)
            Else
                ' The second count repeats the same search on its own, so the two counts can come
                ' from different sources: one from CpoAux and the other from vtVincRais.
                lAchouVinc = False
                For iPosVinc = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(iPosVinc).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And vtVincRais(iPosVinc).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                        lAchouVinc = True
                        Exit For
                    End If
                Next
                If lAchouVinc = False Then
                    Reg1.Rais01VincAc5SM.Value = String6(6, "0")
                Else
                    Reg1.Rais01VincAc5SM.Value = Format6(vtVincRais(iPosVinc).VincAc5SM, "000000", 0, 0)
                End If
            End If
        Else
            Reg1.Rais01Vinc5SM.Value = String6(6, "0")
            Reg1.Rais01VincAc5SM.Value = String6(6, "0")
        End If

        ' Blank percentage cells are overwritten with 0 inside vtPrFil itself, so the change stays
        ' in the shared matrix for later calls. Each percentage is then padded to three digits;
        ' for example "5" becomes "005".
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            'PERCENTUAIS CNAEs
            If Trim(vtPrFil(Li, 17)) = "" Then vtPrFil(Li, 17) = 0
            If Trim(vtPrFil(Li, 18)) = "" Then vtPrFil(Li, 18) = 0
            If Trim(vtPrFil(Li, 19)) = "" Then vtPrFil(Li, 19) = 0
            If Trim(vtPrFil(Li, 20)) = "" Then vtPrFil(Li, 20) = 0
            If Trim(vtPrFil(Li, 21)) = "" Then vtPrFil(Li, 21) = 0
            If Trim(vtPrFil(Li, 22)) = "" Then vtPrFil(Li, 22) = 0
            Reg1.Rais01PorcServProprio.Value = Format6(Trim(vtPrFil(Li, 17)), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = Format6(Trim(vtPrFil(Li, 18)), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = Format6(Trim(vtPrFil(Li, 19)), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = Format6(Trim(vtPrFil(Li, 20)), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = Format6(Trim(vtPrFil(Li, 21)), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = Format6(Trim(vtPrFil(Li, 22)), "000", 0, 0)
            'Contribuições e mensalidades
            If Trim(vtPrFil(Li, 25)) = "" Then vtPrFil(Li, 25) = 0
            ' The value columns 26, 28, 30 and 32 pass through fSoNumeros when not blank, and the
            ' result is stored back into vtPrFil. The CNPJ columns 25, 27, 29 and 31 only get the
            ' blank-to-0 replacement. Values are padded to nine digits and CNPJs to fourteen; for
            ' example "12550" becomes "000012550".
            If Trim(vtPrFil(Li, 26)) = "" Then
                vtPrFil(Li, 26) = 0
            Else
                vtPrFil(Li, 26) = fSoNumeros(vtPrFil(Li, 26))
            End If
            If Trim(vtPrFil(Li, 27)) = "" Then vtPrFil(Li, 27) = 0
            If Trim(vtPrFil(Li, 28)) = "" Then
                vtPrFil(Li, 28) = 0
            Else
                vtPrFil(Li, 28) = fSoNumeros(vtPrFil(Li, 28))
            End If
            If Trim(vtPrFil(Li, 29)) = "" Then vtPrFil(Li, 29) = 0
            If Trim(vtPrFil(Li, 30)) = "" Then
                vtPrFil(Li, 30) = 0
            Else
                vtPrFil(Li, 30) = fSoNumeros(vtPrFil(Li, 30))
            End If
            If Trim(vtPrFil(Li, 31)) = "" Then vtPrFil(Li, 31) = 0
            If Trim(vtPrFil(Li, 32)) = "" Then
                vtPrFil(Li, 32) = 0
            Else
                vtPrFil(Li, 32) = fSoNumeros(vtPrFil(Li, 32))
            End If
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = Format6(Trim(vtPrFil(Li, 25)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = Format6(Trim(vtPrFil(Li, 26)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = Format6(Trim(vtPrFil(Li, 27)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = Format6(Trim(vtPrFil(Li, 28)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = Format6(Trim(vtPrFil(Li, 29)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = Format6(Trim(vtPrFil(Li, 30)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = Format6(Trim(vtPrFil(Li, 31)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = Format6(Trim(vtPrFil(Li, 32)), "000000000", 0, 0)
        Else
            ' Group mode applies the same blank-to-0 and fSoNumeros steps to the form-level group
            ' variables and overwrites them. For these percentages and union amounts there is no
            ' fallback to vtPrFil, so a blank group value becomes zeros even when the filial has a
            ' value.
            If Trim(grpPorcServProp) = "" Then grpPorcServProp = 0
            If Trim(grpPorcAdmCozinha) = "" Then grpPorcAdmCozinha = 0
            If Trim(grpPorcRefConv) = "" Then grpPorcRefConv = 0
            If Trim(grpPorcRefTransp) = "" Then grpPorcRefTransp = 0
            If Trim(grpPorcCestaAlim) = "" Then grpPorcCestaAlim = 0
            If Trim(grpPorcAlimConv) = "" Then grpPorcAlimConv = 0
            Reg1.Rais01PorcServProprio.Value = Format6(Trim(grpPorcServProp), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = Format6(Trim(grpPorcAdmCozinha), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = Format6(Trim(grpPorcRefConv), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = Format6(Trim(grpPorcRefTransp), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = Format6(Trim(grpPorcCestaAlim), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = Format6(Trim(grpPorcAlimConv), "000", 0, 0)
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
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = Format6(Trim(grpCNPJSindPatrContrAssoc), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = Format6(Trim(gprValorSindPatrContrAssoc), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = Format6(Trim(gprCNPJSindPatrContrSind), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = Format6(Trim(gprValorSindPatrContrSind), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = Format6(Trim(gprCNPJSindPatrContrAssist), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = Format6(Trim(gprValorSindPatrContrAssist), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = Format6(Trim(gprCNPJSindPatrContrConfed), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = Format6(Trim(gprValorSindPatrContrConfed), "000000000", 0, 0)
        End If

        'Indicador de encerramento de atividade
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            ' A closing flag of "S" yields "1" plus the date from column 24 written as DDMMYYYY:
            ' for example day 5 of month 3 gives "05" and "03", followed by the four-digit year. A
            ' date that IsDate6 rejects gives eight zeros. Any other flag yields "2" with eight
            ' zeros.
            If UCase(vtPrFil(Li, 23)) = "S" Then
                Reg1.Rais01IndEncerr.Value = "1"
                If Not IsDate6(vtPrFil(Li, 24)) Then
                    Reg1.Rais01DataEncerr.Value = String6(8, "0")
                Else
                    wdata = CDate6(vtPrFil(Li, 24))
                    Reg1.Rais01DataEncerr.Value = Format6(Day(wdata), "00", 0, 0) & _
                                                  Format6(Month(wdata), "00", 0, 0) & _
                                                  Format6(Year(wdata), "0000", 0, 0)
                End If
            Else
                Reg1.Rais01IndEncerr.Value = "2"
                Reg1.Rais01DataEncerr.Value = String6(8, "0")
            End If
        Else  'Opção Usar Grupo
            ' In group mode only the flag comes from grpIndEncer; the closing date is still read
            ' from the filial's column 24. A blank group flag falls back to the filial logic for
            ' both the flag and the date.
            If Trim(grpIndEncer) <> "" Then
                If UCase(Trim(grpIndEncer)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not IsDate6(vtPrFil(Li, 24)) Then
                        Reg1.Rais01DataEncerr.Value = String6(8, "0")
                    Else
                        wdata = CDate6(vtPrFil(Li, 24))
                        Reg1.Rais01DataEncerr.Value = Format6(Day(wdata), "00", 0, 0) & _
                                                      Format6(Month(wdata), "00", 0, 0) & _
                                                      Format6(Year(wdata), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = String6(8, "0")
                End If
            Else
                If UCase(vtPrFil(Li, 23)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not IsDate6(vtPrFil(Li, 24)) Then
                        Reg1.Rais01DataEncerr.Value = String6(8, "0")
                    Else
                        wdata = CDate6(vtPrFil(Li, 24))
                        Reg1.Rais01DataEncerr.Value = Format6(Day(wdata), "00", 0, 0) & _
                                                      Format6(Month(wdata), "00", 0, 0) & _
                                                      Format6(Year(wdata), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = String6(8, "0")
                End If
            End If
        End If

        'Atividade
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            ' The activity field follows the same pattern: column 33, or in group mode a non-blank
            ' gprAtividade; "S" gives "1" and anything else gives "2".
            If UCase(vtPrFil(Li, 33)) = "S" Then
                Reg1.Rais01Atividade.Value = "1"
            Else
                Reg1.Rais01Atividade.Value = "2"
            End If
        Else  'Opção Usar Grupo
            If Trim(gprAtividade) <> "" Then
                If UCase(Trim(gprAtividade)) = "S" Then
                    Reg1.Rais01Atividade.Value = "1"
                Else
                    Reg1.Rais01Atividade.Value = "2"
                End If
            Else
                If UCase(vtPrFil(Li, 33)) = "S" Then
                    Reg1.Rais01Atividade.Value = "1"
                Else
                    Reg1.Rais01Atividade.Value = "2"
                End If
            End If
        End If

        ' A blank column 7 means there is no centralizing CNPJ, giving fourteen zeros and
        ' indicator "2". Otherwise the CNPJ is padded to fourteen digits and the indicator is "1".
        If Trim(vtPrFil(Li, 7)) = "" Then
            Reg1.Rais01CNPJCentralizadora.Value = String6(14, "0")
            Reg1.Rais01IdCentralPgContrSind.Value = "2"
        Else
            Reg1.Rais01CNPJCentralizadora.Value = Format6(Trim(vtPrFil(Li, 7)), "00000000000000", 0, 0)
            Reg1.Rais01IdCentralPgContrSind.Value = "1"
        End If

        ' The union indicator is copied trimmed with no default, so a blank column 8 leaves this
        ' field empty.
        Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(Li, 8))
        ' These are fixed trailing values: 89 spaces of filler, 11 spaces for company use, and "1"
        ' as the last position.
        Reg1.Rais01Fill01.Value = Space(89)
        Reg1.Rais01UsoEmpr.Value = Space(11)
        Reg1.Rais01UltPos.Value = "1"

        'Preparar reg tipo 1
        Reg1Tx = Reg1.Rais01NumSeq.Value & Reg1.Rais01Cgc.Value & Reg1.Rais01Prefixo.Value
        ' The order of this concatenation is the record layout. Fields such as the name, email and
        ' phone are not padded in this method, so where later fields land depends on this order
        ' and on the lengths of those values. Reordering or inserting a line here shifts every
        ' field after it.
        Reg1Tx += Reg1.Rais01Tipo.Value & Reg1.Rais01NomEmp.Value & Reg1.Rais01Endereco.Value
        Reg1Tx += Reg1.Rais01EndNroResp.Value & Reg1.Rais01EndComplResp.Value
        Reg1Tx += Reg1.Rais01Bairro.Value & Reg1.Rais01Cep.Value & Reg1.Rais01CdMun.Value
        Reg1Tx += Reg1.Rais01Munic.Value & Reg1.Rais01UF.Value
        Reg1Tx += Reg1.Rais01DDDTelFax.Value & Reg1.Rais01NroTelFax.Value
        Reg1Tx += Reg1.Rais01EmailEstabelecimento.Value
        Reg1Tx += Reg1.Rais01Ativ.Value
        Reg1Tx += Reg1.Rais01Nat.Value & Reg1.Rais01Prop.Value & Reg1.Rais01DtBase.Value
        Reg1Tx += Reg1.Rais01TpInsc.Value & Reg1.Rais01TpRAIS.Value
        Reg1Tx += Reg1.Rais01Fill00.Value
        Reg1Tx += Reg1.Rais01CgcAnt.Value
        Reg1Tx += Reg1.Rais01AnoBase.Value
        Reg1Tx += Reg1.Rais01IndPorte.Value & Reg1.Rais01Simples.Value & Reg1.Rais01PartPAT.Value
        Reg1Tx += Reg1.Rais01Vinc5SM.Value & Reg1.Rais01VincAc5SM.Value
        Reg1Tx += Reg1.Rais01PorcServProprio.Value & Reg1.Rais01PorcAdmCozinha.Value
        Reg1Tx += Reg1.Rais01PorcRefConvenio.Value & Reg1.Rais01PorcRefTransp.Value
        Reg1Tx += Reg1.Rais01PorcCestaAlim.Value & Reg1.Rais01PorcAlimConvenio.Value
        Reg1Tx += Reg1.Rais01IndEncerr.Value & Reg1.Rais01DataEncerr.Value
        Reg1Tx += Reg1.Rais01CNPJSindPatrContrAssoc.Value & Reg1.Rais01ValorSindPatrContrAssoc.Value
        Reg1Tx += Reg1.Rais01CNPJSindPatrContrSind.Value & Reg1.Rais01ValorSindPatrContrSind.Value
        Reg1Tx += Reg1.Rais01CNPJSindPatrContrAssist.Value & Reg1.Rais01ValorSindPatrContrAssist.Value
        Reg1Tx += Reg1.Rais01CNPJSindPatrContrConfed.Value & Reg1.Rais01ValorSindPatrContrConfed.Value
        Reg1Tx += Reg1.Rais01Atividade.Value & Reg1.Rais01IdCentralPgContrSind.Value
        Reg1Tx += Reg1.Rais01CNPJCentralizadora.Value & Reg1.Rais01IndSindicalizada.Value
        Reg1Tx += Reg1.Rais01Fill01.Value
        Reg1Tx += Reg1.Rais01UsoEmpr.Value
        Reg1Tx += Reg1.Rais01UltPos.Value

        ' fGravaRAIS(1) receives no argument carrying Reg1Tx; both Reg1Tx and RsFun are
        ' form-level. UltTipo becomes 1 only after a successful write, so a failed write leaves
        ' the previous record type in place.
        RsFun = fGravaRAIS(1)
        If RsFun = -1 Then
            fGeraReg1 = -1 'Erro da funcao chamada acima
            Exit Function
        End If
        UltTipo = 1

        Exit Function

erro_processo:

        ' The shared handler decides what happens next: code 4 resumes at the failing statement,
        ' code 5 resumes at the next statement, and any other code makes the function return -1.
        ' The message names the filial through FilNroFilial.
        wcod_msg = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-1 Filial: " & dsetrai.Fields("FilNroFilial").Value)
        Select Case wcod_msg
            Case 4 'Resume
                Resume
            Case 5 'Resume Next
                Resume Next
        End Select
        fGeraReg1 = -1

    End Function

End Class
