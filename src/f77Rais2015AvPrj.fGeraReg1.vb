' Builds one fixed-width type-1 record for the establishment in the current row of dsetrai, then
' writes it through fGravaRAIS(1). Each Reg1 field is filled from one of three sources: recordset
' columns, the vtPrFil parameter row found for the branch, or group-level module variables when
' raiCodGRPS is nonzero. In the group case fPesqGrp runs before the address block and fPesqParGrp
' before the parameter fields. All Reg1 values are then joined into Reg1Tx in a fixed order. Along
' the way the method advances the shared counters and sets InscrFilial, DDDTelefone, NroTelefone
' and UltTipo, and it returns 0 on success or -1 on any failure.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.OleDb
Imports VB6 = VBLibrary.VB6Methods
Imports CRCalUnv80
Imports CRCfgMgr80
Imports CRChkVer80
Imports CRAudit80
Imports CRCustom80
Imports CRProg80
Imports CRCnxMgr80
Imports CREmpMgr80
Imports CRErro80
Imports CRLgnMgr80
Imports CRLib80
Imports CRLicMgr80
Imports CRPLst80
Imports CRRegMgr80
Imports CRRelMgr80
Imports CRSegMgr80
Imports CRSql80
Imports CRResMgr80

Partial Friend Class f77Rais2015AvPrj
    Inherits VBLibrary.VB6Form
#Region "Upgrade Support "
    ''' <summary>
    ''' Returns 0 when the record was written and -1 when a lookup, the phone check, the write or
    ''' the error handler fails, so callers must test the result. The counters at the top are
    ''' advanced even on a -1 return.
    ''' </summary>
    Private Function fGeraReg1() As Short

        ' erg first holds the status of the group lookups. From the branch search onward it
        ' becomes the row index into vtPrFil for the rest of the method.
        Dim iResp As Short, erg As Short, iVinc As Short, iPosHifen As Short
        ' sTexto holds the trimmed phone text first, and later the six-digit Vinc5SM figure.
        Dim sTexto As String = ""
        ' Holds the closure date converted by CDate6, which is later split into day, month and
        ' year.
        Dim vExiste As Object = Nothing
        Dim vVinc As Boolean
        ' dVinc5SM holds an upper-cased S/N flag compared against "S". dVincAc5SM holds a
        ' six-digit count or stays empty.
        Dim dVinc5SM As String = ""
        Dim dVincAc5SM As String = ""
        ' Any runtime error jumps to L0, where the user can retry or ignore the failing statement.
        On Error GoTo L0
        ' These shared counters advance before any check can exit. A call that returns -1
        ' therefore still consumes a sequence number and a prefix. Example: vrNrSeq 5 becomes 6
        ' and is written as "000006".
        vrRegDisq += 1
        vrNrSeq += 1
        iNroPrefixo += 1

        'Desvia se tiver Grupo de Empresas informado
        If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
            ' When a group code is present, the group is looked up before any Reg1 field is set. A
            ' -1 status aborts, leaving only the counters changed.
            erg = fPesqGrp(VBLibrary.VB6SpecialMethods.ByVal6(dsetrai.Fields("raiCodGRPS").Value))
            If erg = -1 Then
                fGeraReg1 = -1 : Exit Function
            End If
        End If

        ' The mask zero-pads the sequence to six digits.
        Reg1.Rais01NumSeq.Value = VB6.Format6(vrNrSeq, "000000", 0, 0)

        ' With option 0 selected, empTipoEmpresa "1" picks filCGCCompleto and any other type picks
        ' filCEINumero. Otherwise filCGCCompleto is used when it is non-null and non-blank, with
        ' filCEINumero as the fallback. Both are padded to 14 digits.
        Select Case opTpProc(0).Value
            Case True
                If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                    Reg1.Rais01Cgc.Value = VB6.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                Else
                    Reg1.Rais01Cgc.Value = VB6.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                End If
            Case False
                If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                    Reg1.Rais01Cgc.Value = VB6.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                Else
                    Reg1.Rais01Cgc.Value = VB6.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                End If
        End Select

        ' Keeps the formatted 14-digit inscription in shared state after this method returns.
        InscrFilial = Reg1.Rais01Cgc.Value

        ' Two-digit prefix from the counter, e.g. 3 becomes "03".
        Reg1.Rais01Prefixo.Value = VB6.Format6(iNroPrefixo, "00", 0, 0)
        Reg1.Rais01Tipo.Value = "1"
        ' The company name is used under option 0 and the branch name otherwise. A null gives 52
        ' spaces, and other values pass through CR_fEliminaAcentos.
        Select Case opTpProc(0).Value
            Case True
                If IsDBNull(dsetrai.Fields("empRazaoSocial").Value) Then
                    Reg1.Rais01NomEmp.Value = Space(52)
                Else
                    Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields("empRazaoSocial").Value, True)
                End If
            Case False
                If IsDBNull(dsetrai.Fields("filNomeFilial").Value) Then
                    Reg1.Rais01NomEmp.Value = Space(52)
                Else
                    Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields("filNomeFilial").Value, True)
                End If
        End Select

        ' Without a group, the address comes from the recordset, and a null becomes spaces for
        ' text fields or zeros for numeric ones. With a group, blank module-level strings are
        ' treated the same way.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If IsDBNull(dsetrai.Fields("filEndRua").Value) Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                ' The street is prefixed by the text CR_fGetCodPteCarac returns for table
                ' "TPLOGRAD" and the street-type code. Concatenating with "" turns a null code
                ' into an empty string.
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetrai.Fields("filCodTipoLogradouro").Value, 0) & " " & Trim(dsetrai.Fields("filEndRua").Value), True)
            End If
            If IsDBNull(dsetrai.Fields("filEndNumero").Value) Then
                Reg1.Rais01EndNroResp.Value = VB6.String6(6, "0")
            Else
                ' Left-pads with zeros and keeps the last six characters: "45" gives "000045",
                ' while "1234567" is cut to "234567".
                Reg1.Rais01EndNroResp.Value = VB.Right("000000" & Trim(dsetrai.Fields("filEndNumero").Value), 6)
            End If
            If IsDBNull(dsetrai.Fields("filEndComplem").Value) Then
                Reg1.Rais01EndComplResp.Value = Space(21)
            Else
                Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields("filEndComplem").Value, True)
            End If
            If IsDBNull(dsetrai.Fields("filEndBairro").Value) Then
                Reg1.Rais01Bairro.Value = Space(19)
            Else
                Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim(dsetrai.Fields("filEndBairro").Value), True)
            End If
            If IsDBNull(dsetrai.Fields("filEndCEP").Value) Then
                Reg1.Rais01Cep.Value = VB6.String6(8, "0")
            Else
                ' The postal code is padded to eight digits and the municipality code below to
                ' seven.
                Reg1.Rais01Cep.Value = VB6.Format6(Trim(dsetrai.Fields("filEndCEP").Value), "00000000", 0, 0)
            End If
            If IsDBNull(dsetrai.Fields("filCodMunIBGE").Value) Then
                Reg1.Rais01CdMun.Value = VB6.String6(7, "0")
            Else
                Reg1.Rais01CdMun.Value = VB6.Format6(Trim(dsetrai.Fields("filCodMunIBGE").Value), "0000000", 0, 0)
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

            ' The phone must have the form digits-hyphen-digits. A missing hyphen or a non-numeric
            ' part on either side shows message 374 with the branch number and returns -1.
            ' Example: "11-12345678" has the hyphen at position 3, so DDD is "11" and the number
            ' is "12345678".
            sTexto = Trim("" & dsetrai.Fields("filTelefone").Value)
            iPosHifen = InStr(sTexto, "-")
            If iPosHifen = 0 Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value) : fGeraReg1 = -1 : Exit Function
            ElseIf Not VB6.IsNumeric6(Mid(sTexto, 1, iPosHifen - 1)) Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value) : fGeraReg1 = -1 : Exit Function
            ElseIf Not VB6.IsNumeric6(Mid(sTexto, iPosHifen + 1, VB6.Len6(sTexto))) Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value) : fGeraReg1 = -1 : Exit Function
            End If
            ' Both parts go to module-level variables, so they stay available after this method.
            DDDTelefone = Mid(sTexto, 1, iPosHifen - 1)
            NroTelefone = Mid(sTexto, iPosHifen + 1, VB6.Len6(sTexto))
            ' Only the last two digits of a longer area code are kept: "011" gives "11".
            If VB6.Len6(DDDTelefone) > 2 Then
                Reg1.Rais01DDDTelFax.Value = VB.Right(DDDTelefone, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefone
            End If
            ' Left-pads the number to nine digits, keeping the rightmost nine: "12345678" gives
            ' "012345678".
            Reg1.Rais01NroTelFax.Value = VB.Right("000000000" & NroTelefone, 9)
        Else  'Grupo de Empresas
            ' In the group branch, blank after Trim is used instead of null. The phone comes
            ' pre-split in DDDTelefoneGrp and NroTelefoneGrp, so no hyphen validation happens
            ' here.
            If Trim(rua) = "" Then
                Reg1.Rais01Endereco.Value = Space(40)
            Else
                Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(Trim(rua), True)
            End If
            If Trim(numero) = "" Then
                Reg1.Rais01EndNroResp.Value = VB6.String6(6, "0")
            Else
                Reg1.Rais01EndNroResp.Value = VB.Right("000000" & Trim(numero), 6)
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
                Reg1.Rais01Cep.Value = VB6.String6(8, "0")
            Else
                Reg1.Rais01Cep.Value = VB6.Format6(Trim(cep), "00000000", 0, 0)
            End If
            If Trim(cdmunic) = "" Then
                Reg1.Rais01CdMun.Value = VB6.String6(7, "0")
            Else
                Reg1.Rais01CdMun.Value = VB6.Format6(Trim(cdmunic), "0000000", 0, 0)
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
            ' Same two-digit truncation as the branch path, applied to the group area code.
            If VB6.Len6(DDDTelefoneGrp) > 2 Then
                Reg1.Rais01DDDTelFax.Value = VB.Right(DDDTelefoneGrp, 2)
            Else
                Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp
            End If
            Reg1.Rais01NroTelFax.Value = VB.Right("000000000" & NroTelefoneGrp, 9)
        End If

        'Desvia se tiver Grupo de Empresas informado
        If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
            ' The second group lookup runs before the grp* parameter values below are read. A -1
            ' status aborts before the record is written.
            erg = fPesqParGrp(VBLibrary.VB6SpecialMethods.ByVal6(dsetrai.Fields("raiCodGRPS").Value))
            If erg = -1 Then
                fGeraReg1 = -1 : Exit Function
            End If
        End If

        'Localiza Filial no Vetor
        For erg = 1 To NroFil
            If vtFil(erg) = dsetrai.Fields("FilNroFilial").Value Then Exit For
        Next

        ' Column 6 of the branch row is the establishment e-mail, trimmed but not padded.
        Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(erg, 6))

        ' Columns 2, 1, 3 and 4 feed activity, nature, owner count and base month, padded to 7, 4,
        ' 4 and 2 digits. In the group case each non-blank grp* value replaces its column one by
        ' one.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            Reg1.Rais01Ativ.Value = VB6.Format6(Trim(vtPrFil(erg, 2)), "0000000", 0, 0)
            Reg1.Rais01Nat.Value = VB6.Format6(Trim(vtPrFil(erg, 1)), "0000", 0, 0)
            Reg1.Rais01Prop.Value = VB6.Format6(Trim(vtPrFil(erg, 3)), "0000", 0, 0)
            Reg1.Rais01DtBase.Value = VB6.Format6(Trim(vtPrFil(erg, 4)), "00", 0, 0)
        Else
            If Trim(grpAtivEcon) <> "" Then
                Reg1.Rais01Ativ.Value = VB6.Format6(Trim(grpAtivEcon), "0000000", 0, 0)
            Else
                Reg1.Rais01Ativ.Value = VB6.Format6(Trim(vtPrFil(erg, 2)), "0000000", 0, 0)
            End If

            If Trim(grpNatJurid) <> "" Then
                Reg1.Rais01Nat.Value = VB6.Format6(Trim(grpNatJurid), "0000", 0, 0)
            Else
                Reg1.Rais01Nat.Value = VB6.Format6(Trim(vtPrFil(erg, 1)), "0000", 0, 0)
            End If

            If Trim(grpNroProp) <> "" Then
                Reg1.Rais01Prop.Value = VB6.Format6(Trim(grpNroProp), "0000", 0, 0)
            Else
                Reg1.Rais01Prop.Value = VB6.Format6(Trim(vtPrFil(erg, 3)), "0000", 0, 0)
            End If


            If Trim(grpMesDtBase) <> "" Then
                Reg1.Rais01DtBase.Value = VB6.Format6(Trim(grpMesDtBase), "00", 0, 0)
            Else
                Reg1.Rais01DtBase.Value = VB6.Format6(Trim(vtPrFil(erg, 4)), "00", 0, 0)
            End If

        End If


        ' Inscription type follows the same choice as the Cgc field above: "1" where
        ' filCGCCompleto was chosen, "3" where filCEINumero was. Under option 0 it is decided by
        ' empTipoEmpresa. Changing one of these blocks means changing the other.
        If opTpProc(0).Value Then
            If Trim(dsetrai.Fields("empTipoEmpresa").Value) = 1 Then
                Reg1.Rais01TpInsc.Value = "1"
            Else
                Reg1.Rais01TpInsc.Value = "3"
            End If
        ElseIf Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
            Reg1.Rais01TpInsc.Value = "1"
        Else
            Reg1.Rais01TpInsc.Value = "3"
        End If

        ' raiNegativa zero gives "0" and any other value gives "1".
        If dsetrai.Fields("raiNegativa").Value = 0 Then
            Reg1.Rais01TpRAIS.Value = "0"
        Else
            Reg1.Rais01TpRAIS.Value = "1"
        End If

        ' Fixed two-zero filler between the type flags and the previous-inscription field.
        Reg1.Rais01Fill00.Value = "00"

        ' A raiInscrVinc of 14 zeros becomes 12 zeros. Otherwise its first 12 characters are
        ' zero-padded to 12, e.g. "12345678000190" gives "123456780001".
        If dsetrai.Fields("raiInscrVinc").Value = VB6.String6(14, "0") Then
            Reg1.Rais01CgcAnt.Value = VB6.String6(12, "0")
        Else
            Reg1.Rais01CgcAnt.Value = VB6.Format6(VB.Left(dsetrai.Fields("raiInscrVinc").Value, 12), "000000000000", 0, 0)
        End If

        ' The base year is taken as typed in txeAnoRef.
        Reg1.Rais01AnoBase.Value = CRBiblioteca.GetTextBoxValue(txeAnoRef)

        ' Size indicator: columns 12, 13 and 34 are tested in that order, case-insensitively. The
        ' first "S" yields 1, 2 or 4, and 3 is used when none is "S".
        If UCase(vtPrFil(erg, 12)) = "S" Then
            Reg1.Rais01IndPorte.Value = "1"
        ElseIf UCase(vtPrFil(erg, 13)) = "S" Then
            Reg1.Rais01IndPorte.Value = "2"
        ElseIf UCase(vtPrFil(erg, 34)) = "S" Then
            Reg1.Rais01IndPorte.Value = "4"
        Else
            Reg1.Rais01IndPorte.Value = "3"
        End If

        ' Column 14 "S" gives "1"; anything else, blank included, gives "2".
        If UCase(vtPrFil(erg, 14)) = "S" Then
            Reg1.Rais01Simples.Value = "1"
        Else
            Reg1.Rais01Simples.Value = "2"
        End If


        ' Column 11 drives the PAT flag. In the group case a non-blank grpPartPAT overrides it.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(erg, 11)) = "S" Then
                Reg1.Rais01PartPAT.Value = "1"
            Else
                Reg1.Rais01PartPAT.Value = "2"
            End If
        Else
            'Verifica se tem participacao no programa Gov Federal
            If Trim(grpPartPAT) <> "" Then
                If UCase(grpPartPAT) = "S" Then
                    Reg1.Rais01PartPAT.Value = "1"
                Else
                    Reg1.Rais01PartPAT.Value = "2"
                End If
            Else
                If UCase(vtPrFil(erg, 11)) = "S" Then
                    Reg1.Rais01PartPAT.Value = "1"
                Else
                    Reg1.Rais01PartPAT.Value = "2"
                End If
            End If
        End If

        ' These are reset because sTexto still holds the phone text from the address block.
        ' Clearing it ensures only a numeric column-15 or grpVinc5SM value reaches the numeric
        ' test below.
        dVinc5SM = ""
        dVincAc5SM = ""
        sTexto = ""
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            ' The same column 11 that set the PAT flag decides whether the two count fields are
            ' filled. Columns 15 and 16 are used only when numeric.
            dVinc5SM = UCase(vtPrFil(erg, 11))
            If VB6.IsNumeric6(vtPrFil(erg, 15)) Then sTexto = VB6.Format6(Trim(vtPrFil(erg, 15)), "000000", 0, 0)
            If VB6.IsNumeric6(vtPrFil(erg, 16)) Then dVincAc5SM = VB6.Format6(Trim(vtPrFil(erg, 16)), "000000", 0, 0)
        Else
            'Verifica se tem participacao no programa Gov Federal
            If Trim(grpPartPAT) <> "" Then
                ' A non-blank group flag is normalised to "S" or "N". When it is blank, column 11
                ' of the branch row is used as in the non-group path.
                If UCase(Trim(grpPartPAT)) = "S" Then
                    dVinc5SM = "S"
                Else
                    dVinc5SM = "N"
                End If
            Else
                dVinc5SM = UCase(vtPrFil(erg, 11))
            End If
            If VB6.IsNumeric6(grpVinc5SM) Then sTexto = VB6.Format6(Trim(grpVinc5SM), "000000", 0, 0)
            If VB6.IsNumeric6(grpVincAc5SM) Then dVincAc5SM = VB6.Format6(Trim(grpVincAc5SM), "000000", 0, 0)
        End If
        ' Only when the flag is "S" are the counts written. An explicit numeric figure wins.
        ' Otherwise vtVincRais is searched for the entry whose FilialPrinc and InscrVinc match the
        ' row, and six zeros are written when none matches.
        If dVinc5SM = "S" Then
            If VB6.IsNumeric6(sTexto) Then
                Reg1.Rais01Vinc5SM.Value = VB6.Format6(Trim(sTexto), "000000", 0, 0)
            Else
                vVinc = False
                ' The array is scanned from index 0 up to its upper bound.
                For iVinc = 0 To VBLibrary.VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(iVinc).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And _
                       vtVincRais(iVinc).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                        ' Exit For leaves iVinc on the matching entry, which the Else branch below
                        ' reads.
                        vVinc = True
                        Exit For
                    End If
                Next
                If Not vVinc Then
                    Reg1.Rais01Vinc5SM.Value = VB6.String6(6, "0")
                Else
                    Reg1.Rais01Vinc5SM.Value = VB6.Format6(vtVincRais(iVinc).Vinc5SM, "000000", 0, 0)
                End If
            End If
            ' The accumulated count uses its own independent search, so it can fall back to
            ' vtVincRais even when Vinc5SM had an explicit figure.
            If VB6.IsNumeric6(dVincAc5SM) Then
                Reg1.Rais01VincAc5SM.Value = VB6.Format6(Trim(dVincAc5SM), "000000", 0, 0)
            Else
                vVinc = False
                For iVinc = 0 To VBLibrary.VB6ArrayMethods.UBound6(vtVincRais, 1)
                    If vtVincRais(iVinc).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And _
                       vtVincRais(iVinc).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                        vVinc = True
                        Exit For
                    End If
                Next
                If Not vVinc Then
                    Reg1.Rais01VincAc5SM.Value = VB6.String6(6, "0")
                Else
                    Reg1.Rais01VincAc5SM.Value = VB6.Format6(vtVincRais(iVinc).VincAc5SM, "000000", 0, 0)
                End If
            End If
        Else
            ' When the flag is not "S", both counts are written as six zeros.
            Reg1.Rais01Vinc5SM.Value = VB6.String6(6, "0")
            Reg1.Rais01VincAc5SM.Value = VB6.String6(6, "0")
        End If

        ' Blank percentage columns 17 to 22 are replaced by 0 inside vtPrFil itself, so later
        ' reads of this row see 0. Each value is then padded to three digits, e.g. 25 gives "025".
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            'Porcentagem de faturamento sem Grupo de Empresas
            If Trim(vtPrFil(erg, 17)) = "" Then vtPrFil(erg, 17) = 0
            If Trim(vtPrFil(erg, 18)) = "" Then vtPrFil(erg, 18) = 0
            If Trim(vtPrFil(erg, 19)) = "" Then vtPrFil(erg, 19) = 0
            If Trim(vtPrFil(erg, 20)) = "" Then vtPrFil(erg, 20) = 0
            If Trim(vtPrFil(erg, 21)) = "" Then vtPrFil(erg, 21) = 0
            If Trim(vtPrFil(erg, 22)) = "" Then vtPrFil(erg, 22) = 0
            Reg1.Rais01PorcServProprio.Value = VB6.Format6(Trim(vtPrFil(erg, 17)), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = VB6.Format6(Trim(vtPrFil(erg, 18)), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = VB6.Format6(Trim(vtPrFil(erg, 19)), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = VB6.Format6(Trim(vtPrFil(erg, 20)), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = VB6.Format6(Trim(vtPrFil(erg, 21)), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = VB6.Format6(Trim(vtPrFil(erg, 22)), "000", 0, 0)

            'Sindicalizado SP ou SE sem Grupo de Empresas
            If Trim(vtPrFil(erg, 25)) = "" Then vtPrFil(erg, 25) = 0
            ' Blank union-contribution columns become 0 in place. The value columns 26, 28, 30 and
            ' 32 are also passed through fSoNumeros before being padded to nine digits, while the
            ' CNPJ columns 25, 27, 29 and 31 are padded to 14.
            If Trim(vtPrFil(erg, 26)) = "" Then
                vtPrFil(erg, 26) = 0
            Else
                vtPrFil(erg, 26) = fSoNumeros(vtPrFil(erg, 26))
            End If
            If Trim(vtPrFil(erg, 27)) = "" Then vtPrFil(erg, 27) = 0
            If Trim(vtPrFil(erg, 28)) = "" Then
                vtPrFil(erg, 28) = 0
            Else
                vtPrFil(erg, 28) = fSoNumeros(vtPrFil(erg, 28))
            End If
            If Trim(vtPrFil(erg, 29)) = "" Then vtPrFil(erg, 29) = 0
            If Trim(vtPrFil(erg, 30)) = "" Then
                vtPrFil(erg, 30) = 0
            Else
                vtPrFil(erg, 30) = fSoNumeros(vtPrFil(erg, 30))
            End If
            If Trim(vtPrFil(erg, 31)) = "" Then vtPrFil(erg, 31) = 0
            If Trim(vtPrFil(erg, 32)) = "" Then
                vtPrFil(erg, 32) = 0
            Else
                vtPrFil(erg, 32) = fSoNumeros(vtPrFil(erg, 32))
            End If
            ' Each CNPJ/value pair is written in the same order as it is concatenated later:
            ' association, union, assistance, confederation.
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = VB6.Format6(Trim(vtPrFil(erg, 25)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = VB6.Format6(Trim(vtPrFil(erg, 26)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = VB6.Format6(Trim(vtPrFil(erg, 27)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = VB6.Format6(Trim(vtPrFil(erg, 28)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = VB6.Format6(Trim(vtPrFil(erg, 29)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = VB6.Format6(Trim(vtPrFil(erg, 30)), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = VB6.Format6(Trim(vtPrFil(erg, 31)), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = VB6.Format6(Trim(vtPrFil(erg, 32)), "000000000", 0, 0)
        Else
            'Porcentagem de faturamento com Grupo de Empresas
            If Trim(grpPorcServProp) = "" Then grpPorcServProp = 0
            ' The group percentages are defaulted in place the same way, overwriting the
            ' module-level grp* variables.
            If Trim(grpPorcAdmCozinha) = "" Then grpPorcAdmCozinha = 0
            If Trim(grpPorcRefConv) = "" Then grpPorcRefConv = 0
            If Trim(grpPorcRefTransp) = "" Then grpPorcRefTransp = 0
            If Trim(grpPorcCestaAlim) = "" Then grpPorcCestaAlim = 0
            If Trim(grpPorcAlimConv) = "" Then grpPorcAlimConv = 0
            Reg1.Rais01PorcServProprio.Value = VB6.Format6(Trim(grpPorcServProp), "000", 0, 0)
            Reg1.Rais01PorcAdmCozinha.Value = VB6.Format6(Trim(grpPorcAdmCozinha), "000", 0, 0)
            Reg1.Rais01PorcRefConvenio.Value = VB6.Format6(Trim(grpPorcRefConv), "000", 0, 0)
            Reg1.Rais01PorcRefTransp.Value = VB6.Format6(Trim(grpPorcRefTransp), "000", 0, 0)
            Reg1.Rais01PorcCestaAlim.Value = VB6.Format6(Trim(grpPorcCestaAlim), "000", 0, 0)
            Reg1.Rais01PorcAlimConvenio.Value = VB6.Format6(Trim(grpPorcAlimConv), "000", 0, 0)

            'Sindicalizado SP ou SE com Grupo de Empresas
            If Trim(grpCNPJSindPatrContrAssoc) = "" Then grpCNPJSindPatrContrAssoc = 0
            ' The group union values follow the same rule: blank becomes 0, otherwise they pass
            ' through fSoNumeros. The names mix grp and gpr prefixes as declared.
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
            ' Same widths as the non-group path: 14 digits for each CNPJ and nine for each value.
            Reg1.Rais01CNPJSindPatrContrAssoc.Value = VB6.Format6(Trim(grpCNPJSindPatrContrAssoc), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssoc.Value = VB6.Format6(Trim(gprValorSindPatrContrAssoc), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrSind.Value = VB6.Format6(Trim(gprCNPJSindPatrContrSind), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrSind.Value = VB6.Format6(Trim(gprValorSindPatrContrSind), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrAssist.Value = VB6.Format6(Trim(gprCNPJSindPatrContrAssist), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrAssist.Value = VB6.Format6(Trim(gprValorSindPatrContrAssist), "000000000", 0, 0)
            Reg1.Rais01CNPJSindPatrContrConfed.Value = VB6.Format6(Trim(gprCNPJSindPatrContrConfed), "00000000000000", 0, 0)
            Reg1.Rais01ValorSindPatrContrConfed.Value = VB6.Format6(Trim(gprValorSindPatrContrConfed), "000000000", 0, 0)
        End If


        ' A closure flag "S" in column 23 gives "1", and column 24 is written as DDMMYYYY when
        ' IsDate6 accepts it or eight zeros otherwise. Any other flag gives "2" with eight zeros.
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(erg, 23)) = "S" Then
                Reg1.Rais01IndEncerr.Value = "1"
                If Not VB6.IsDate6(vtPrFil(erg, 24)) Then
                    Reg1.Rais01DataEncerr.Value = VB6.String6(8, "0")
                Else
                    vExiste = VB6.CDate6(vtPrFil(erg, 24))
                    Reg1.Rais01DataEncerr.Value = VB6.Format6(Day(CDate(vExiste)), "00", 0, 0) & _
                                                  VB6.Format6(Month(CDate(vExiste)), "00", 0, 0) & _
                                                  VB6.Format6(Year(CDate(vExiste)), "0000", 0, 0)
                End If
            Else
                Reg1.Rais01IndEncerr.Value = "2"
                Reg1.Rais01DataEncerr.Value = VB6.String6(8, "0")
            End If
        Else
            ' In the group case a non-blank grpIndEncer replaces the column-23 flag, but the
            ' closure date is still read from column 24 of the branch row.
            If Trim(grpIndEncer) <> "" Then
                If UCase(Trim(grpIndEncer)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not VB6.IsDate6(vtPrFil(erg, 24)) Then
                        Reg1.Rais01DataEncerr.Value = VB6.String6(8, "0")
                    Else
                        vExiste = VB6.CDate6(vtPrFil(erg, 24))
                        Reg1.Rais01DataEncerr.Value = VB6.Format6(Day(CDate(vExiste)), "00", 0, 0) & _
                                                      VB6.Format6(Month(CDate(vExiste)), "00", 0, 0) & _
                                                      VB6.Format6(Year(CDate(vExiste)), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = VB6.String6(8, "0")
                End If
            Else
                If UCase(vtPrFil(erg, 23)) = "S" Then
                    Reg1.Rais01IndEncerr.Value = "1"
                    If Not VB6.IsDate6(vtPrFil(erg, 24)) Then
                        Reg1.Rais01DataEncerr.Value = VB6.String6(8, "0")
                    Else
                        vExiste = VB6.CDate6(vtPrFil(erg, 24))
                        Reg1.Rais01DataEncerr.Value = VB6.Format6(Day(CDate(vExiste)), "00", 0, 0) & _
                                                      VB6.Format6(Month(CDate(vExiste)), "00", 0, 0) & _
                                                      VB6.Format6(Year(CDate(vExiste)), "0000", 0, 0)
                    End If
                Else
                    Reg1.Rais01IndEncerr.Value = "2"
                    Reg1.Rais01DataEncerr.Value = VB6.String6(8, "0")
                End If

            End If
        End If

        ' Activity flag from column 33, or from gprAtividade when that is non-blank in the group
        ' case. "S" gives "1" and anything else "2".
        If dsetrai.Fields("raiCodGRPS").Value = 0 Then
            If UCase(vtPrFil(erg, 33)) = "S" Then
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
                If UCase(vtPrFil(erg, 33)) = "S" Then
                    Reg1.Rais01Atividade.Value = "1"
                Else
                    Reg1.Rais01Atividade.Value = "2"
                End If
            End If
        End If


        ' A blank column 7 gives 14 zeros and centralising indicator "2". Otherwise the CNPJ is
        ' padded to 14 digits and the indicator is "1".
        If Trim(vtPrFil(erg, 7)) = "" Then
            Reg1.Rais01CNPJCentralizadora.Value = VB6.String6(14, "0")
            Reg1.Rais01IdCentralPgContrSind.Value = "2"
        Else
            Reg1.Rais01CNPJCentralizadora.Value = VB6.Format6(Trim(vtPrFil(erg, 7)), "00000000000000", 0, 0)
            Reg1.Rais01IdCentralPgContrSind.Value = "1"
        End If
        ' Column 8 is copied trimmed without padding, so its length must already match the field
        ' width.
        Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(erg, 8))


        'Adicionado em 2013
        If Val(txeAnoRef.Text) >= 2013 Then
            ' Column 35 applies only from base year 2013 on. Val returns 0 for non-numeric text,
            ' which selects the two-space filler.
            Reg1.Rais01TpCtrlPonto.Value = Trim(vtPrFil(erg, 35))
        Else
            Reg1.Rais01TpCtrlPonto.Value = Space(2)
        End If

        ' Fixed fillers and the closing marker "1" complete the fixed-width layout.
        Reg1.Rais01Fill01.Value = Space(85)
        Reg1.Rais01UsoEmpr.Value = Space(11)
        Reg1.Rais01UltPos.Value = "1"

        'Gera Sequencia para testar
        Reg1Tx = Reg1.Rais01NumSeq.Value & Reg1.Rais01Cgc.Value & Reg1.Rais01Prefixo.Value
        ' The concatenation order defines the record layout, and each field relies on the padding
        ' applied above to keep its width. Reordering or adding a field here shifts every position
        ' after it.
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

        'Grava Registro no Arquivo
        RsFun = fGravaRAIS(1) 'Reg 1
        ' A -1 from the write aborts. UltTipo is set to 1 only after a successful write.
        If RsFun = -1 Then
            fGeraReg1 = -1 : Exit Function
        End If
        UltTipo = 1

        ' Success path: 0 is returned and the handler below is skipped.
        fGeraReg1 = 0
        Exit Function

L0:
        ' CR_TrataErros receives the error and the branch number of the current row. vbRetry
        ' reruns the failing statement, vbIgnore continues with the statement after it, and any
        ' other answer returns -1.
        iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-1 Filial: " & dsetrai.Fields("FilNroFilial").Value)
        Select Case iResp
            Case vbRetry : Resume
            Case vbIgnore : Resume Next
        End Select
        fGeraReg1 = -1 : Exit Function
        Resume

    End Function
#End Region 'Upgrade Support 
End Class
