' Builds one RAIS record of type "1" from the current row of dsetrai and hands it to fGravaRAIS(1)
' for writing. Each field of the Reg1 structure is first set to a fixed-width, zero- or
' space-filled value, and the fields are then joined in a set order into Reg1Tx. Values come from
' three places: the recordset row; the per-filial array vtPrFil, whose row is found by matching
' FilNroFilial against vtFil; and, when raiCodGRPS is nonzero, the class-level group variables,
' whose blank entries fall back to vtPrFil field by field. The class-level counters vrRegDisq,
' vrNrSeq and iNroPrefixo advance on every call, and UltTipo is set to 1 after a successful write.
' The function returns 0 on success and -1 on any failed lookup, invalid phone, failed write or
' aborted error.
Imports VBLibrary

Partial Friend Class f77Rais2012
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when the record was written and -1 otherwise. dsetrai must already be on the row
    ''' to export. vtFil, vtPrFil, NroFil and vtVincRais must already be filled, because each is
    ''' read here without being loaded.
    ''' </summary>
    Private Function fGeraReg1() As Short

        Dim i As Short
        Dim PosHif As Short
        Dim TelefoneFil As String
        Dim iRec As Short
        Dim iOpc As Short
        Dim RetPesq As Short
        Dim DtEncerramento As Object

        Dim Vinc5SM As String
        Dim VincAc5SM As String
        Dim OK As Boolean
        Dim TipoCNAE As String


        ' Any runtime error jumps to ErrTrap. There CR_TrataErros decides whether to retry the
        ' statement, skip it, or abort with -1.
        On Error GoTo ErrTrap

        ' These counters advance before any check. The sequence number and prefix written below
        ' therefore already count this record, and an early -1 return leaves them advanced.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1
        iNroPrefixo = iNroPrefixo + 1

        ' A nonzero group code needs the group lookup before any field is filled. A result of -1
        ' aborts at once, so no part of Reg1 is touched.
        If dsetrai.Fields!raiCodGRPS.Value <> 0 Then
            RetPesq = fPesqGrp(VB6SpecialMethods.ByVal6(dsetrai.Fields!raiCodGRPS.Value))
            If RetPesq = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If
        End If


        ' Numero Sequencial..: 01-06
        '    vrNrSeq
        Reg1.Rais01NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)

        ' CGC/CEI do Estab...: 07-20
        '    empCGCCPF   (empresas)
        '    filCGCCpf   (filiais )

        ' Somente para o GUIA.  filNomeFilial (filiais) por empRazaoSocial

        If opTpProc(0).Value = True Then
            ' With opTpProc(0) chosen, the company type picks the number: "1" uses filCGCCompleto,
            ' anything else uses filCEINumero. The other mode uses filCGCCompleto only when it is
            ' non-null and non-blank. The same choices are repeated for Rais01TpInsc, so the type
            ' code always matches the number written here. A 12-digit value gets two leading zeros
            ' from the 14-digit mask.
            If dsetrai.Fields!empTipoEmpresa.Value = "1" Then
                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields!filCGCCompleto.Value, "00000000000000", 0, 0)
            Else
                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields!filCEINumero.Value, "00000000000000", 0, 0)
            End If
        Else
            ' Null must be tested before Trim. A null CGC and a blank CGC both fall through to the
            ' CEI number.
            If Not IsDBNull(dsetrai.Fields!filCGCCompleto.Value) Then
                If Trim(dsetrai.Fields!filCGCCompleto.Value) <> "" Then
                    Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields!filCGCCompleto.Value, "00000000000000", 0, 0)
                Else
                    Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields!filCEINumero.Value, "00000000000000", 0, 0)
                End If
            Else
                Reg1.Rais01Cgc.Value = VB6Methods.Format6(dsetrai.Fields!filCEINumero.Value, "00000000000000", 0, 0)
            End If
        End If

        ' Keeps the formatted 14-character inscription in a class-level field, so it outlives this
        ' call.
        InscrFilial = Reg1.Rais01Cgc.Value

        ' Numero Prefixo ....: 21-22
        '   iNroPrefixo
        Reg1.Rais01Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)


        ' Tipo ( 1 ) ........: 23-23
        '   "1"
        Reg1.Rais01Tipo.Value = "1"

        ' Nome do Estab......: 24-75
        '    filNomeFilial (filiais)

        If opTpProc(0).Value = True Then

            ' A null name becomes 52 spaces, the width of positions 24-75. A non-null name only
            ' has its accents removed here.
            If IsDBNull(dsetrai.Fields!empRazaoSocial.Value) Then
                Reg1.Rais01NomEmp.Value = Space(52)
            Else
                Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields!empRazaoSocial.Value, True)
            End If

        Else

            If IsDBNull(dsetrai.Fields!filNomeFilial.Value) Then
                Reg1.Rais01NomEmp.Value = Space(52)
            Else
                Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields!filNomeFilial.Value, True)
            End If

        End If

        ' A zero group code takes the address and phone from the filial columns. A nonzero code
        ' takes them from the group variables such as rua, cep and DDDTelefoneGrp.
        If dsetrai.Fields!raiCodGRPS.Value = 0 Then

            ' Endereco...........: 76-131
            '    filEndRua           (filiais)

            If IsDBNull(dsetrai.Fields!filEndRua.Value) Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                ' The street is the text that CR_fGetCodPteCarac returns for the filial's
                ' logradouro-type code in table "TPLOGRAD", then a space, then the trimmed street.
                ' The '"" &' guards a null type code.
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetrai.Fields!filCodTipoLogradouro.Value, 0) & " " & Trim(dsetrai.Fields!filEndRua.Value), True)
            End If

            ' Numero Resp........: 132-137
            '   filEndNumero       (filiais)

            If IsDBNull(dsetrai.Fields!filEndNumero.Value) Then
                ' A null number is written as six zeros rather than spaces, matching the numeric
                ' field.
                Reg1.Rais01EndNroResp.Value = VB6Methods.String6(6, "0")
            Else
                ' Prefixing six zeros and keeping the rightmost six left-pads the value. "12"
                ' becomes "000012", and a longer value such as "1234567" keeps only "234567".
                Reg1.Rais01EndNroResp.Value = Strings.Right("000000" & Trim(dsetrai.Fields!filEndNumero.Value), 6)
            End If

            ' Complemento........: 138-158
            '   filEndComplem       (filiais)

            If IsDBNull(dsetrai.Fields!filEndComplem.Value) Then
                Reg1.Rais01EndComplResp.Value = Space(21)
            Else
                Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields!filEndComplem.Value, True)
            End If

            ' Bairro.............: 159-177
            '   filEndBairro        (filiais)

            If IsDBNull(dsetrai.Fields!filEndBairro.Value) Then
                Reg1.Rais01Bairro.Value = Space(19)
            Else
                Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim(dsetrai.Fields!filEndBairro.Value), True)
            End If

            ' CEP.................: 178-185
            '    filEndCEP           (filiais)

            If IsDBNull(dsetrai.Fields!filEndCEP.Value) Then
                Reg1.Rais01Cep.Value = VB6Methods.String6(8, "0")
            Else
                ' The "00000000" mask pads a short postal code on the left. For example, "1234567"
                ' becomes "01234567".
                Reg1.Rais01Cep.Value = VB6Methods.Format6(Trim(dsetrai.Fields!filEndCEP.Value), "00000000", 0, 0)
            End If

            ' Cod Municipio......: 186-192
            '    filCodMunIBGE       (filiais)

            If IsDBNull(dsetrai.Fields!filCodMunIBGE.Value) Then
                Reg1.Rais01CdMun.Value = VB6Methods.String6(7, "0")
            Else
                ' The municipality code is padded to seven digits. A null code gives seven zeros.
                Reg1.Rais01CdMun.Value = VB6Methods.Format6(Trim(dsetrai.Fields!filCodMunIBGE.Value), "0000000", 0, 0)
            End If

            ' Municipio..........: 193-222
            '    filEndCidade        (filiais)

            If IsDBNull(dsetrai.Fields!filEndCidade.Value) Then
                Reg1.Rais01Munic.Value = Space(30)
            Else
                Reg1.Rais01Munic.Value = oLib.CR_fEliminaAcentos(Trim(dsetrai.Fields!filEndCidade.Value), True)
            End If

            ' UF (Estado)........: 223-224
            '    filEndEstado        (filiais)
            If IsDBNull(dsetrai.Fields!filEndEstado.Value) Then
                Reg1.Rais01UF.Value = Space(2)
            Else
                ' The state is only trimmed. Its width depends on the stored value.
                Reg1.Rais01UF.Value = Trim(dsetrai.Fields!filEndEstado.Value)
            End If

            ' DDD + Nro Telefone.: 225-235
            '    filTelefone         (filiais)
            TelefoneFil = Trim("" & dsetrai.Fields!filTelefone.Value)
            ' The phone must look like "DDD-number". A value with no hyphen, including an empty or
            ' null phone (the '"" &' turns null into empty), shows message 374 with the filial
            ' number and aborts.
            PosHif = InStr(TelefoneFil, "-")
            If PosHif = 0 Then
                iOpc = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields!FilNroFilial.Value)
                fGeraReg1 = -1
                Exit Function
            Else
                ' Both sides of the hyphen must be numeric. "011-3456-7890" fails here, because
                ' the part after the first hyphen still holds a hyphen.
                If Not VB6Methods.IsNumeric6(Mid(TelefoneFil, 1, PosHif - 1)) Then
                    iOpc = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields!FilNroFilial.Value)
                    fGeraReg1 = -1
                    Exit Function
                End If
                If Not VB6Methods.IsNumeric6(Mid(TelefoneFil, PosHif + 1, VB6Methods.Len6(TelefoneFil))) Then
                    iOpc = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields!FilNroFilial.Value)
                    fGeraReg1 = -1
                    Exit Function
                End If
                ' DDDTelefone and NroTelefone are class-level fields, so the split phone stays
                ' available after this call. The Mid length of the whole string simply takes
                ' everything after the hyphen.
                DDDTelefone = Mid(TelefoneFil, 1, PosHif - 1)
                NroTelefone = Mid(TelefoneFil, PosHif + 1, VB6Methods.Len6(TelefoneFil))
                ' Only the last two DDD digits are kept. "011-34567890" gives "11" here, and the
                ' number becomes "034567890" after nine-digit left padding.
                If VB6Methods.Len6(DDDTelefone) > 2 Then
                    Reg1.Rais01DDDTelFax.Value = Strings.Right(DDDTelefone, 2)
                Else
                    Reg1.Rais01DDDTelFax.Value = DDDTelefone
                End If
                Reg1.Rais01NroTelFax.Value = Strings.Right("000000000" & NroTelefone, 9)
            End If

        Else

            ' The group branch applies the same blank-to-filler rules as the filial branch: 40
            ' spaces for the street, six zeros for the number, and so on. Here a blank string
            ' marks a missing value, since these are not database nulls.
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

            ' The group phone parts are not checked for a hyphen or digits here. They are cut or
            ' padded the same way as the filial phone.
            If VB6Methods.Len6(DDDTelefoneGrp) > 2 Then
                Reg1.Rais01DDDTelFax.Value = Strings.Right(DDDTelefoneGrp, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp
            End If

            Reg1.Rais01NroTelFax.Value = Strings.Right("000000000" & NroTelefoneGrp, 9)

        End If

        If dsetrai.Fields!raiCodGRPS.Value <> 0 Then
            ' The second group lookup runs only after the address block. A -1 aborts before the
            ' email and activity fields are built.
            RetPesq = fPesqParGrp(VB6SpecialMethods.ByVal6(dsetrai.Fields!raiCodGRPS.Value))
            If RetPesq = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If
        End If

        ' Email Estabelecimento.......: 236-275
        '    filEmail            (filiais)
        For i = 1 To NroFil
            ' This is a linear search for the filial's row in vtFil. On a match i keeps that
            ' index. With no match, the loop leaves i at NroFil + 1, and every later vtPrFil(i, …)
            ' read uses that value.
            If vtFil(i) = dsetrai.Fields!FilNroFilial.Value Then
                Exit For
            End If
        Next i
        ' From here on, i picks the vtPrFil row for every per-filial value. Column 6 supplies the
        ' email.
        Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(i, 6))

        ' Filial mode reads columns 2, 1, 3 and 4 for activity, legal nature, owner and base
        ' month. Group mode uses each group value when it is non-blank and otherwise the same
        ' column, so the two sources can mix within one record.
        If dsetrai.Fields!raiCodGRPS.Value = 0 Then

            ' Codigo Princ Ativ..: 276-283
            '    filCodAtividade     (filiais)
            Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(vtPrFil(i, 2)), "0000000", 0, 0)

            ' Codigo Nat Juridica: 284-287
            '    filCodNaturJurid    (filiais)
            Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(vtPrFil(i, 1)), "0000", 0, 0)

            ' Codigo Proprietario: 288-291
            '    filCodPropriet      (filiais)
            Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(vtPrFil(i, 3)), "0000", 0, 0)

            ' Data Base..........: 292-293
            '    filMesAnoDataBase       (filiais)
            Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(vtPrFil(i, 4)), "00", 0, 0)

        Else

            ' The "0000000" mask left-pads a short activity code with zeros. A month of "3"
            ' becomes "03" with the "00" mask further down.
            If Trim(grpAtivEcon) <> "" Then
                Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(grpAtivEcon), "0000000", 0, 0)
            Else
                Reg1.Rais01Ativ.Value = VB6Methods.Format6(Trim(vtPrFil(i, 2)), "0000000", 0, 0)
            End If

            If Trim(grpNatJurid) <> "" Then
                Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(grpNatJurid), "0000", 0, 0)
            Else
                Reg1.Rais01Nat.Value = VB6Methods.Format6(Trim(vtPrFil(i, 1)), "0000", 0, 0)
            End If

            If Trim(grpNroProp) <> "" Then
                Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(grpNroProp), "0000", 0, 0)
            Else
                Reg1.Rais01Prop.Value = VB6Methods.Format6(Trim(vtPrFil(i, 3)), "0000", 0, 0)
            End If

            If Trim(grpMesDtBase) <> "" Then
                Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(grpMesDtBase), "00", 0, 0)
            Else
                Reg1.Rais01DtBase.Value = VB6Methods.Format6(Trim(vtPrFil(i, 4)), "00", 0, 0)
            End If
        End If

        ' Tipo Inscricao......: 294-294
        '   empTipoEmpresa      (empresa)
        If opTpProc(0).Value = True Then
            ' The numeric 1 is compared with the trimmed text, so VB converts the types before
            ' comparing. "1" is written when the CGC was used above and "3" when the CEI was used.
            If 1 = Trim(dsetrai.Fields!empTipoEmpresa.Value) Then
                Reg1.Rais01TpInsc.Value = "1"
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        Else
            ' This repeats the null and blank test used to pick Rais01Cgc, so the type code stays
            ' tied to the number actually written.
            If Not IsDBNull(dsetrai.Fields!filCGCCompleto.Value) Then
                If Trim(dsetrai.Fields!filCGCCompleto.Value) <> "" Then
                    Reg1.Rais01TpInsc.Value = "1"
                Else
                    Reg1.Rais01TpInsc.Value = "3"
                End If
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        End If

        ' Tipo RAIS..........: 295-295
        '    raiNegativa         (RAIS)
        If dsetrai.Fields!raiNegativa.Value = 0 Then
            ' A raiNegativa of 0 gives "0". Any other value gives "1".
            Reg1.Rais01TpRAIS.Value = "0"
        Else
            Reg1.Rais01TpRAIS.Value = "1"
        End If

        ' Fill......: 296-299
        Reg1.Rais01Fill00.Value = ("00")

        ' CGC/CEI Anterior de Estab .........: 298-309
        '    Se Houver (CGC/CEI)
        If dsetrai.Fields!raiInscrVinc.Value = VB6Methods.String6(14, "0") Then
            ' An all-zero previous inscription of 14 zeros is written as 12 zeros. Otherwise only
            ' its first 12 characters are kept: "12345678000199" becomes "123456780001".
            Reg1.Rais01CgcAnt.Value = VB6Methods.String6(12, "0")
        Else
            Reg1.Rais01CgcAnt.Value = VB6Methods.Format6(Strings.Left(dsetrai.Fields!raiInscrVinc.Value, 12), "000000000000", 0, 0)
        End If

        ' Ano Base ( yyyy )..................: 310-313
        Reg1.Rais01AnoBase.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)

        ' Indicador de Porte                : 314-314
        If UCase(vtPrFil(i, 12)) = "S" Then
            ' The first column holding "S" (any case) wins. Column 12 gives "1", column 13 gives
            ' "2", column 34 gives "4", and none of them gives "3". Reordering these tests changes
            ' the result for rows with more than one "S".
            Reg1.Rais01IndPorte.Value = "1"
        ElseIf UCase(vtPrFil(i, 13)) = "S" Then
            Reg1.Rais01IndPorte.Value = "2"
        ElseIf UCase(vtPrFil(i, 34)) = "S" Then
            Reg1.Rais01IndPorte.Value = "4"
        Else
            Reg1.Rais01IndPorte.Value = "3"
        End If

        ' Indicador Opção Simples.............: 315-315
        ' Indicador Inscrição Participante PAT: 316-316
        If UCase(vtPrFil(i, 14)) = "S" Then
            ' Column 14 equal to "S" (any case) gives "1". Anything else, blank included, gives
            ' "2".
            Reg1.Rais01Simples.Value = "1"
        Else
            Reg1.Rais01Simples.Value = "2"
        End If

        If dsetrai.Fields!raiCodGRPS.Value = 0 Then

            ' The PAT indicator comes from column 11, or from grpPartPAT when that is non-blank.
            ' "S" in any case gives "1", and anything else gives "2".
            If UCase(vtPrFil(i, 11)) = "S" Then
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
                If UCase(vtPrFil(i, 11)) = "S" Then
                    Reg1.Rais01PartPAT.Value = "1"
                Else
                    Reg1.Rais01PartPAT.Value = "2"
                End If
            End If

        End If

        ' All three are reset on every call, so values never carry over from the previous record.
        Vinc5SM = ""
        VincAc5SM = ""
        TipoCNAE = ""


        If dsetrai.Fields!raiCodGRPS.Value = 0 Then

            ' TipoCNAE is read from the same source as the PAT indicator above. The two values
            ' come out "S" together for the same row.
            TipoCNAE = UCase(vtPrFil(i, 11))

            ' Only numeric inputs are kept, padded to six digits. A non-numeric value leaves the
            ' variable empty, which fails the test further down and sends it to the vtVincRais
            ' search.
            If VB6Methods.IsNumeric6(vtPrFil(i, 15)) Then
                Vinc5SM = VB6Methods.Format6(Trim(vtPrFil(i, 15)), "000000", 0, 0)
            End If
            If VB6Methods.IsNumeric6(vtPrFil(i, 16)) Then
                VincAc5SM = VB6Methods.Format6(Trim(vtPrFil(i, 16)), "000000", 0, 0)
            End If

        Else
            If Trim(grpPartPAT) <> "" Then
                If UCase(Trim(grpPartPAT)) = "S" Then
                    TipoCNAE = "S"
                Else
                    TipoCNAE = "N"
                End If
            Else
                TipoCNAE = UCase(vtPrFil(i, 11))
            End If

            If VB6Methods.IsNumeric6(grpVinc5SM) Then
                Vinc5SM = VB6Methods.Format6(Trim(grpVinc5SM), "000000", 0, 0)
            End If
            If VB6Methods.IsNumeric6(grpVincAc5SM) Then
                VincAc5SM = VB6Methods.Format6(Trim(grpVincAc5SM), "000000", 0, 0)
            End If

        End If

        ' Only when TipoCNAE is "S" are the two counts filled in. Each one uses its own numeric
        ' value, or else the vtVincRais entry whose FilialPrinc and InscrVinc match this row, or
        ' else six zeros. Any other TipoCNAE writes zeros to both.
        If TipoCNAE = "S" Then
            If VB6Methods.IsNumeric6(Vinc5SM) Then
                Reg1.Rais01Vinc5SM.Value = VB6Methods.Format6(Trim(Vinc5SM), "000000", 0, 0)
            Else
                OK = False
                ' The loop starts at index 0 and stops on the first match. iRec then points at
                ' that entry for the read that follows.
                For iRec = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(iRec).FilialPrinc = dsetrai.Fields!raiNroFilial.Value And vtVincRais(iRec).InscrVinc = dsetrai.Fields!raiInscrVinc.Value Then
                        OK = True
                        Exit For
                    End If
                Next iRec
                If Not OK Then
                    Reg1.Rais01Vinc5SM.Value = VB6Methods.String6(6, "0")
                Else
                    Reg1.Rais01Vinc5SM.Value = VB6Methods.Format6(vtVincRais(iRec).Vinc5SM, "000000", 0, 0)
                End If
            End If

            If VB6Methods.IsNumeric6(VincAc5SM) Then
                Reg1.Rais01VincAc5SM.Value = VB6Methods.Format6(Trim(VincAc5SM), "000000", 0, 0)
            Else
                OK = False
                ' This is the same search as above, repeated for the second count. Both counts
                ' therefore come from the same matching vtVincRais entry.
                For iRec = 0 To VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(iRec).FilialPrinc = dsetrai.Fields!raiNroFilial.Value And vtVincRais(iRec).InscrVinc = dsetrai.Fields!raiInscrVinc.Value Then
                        OK = True
                        Exit For
                    End If
                Next iRec
                If Not OK Then
                    Reg1.Rais01VincAc5SM.Value = VB6Methods.String6(6, "0")
                Else
                    Reg1.Rais01VincAc5SM.Value = VB6Methods.Format6(vtVincRais(iRec).VincAc5SM, "000000", 0, 0)
                End If
            End If
        Else
            Reg1.Rais01Vinc5SM.Value = VB6Methods.String6(6, "0")
            Reg1.Rais01VincAc5SM.Value = VB6Methods.String6(6, "0")
        End If

        If dsetrai.Fields!raiCodGRPS.Value = 0 Then

            ' Blank percentage columns are set to "0" inside vtPrFil itself. The shared array is
            ' changed, not just this record.
            If Trim(vtPrFil(i, 17)) = "" Then vtPrFil(i, 17) = CStr(0)
            If Trim(vtPrFil(i, 18)) = "" Then vtPrFil(i, 18) = CStr(0)
            If Trim(vtPrFil(i, 19)) = "" Then vtPrFil(i, 19) = CStr(0)
            If Trim(vtPrFil(i, 20)) = "" Then vtPrFil(i, 20) = CStr(0)
            If Trim(vtPrFil(i, 21)) = "" Then vtPrFil(i, 21) = CStr(0)
            If Trim(vtPrFil(i, 22)) = "" Then vtPrFil(i, 22) = CStr(0)

            ' Indicador Servicos Proprios: 317-319
            ' Indicador Admin cozinha..........: 320-322
            ' Indicador Refeicao convenio......: 323-325
            ' Indicador Refeicao transporte....: 326-328
            ' Indicador Cesta/Ref altim........: 329-331
            ' Indicador Alimentação Conveniada.: 332-334
            Reg1.Rais01PorcServProprio.Value = VB6Methods.Format6(Trim(vtPrFil(i, 17)), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = VB6Methods.Format6(Trim(vtPrFil(i, 18)), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = VB6Methods.Format6(Trim(vtPrFil(i, 19)), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = VB6Methods.Format6(Trim(vtPrFil(i, 20)), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = VB6Methods.Format6(Trim(vtPrFil(i, 21)), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = VB6Methods.Format6(Trim(vtPrFil(i, 22)), "000", 0, 0)

            ' CNPJ Sindicato Patronal de vinculo Associacao  : 341 - 354
            ' Valor Mensalidade sindicalIal de vinculo       : 355 - 365
            ' CNPJ Sindicato Patronal de vinculo Sindicato   : 366 - 379
            ' Valor Mensalidade sindicalIal de vinculo       : 380 - 390
            ' CNPJ Sindicato Patronal de vinculo Assistencial: 391 - 404
            ' Valor Mensalidade sindicalIal de vinculo       : 405 - 415
            ' CNPJ Sindicato Patronal de vinculo Confederacao: 416 - 429
            ' Valor Mensalidade sindicalIal de vinculo       : 430 - 440

            If Trim(vtPrFil(i, 25)) = "" Then vtPrFil(i, 25) = CStr(0)
            ' Only the value columns (26, 28, 30, 32) pass through fSoNumeros. The CNPJ columns
            ' (25, 27, 29, 31) are only blank-defaulted to "0". All results are written back into
            ' vtPrFil.
            If Trim(vtPrFil(i, 26)) = "" Then
                vtPrFil(i, 26) = CStr(0)
            Else
                vtPrFil(i, 26) = fSoNumeros(vtPrFil(i, 26))
            End If

            If Trim(vtPrFil(i, 27)) = "" Then vtPrFil(i, 27) = CStr(0)
            If Trim(vtPrFil(i, 28)) = "" Then
                vtPrFil(i, 28) = CStr(0)
            Else
                vtPrFil(i, 28) = fSoNumeros(vtPrFil(i, 28))
            End If

            If Trim(vtPrFil(i, 29)) = "" Then vtPrFil(i, 29) = CStr(0)
            If Trim(vtPrFil(i, 30)) = "" Then
                vtPrFil(i, 30) = CStr(0)
            Else
                vtPrFil(i, 30) = fSoNumeros(vtPrFil(i, 30))
            End If

            If Trim(vtPrFil(i, 31)) = "" Then vtPrFil(i, 31) = CStr(0)
            If Trim(vtPrFil(i, 32)) = "" Then
                vtPrFil(i, 32) = CStr(0)
            Else
                vtPrFil(i, 32) = fSoNumeros(vtPrFil(i, 32))
            End If

            ' CNPJs are padded to 14 digits and values to 9. A value of "150" becomes "000000150",
            ' and a blank CNPJ, already turned into "0", becomes 14 zeros.
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(vtPrFil(i, 25)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(vtPrFil(i, 26)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = VB6Methods.Format6(Trim(vtPrFil(i, 27)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = VB6Methods.Format6(Trim(vtPrFil(i, 28)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = VB6Methods.Format6(Trim(vtPrFil(i, 29)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = VB6Methods.Format6(Trim(vtPrFil(i, 30)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = VB6Methods.Format6(Trim(vtPrFil(i, 31)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = VB6Methods.Format6(Trim(vtPrFil(i, 32)), "000000000", 0, 0)

        Else


            ' In the group branch the "0" defaults are written into the class-level group
            ' variables, which keep them after this call.
            If Trim(grpPorcServProp) = "" Then grpPorcServProp = CStr(0)
            If Trim(grpPorcAdmCozinha) = "" Then grpPorcAdmCozinha = CStr(0)
            If Trim(grpPorcRefConv) = "" Then grpPorcRefConv = CStr(0)
            If Trim(grpPorcRefTransp) = "" Then grpPorcRefTransp = CStr(0)
            If Trim(grpPorcCestaAlim) = "" Then grpPorcCestaAlim = CStr(0)
            If Trim(grpPorcAlimConv) = "" Then grpPorcAlimConv = CStr(0)


            ' Indicador Servicos Proprios: 317-319
            ' Indicador Admin cozinha..........: 320-322
            ' Indicador Refeicao convenio......: 323-325
            ' Indicador Refeicao transporte....: 326-328
            ' Indicador Cesta/Ref altim........: 329-331
            ' Indicador Alimentação Conveniada.: 332-334
            Reg1.Rais01PorcServProprio.Value = VB6Methods.Format6(Trim(grpPorcServProp), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = VB6Methods.Format6(Trim(grpPorcAdmCozinha), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = VB6Methods.Format6(Trim(grpPorcRefConv), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = VB6Methods.Format6(Trim(grpPorcRefTransp), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = VB6Methods.Format6(Trim(grpPorcCestaAlim), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = VB6Methods.Format6(Trim(grpPorcAlimConv), "000", 0, 0)

            ' CNPJ Sindicato Patronal de vinculo Associacao  : 341 - 354
            ' Valor Mensalidade sindicalIal de vinculo       : 355 - 365
            ' CNPJ Sindicato Patronal de vinculo Sindicato   : 366 - 379
            ' Valor Mensalidade sindicalIal de vinculo       : 380 - 390
            ' CNPJ Sindicato Patronal de vinculo Assistencial: 391 - 404
            ' Valor Mensalidade sindicalIal de vinculo       : 405 - 415
            ' CNPJ Sindicato Patronal de vinculo Confederacao: 416 - 429
            ' Valor Mensalidade sindicalIal de vinculo       : 430 - 440

            If Trim(grpCNPJSindPatrContrAssoc) = "" Then grpCNPJSindPatrContrAssoc = CStr(0)
            ' The group variables use both the "grp" and "gpr" prefixes. The ones read here must
            ' match those declared elsewhere in the class exactly.
            If Trim(gprValorSindPatrContrAssoc) = "" Then
                gprValorSindPatrContrAssoc = CStr(0)
            Else
                gprValorSindPatrContrAssoc = fSoNumeros(gprValorSindPatrContrAssoc)
            End If
            If Trim(gprCNPJSindPatrContrSind) = "" Then gprCNPJSindPatrContrSind = CStr(0)
            If Trim(gprValorSindPatrContrSind) = "" Then
                gprValorSindPatrContrSind = CStr(0)
            Else
                gprValorSindPatrContrSind = fSoNumeros(gprValorSindPatrContrSind)
            End If
            If Trim(gprCNPJSindPatrContrAssist) = "" Then gprCNPJSindPatrContrAssist = CStr(0)
            If Trim(gprValorSindPatrContrAssist) = "" Then
                gprValorSindPatrContrAssist = CStr(0)
            Else
                gprValorSindPatrContrAssist = fSoNumeros(gprValorSindPatrContrAssist)
            End If
            If Trim(gprCNPJSindPatrContrConfed) = "" Then gprCNPJSindPatrContrConfed = CStr(0)
            If Trim(gprValorSindPatrContrConfed) = "" Then
                gprValorSindPatrContrConfed = CStr(0)
            Else
                gprValorSindPatrContrConfed = fSoNumeros(gprValorSindPatrContrConfed)
            End If

            ' This uses the same widths as the filial branch: 14 digits for each CNPJ and 9 for
            ' each value.
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(grpCNPJSindPatrContrAssoc), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrAssoc), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrSind), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrSind), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrAssist), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrAssist), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = VB6Methods.Format6(Trim(gprCNPJSindPatrContrConfed), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = VB6Methods.Format6(Trim(gprValorSindPatrContrConfed), "000000000", 0, 0)


        End If

        '  Indicador de Encerramento...: 492 - 492
        If dsetrai.Fields!raiCodGRPS.Value = 0 Then
            ' Column 23 equal to "S" marks a closed filial ("1"). The date comes from column 24 as
            ' DDMMYYYY, so day 5 of month 3 starts "0503" followed by the four-digit year. If
            ' column 24 is not a valid date, eight zeros are written. Not closed gives "2" and
            ' eight zeros.
            If UCase(vtPrFil(i, 23)) = "S" Then
                Reg1.Rais01IndEncerr.Value = "1"
                If Not VB6Methods.IsDate6(vtPrFil(i, 24)) Then
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                Else
                    DtEncerramento = VB6Methods.CDate6(vtPrFil(i, 24))
                    Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(DtEncerramento), "00", 0, 0) & VB6Methods.Format6(Month(DtEncerramento), "00", 0, 0) & VB6Methods.Format6(Year(DtEncerramento), "0000", 0, 0)
                End If
            Else
                Reg1.Rais01IndEncerr.Value = "2"
                Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
            End If
        Else
            ' A non-blank grpIndEncer overrides column 23, but the closing date is still read from
            ' column 24 of vtPrFil, since no group date variable is used here.
            If Trim(grpIndEncer) <> "" Then
                If UCase(Trim(grpIndEncer)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not VB6Methods.IsDate6(vtPrFil(i, 24)) Then
                        Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                    Else
                        DtEncerramento = VB6Methods.CDate6(vtPrFil(i, 24))
                        Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(DtEncerramento), "00", 0, 0) & VB6Methods.Format6(Month(DtEncerramento), "00", 0, 0) & VB6Methods.Format6(Year(DtEncerramento), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                End If
            Else
                ' A blank grpIndEncer falls back to the same column-23 and column-24 logic as the
                ' filial branch.
                If UCase(vtPrFil(i, 23)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not VB6Methods.IsDate6(vtPrFil(i, 24)) Then
                        Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                    Else
                        DtEncerramento = VB6Methods.CDate6(vtPrFil(i, 24))
                        Reg1.Rais01DataEncerr.Value = VB6Methods.Format6(Day(DtEncerramento), "00", 0, 0) & VB6Methods.Format6(Month(DtEncerramento), "00", 0, 0) & VB6Methods.Format6(Year(DtEncerramento), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = VB6Methods.String6(8, "0")
                End If
            End If
        End If

        ' Indicador Atividades.........: 574-574
        If dsetrai.Fields!raiCodGRPS.Value = 0 Then
            ' Column 33, or gprAtividade when it is non-blank, gives "1" for "S" in any case and
            ' "2" for anything else.
            If UCase(vtPrFil(i, 33)) = "S" Then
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
                If UCase(vtPrFil(i, 33)) = "S" Then
                    Reg1.Rais01Atividade.Value = "1"
                Else
                    Reg1.Rais01Atividade.Value = "2"
                End If
            End If
        End If

        '  CNPJ Entid. Central Pagadora e Contribuicao Sindical : 575 -  588
        '  Identificador da empresa                             :      589

        If Trim(vtPrFil(i, 7)) = "" Then
            ' A blank column 7 writes 14 zeros and sets the paired identifier to "2". A filled
            ' column 7 is padded to 14 digits and sets it to "1", so the two fields always agree.
            Reg1.Rais01CNPJCentralizadora.Value = VB6Methods.String6(14, "0")
            Reg1.Rais01IdCentralPgContrSind.Value = "2"
        Else
            Reg1.Rais01CNPJCentralizadora.Value = VB6Methods.Format6(Trim(vtPrFil(i, 7)), "00000000000000", 0, 0)
            Reg1.Rais01IdCentralPgContrSind.Value = "1"
        End If

        '  Indicador Empresa Sindicalizada.................................: 590 -  590
        Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(i, 8))

        ' Val reads the reference-year text as a number. From 2013 on, column 35 is written
        ' trimmed. Earlier years get two spaces in its place.
        If Val(txeAnoRef.Text) >= 2013 Then
            '  Indicador Controle de Ponto...................................: 638 - 639
            Reg1.Rais01TpCtrlPonto.Value = Trim(vtPrFil(i, 35))
        Else
            Reg1.Rais01TpCtrlPonto.Value = Space(2)
        End If

        ' Fil                                                            591-639
        Reg1.Rais01Fill01.Value = Space(85)
        '   Uso Exclusivo Empresa:                                       640-650
        Reg1.Rais01UsoEmpr.Value = Space(11)
        '   Ultima Pos.......    :                                       651-651
        Reg1.Rais01UltPos.Value = "1"

        ' The concatenation order below, not the order in which the fields were assigned, decides
        ' each field's position in the output line. For example, the email comes after the phone,
        ' and the activity indicator comes before the central CNPJ. A new field must go into this
        ' chain at its layout position.
        Reg1Tx = Reg1.Rais01NumSeq.Value & Reg1.Rais01Cgc.Value & Reg1.Rais01Prefixo.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Tipo.Value & Reg1.Rais01NomEmp.Value & Reg1.Rais01Endereco.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01EndNroResp.Value & Reg1.Rais01EndComplResp.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Bairro.Value & Reg1.Rais01Cep.Value & Reg1.Rais01CdMun.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Munic.Value & Reg1.Rais01UF.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01DDDTelFax.Value & Reg1.Rais01NroTelFax.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01EmailEstabelecimento.Value
        Reg1Tx = Reg1Tx & Reg1.Rais01Ativ.Value & Reg1.Rais01Nat.Value & Reg1.Rais01Prop.Value & Reg1.Rais01DtBase.Value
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

        ' fGravaRAIS(1) writes the record. RsFun is class-level, and a -1 result aborts before
        ' UltTipo is changed.
        RsFun = fGravaRAIS(1)
        If RsFun = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        ' UltTipo becomes 1 only after a successful write, so it records the type of the last
        ' record actually written.
        UltTipo = 1

        fGeraReg1 = 0
        Exit Function

ErrTrap:
        ' The handler passes the error number, its message and the filial number to CR_TrataErros.
        iOpc = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-1 Filial: " & dsetrai.Fields!FilNroFilial.Value)
        ' A reply of 4 retries the failing statement, 5 continues after it, and any other reply
        ' returns -1.
        Select Case iOpc
            Case 4
                Resume
            Case 5
                Resume Next
            Case Else
                fGeraReg1 = -1
                Exit Function
                Resume
        End Select

    End Function

End Class
