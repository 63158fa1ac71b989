Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6SpecialMethods
#If CRVersion_Dll Then
Imports CRAcesso80
#End If
Partial Friend Class f76Rais2008
	Inherits VBLibrary.VB6Form

   ''' <summary>
   ''' Builds the type 1 record for the current dsetrai row and writes it. Returns True when the
   ''' record fails (bad phone, failed group lookup, failed write or unhandled error) and False
   ''' after a successful write. A nonzero raiCodGRPS marks a group, where each non-blank group
   ''' value overrides the branch parameter for its field.
   ''' </summary>
   Private Function fGeraReg1() As Short
      Dim iLinhaTel As Short
      Dim W_Cont As Short
      Dim cTel As String
      Dim nPos As Short
      Dim objData As Object
      Dim vAchouVinc As Boolean
      Dim sPartPAT As String
      Dim sVinc5SM As String
      Dim sVincAc5SM As String

      On Error GoTo TrataErro
      ' These counters advance before any check, so an early exit below still leaves them
      ' incremented.
      vrRegDisq = vrRegDisq + 1 ' Numero sequencial
      vrNrSeq = vrNrSeq + 1
      iNroPrefixo = iNroPrefixo + 1

      ' A True result from the group lookup ends the record before any field is filled.
      If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
         fGeraReg1 = fPesqGrp(ByVal6(dsetrai.Fields("raiCodGRPS").Value))
         If fGeraReg1 = True Then
            Exit Function
         End If
      End If

      ' Six digits, zero padded: 12 becomes "000012".
      Reg1.Rais01NumSeq.Value = Format6(vrNrSeq, "000000", 0, 0) ' Numero sequencial
      ' The same choice reappears in the inscription type further on. In mode 0 empTipoEmpresa "1"
      ' picks the CNPJ; otherwise a non-null, non-blank CNPJ wins over the CEI.
      If opTpProc(0).Value = True Then
         If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
            Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0) ' CNPJ da filial
         Else
            Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0) ' CEI da filial
         End If
      Else
         If Not IsDbNull(dsetrai.Fields("filCGCCompleto").Value) Then
            If Not Trim(dsetrai.Fields("filCGCCompleto").Value) = "" Then
               Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0) ' CNPJ da filial
            Else
               Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0) ' CEI da filial
            End If
         Else
            Reg1.Rais01Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0) ' CEI da filial
         End If
      End If
      ' InscrFilial keeps the 14-digit inscription chosen above, after padding.
      InscrFilial = Reg1.Rais01Cgc.Value
      Reg1.Rais01Prefixo.Value = Format6(iNroPrefixo, "00", 0, 0) ' Prefixo equivale ao numero sequencial da filial
      Reg1.Rais01Tipo.Value = "1" ' Tipo do registro

      If opTpProc(0).Value = True Then
         If IsDbNull(dsetrai.Fields("empRazaoSocial").Value) Then
            Reg1.Rais01NomEmp.Value = Space(52) ' razão social para o caso do codigo da filial não estar cadastrado no arquivo de filiais no sistema conta
         Else
            Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields("empRazaoSocial").Value, True) ' razão social da filial
         End If
      Else
         If IsDbNull(dsetrai.Fields("filNomeFilial").Value) Then
            Reg1.Rais01NomEmp.Value = Space(52) ' razão social para o caso do codigo da filial não estar cadastrado no arquivo de filiais no sistema conta
         Else
            Reg1.Rais01NomEmp.Value = oLib.CR_fEliminaAcentos(dsetrai.Fields("filNomeFilial").Value, True) ' razão social da filial
         End If
      End If

      If dsetrai.Fields("raiCodGRPS").Value = 0 Then

         If IsDbNull(dsetrai.Fields("filEndRua").Value) Then
            Reg1.Rais01Endereco.Value = Space(40) ' endereco da filial
         Else
            ' The street is prefixed with the text for its logradouro type code; the group path
            ' below gets no such prefix.
            Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetrai.Fields("filCodTipoLogradouro").Value, 0) & " " & Trim("" & dsetrai.Fields("filEndRua").Value), True)
         End If

         If IsDbNull(dsetrai.Fields("filEndNumero").Value) Then
            Reg1.Rais01EndNroResp.Value = String6(6, "0") ' numero do endereco
         Else
            ' Keeps the last six characters: "123" becomes "000123", while "1234567" becomes
            ' "234567".
            Reg1.Rais01EndNroResp.Value = VB.Right("000000" & Trim("" & dsetrai.Fields("filEndNumero").Value), 6) ' numero do endereco
         End If

         If IsDbNull(dsetrai.Fields("filEndComplem").Value) Then
            Reg1.Rais01EndComplResp.Value = Space(21) ' complemento do endereco
         Else
            Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos(("" & dsetrai.Fields("filEndComplem").Value), True) ' complemento do endereco
         End If

         If IsDbNull(dsetrai.Fields("filEndBairro").Value) Then
            Reg1.Rais01Bairro.Value = Space(19) ' bairro do endereco da filial
         Else
            Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim("" & dsetrai.Fields("filEndBairro").Value), True) ' bairro do endereco da filial
         End If

         If IsDbNull(dsetrai.Fields("filEndCEP").Value) Then
            Reg1.Rais01Cep.Value = String6(8, "0") ' cep da filial
         Else
            Reg1.Rais01Cep.Value = Format6(Trim("" & dsetrai.Fields("filEndCEP").Value), "00000000", 0, 0) ' cep da filial
         End If

         If IsDbNull(dsetrai.Fields("filCodMunIBGE").Value) Then
            Reg1.Rais01CdMun.Value = String6(7, "0") ' codigo do municipio
         Else
            Reg1.Rais01CdMun.Value = Format6(Trim("" & dsetrai.Fields("filCodMunIBGE").Value), "0000000", 0, 0) ' codigo do municipio
         End If

         If IsDbNull(dsetrai.Fields("filEndCidade").Value) Then
            Reg1.Rais01Munic.Value = Space(30) ' nome do municipio da localizacao da filial
         Else
            Reg1.Rais01Munic.Value = oLib.CR_fEliminaAcentos(Trim("" & dsetrai.Fields("filEndCidade").Value), True) ' nome do municipio da localizacao da filial
         End If

         If IsDbNull(dsetrai.Fields("filEndEstado").Value) Then
            Reg1.Rais01UF.Value = Space(2) ' sigla do estado
         Else
            Reg1.Rais01UF.Value = Trim(dsetrai.Fields("filEndEstado").Value) ' sigla do estado
         End If

         ' The phone must be "DDD-number" with both parts numeric; otherwise message 374 is shown
         ' and the record is abandoned. For "011-33334444" the DDD is "011" and the number
         ' "33334444".
         cTel = Trim("" & dsetrai.Fields("filTelefone").Value)
         nPos = InStr(cTel, "-")
         If nPos = 0 Then
            oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
            fGeraReg1 = True
            Exit Function
         End If

         If Not IsNumeric6(Mid(cTel, 1, nPos - 1)) Then
            oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
            fGeraReg1 = True
            Exit Function
         Else
            If Not IsNumeric6(Mid(cTel, nPos + 1, Len6(cTel))) Then
               oErr.CR_Msg(374, 16, "RAIS Filial: " & dsetrai.Fields("FilNroFilial").Value)
               fGeraReg1 = True
               Exit Function
            End If
         End If

         ' tratar aqui o telefone da filial
         DDDTelefone = Mid(cTel, 1, nPos - 1)
         NroTelefone = Mid(cTel, nPos + 1, Len6(cTel))

         ' Only the last two DDD digits are kept, so "011" becomes "11"; a shorter DDD is written
         ' as is.
         If Len6(DDDTelefone) > 2 Then
            Reg1.Rais01DDDTelFax.Value = VB.Right(DDDTelefone, 2) ' ddd do telefone da filial
         Else
            Reg1.Rais01DDDTelFax.Value = DDDTelefone ' ddd do telefone da filial
         End If
         ' The number goes in as typed, with no padding or length check here.
         Reg1.Rais01NroTelFax.Value = NroTelefone ' numero do telefone (6 digitos)

      Else

         ' Group address data comes from module variables, so blank strings are tested rather than
         ' database nulls.
         If Trim(rua) = "" Then
            Reg1.Rais01Endereco.Value = Space(40) ' endereco da filial
         Else
            Reg1.Rais01Endereco.Value = oLib.CR_fEliminaAcentos(Trim(rua), True) ' endereco da filial
         End If

         If Trim(numero) = "" Then
            Reg1.Rais01EndNroResp.Value = String6(6, "0") ' numero do endereco
         Else
            Reg1.Rais01EndNroResp.Value = VB.Right("000000" & Trim(numero), 6) ' numero do endereco
         End If

         If Trim(complem) = "" Then
            Reg1.Rais01EndComplResp.Value = Space(21) ' complemento do endereco
         Else
            Reg1.Rais01EndComplResp.Value = oLib.CR_fEliminaAcentos(complem, True) ' complemento do endereco
         End If

         If Trim(bairro) = "" Then
            Reg1.Rais01Bairro.Value = Space(19) ' bairro do endereco da filial
         Else
            Reg1.Rais01Bairro.Value = oLib.CR_fEliminaAcentos(Trim(bairro), True) ' bairro do endereco da filial
         End If

         If Trim(cep) = "" Then
            Reg1.Rais01Cep.Value = String6(8, "0") ' cep da filial
         Else
            Reg1.Rais01Cep.Value = Format6(Trim(cep), "00000000", 0, 0) ' cep da filial
         End If

         If Trim(cdmunic) = "" Then
            Reg1.Rais01CdMun.Value = String6(7, "0") ' codigo do municipio
         Else
            Reg1.Rais01CdMun.Value = Format6(Trim(cdmunic), "0000000", 0, 0) ' codigo do municipio
         End If

         If Trim(cidade) = "" Then
            Reg1.Rais01Munic.Value = Space(30) ' nome do municipio da localizacao da filial
         Else
            Reg1.Rais01Munic.Value = oLib.CR_fEliminaAcentos(Trim(cidade), True) ' nome do municipio da localizacao da filial
         End If

         If Trim(estado) = "" Then
            Reg1.Rais01UF.Value = Space(2) ' sigla do estado
         Else
            Reg1.Rais01UF.Value = Trim(estado) ' sigla do estado
         End If

         ' The group phone is not checked for a hyphen or digits as the branch phone is.
         If Len6(DDDTelefoneGrp) > 2 Then
            Reg1.Rais01DDDTelFax.Value = VB.Right(DDDTelefoneGrp, 2) ' ddd do telefone da filial
         Else
            Reg1.Rais01DDDTelFax.Value = DDDTelefoneGrp ' ddd do telefone da filial
         End If
         Reg1.Rais01NroTelFax.Value = NroTelefoneGrp ' numero do telefone (6 digitos)
      End If

      ' Group parameters are looked up only after the address is filled, and a True result ends
      ' the record.
      If dsetrai.Fields("raiCodGRPS").Value <> 0 Then
         fGeraReg1 = fPesqParGrp(ByVal6(dsetrai.Fields("raiCodGRPS").Value))
         If fGeraReg1 = True Then
            Exit Function
         End If
      End If

      ' localiza a filial no vetor de parametros
      For nPos = 1 To NroFil
         If vtFil(nPos) = dsetrai.Fields("FilNroFilial").Value Then
            Exit For
         End If
      Next nPos

      ' vtPrFil columns used below: 1 legal nature, 2 activity, 3 owner, 4 base month, 6 email, 7
      ' centralizing CNPJ, 8 unionized flag, 11 PAT, 12 micro, 13 small, 14 Simples, 15 and 16
      ' counts above 5 SM, 17 to 22 meal percentages, 23 and 24 closure flag and date, 25 to 32
      ' union CNPJ and value pairs, 33 activity.
      Reg1.Rais01EmailEstabelecimento.Value = Trim(vtPrFil(nPos, 6)) ' email do Estabelecimento

      If dsetrai.Fields("raiCodGRPS").Value = 0 Then
         Reg1.Rais01Ativ.Value = Format6(Trim(vtPrFil(nPos, 2)), "0000000", 0, 0) ' codigo da atividade economica
         Reg1.Rais01Nat.Value = Format6(Trim(vtPrFil(nPos, 1)), "0000", 0, 0) ' natureza juridica
         Reg1.Rais01Prop.Value = Format6(Trim(vtPrFil(nPos, 3)), "00", 0, 0) ' proprietario
         Reg1.Rais01DtBase.Value = Format6(Trim(vtPrFil(nPos, 4)), "00", 0, 0) ' mes da data base
      Else
         ' Each group value replaces the branch parameter only when it is not blank.
         If Trim(grpAtivEcon) <> "" Then
            Reg1.Rais01Ativ.Value = Format6(Trim(grpAtivEcon), "0000000", 0, 0) ' codigo da atividade economica
         Else
            Reg1.Rais01Ativ.Value = Format6(Trim(vtPrFil(nPos, 2)), "0000000", 0, 0) ' codigo da atividade economica
         End If

         If Trim(grpNatJurid) <> "" Then
            Reg1.Rais01Nat.Value = Format6(Trim(grpNatJurid), "0000", 0, 0) ' natureza juridica
         Else
            Reg1.Rais01Nat.Value = Format6(Trim(vtPrFil(nPos, 1)), "0000", 0, 0) ' natureza juridica
         End If

         If Trim(grpNroProp) <> "" Then
            Reg1.Rais01Prop.Value = Format6(Trim(grpNroProp), "00", 0, 0) ' proprietario
         Else
            Reg1.Rais01Prop.Value = Format6(Trim(vtPrFil(nPos, 3)), "00", 0, 0) ' proprietario
         End If

         If Trim(grpMesDtBase) <> "" Then
            Reg1.Rais01DtBase.Value = Format6(Trim(grpMesDtBase), "00", 0, 0) ' mes da data base
         Else
            Reg1.Rais01DtBase.Value = Format6(Trim(vtPrFil(nPos, 4)), "00", 0, 0) ' mes da data base
         End If
      End If

      ' Must stay in step with the inscription choice at the top: "1" whenever the CNPJ was used,
      ' "3" for the CEI.
      If opTpProc(0).Value = True Then
         If Trim(dsetrai.Fields("empTipoEmpresa").Value) = 1 Then
            Reg1.Rais01TpInsc.Value = "1" ' tipo da inscricao
         Else
            Reg1.Rais01TpInsc.Value = "3" ' tipo da inscricao
         End If
      Else
         If Not IsDbNull(dsetrai.Fields("filCGCCompleto").Value) Then
            If Not Trim(dsetrai.Fields("filCGCCompleto").Value) = "" Then
               Reg1.Rais01TpInsc.Value = "1" ' tipo da inscricao
            Else
               Reg1.Rais01TpInsc.Value = "3" ' tipo da inscricao
            End If
         Else
            Reg1.Rais01TpInsc.Value = "3" ' tipo da inscricao
         End If
      End If
      ' Any nonzero raiNegativa marks the report as negative ("1").
      If dsetrai.Fields("raiNegativa").Value = 0 Then
         Reg1.Rais01TpRAIS.Value = "0" ' tipo da RAIS
      Else
         Reg1.Rais01TpRAIS.Value = "1" ' tipo da RAIS
      End If
      Reg1.Rais01Fill00.Value = "00" ' preenchimento obrigatório com zeros
      ' Fourteen zeros means no previous inscription. Otherwise the first 12 characters are kept,
      ' dropping the two CNPJ check digits: "12345678000190" gives "123456780001".
      If dsetrai.Fields("raiInscrVinc").Value = String6(14, "0") Then
         Reg1.Rais01CgcAnt.Value = String6(12, "0") ' cgc anterior
      Else
         Reg1.Rais01CgcAnt.Value = Format6(VB.Left(dsetrai.Fields("raiInscrVinc").Value, 12), "000000000000", 0, 0) ' nova sugestão do manual
      End If
      Reg1.Rais01AnoBase.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) ' ano base
      ' Micro takes precedence over small when both flags are "S"; both flags are compared
      ' case-insensitively.
      If UCase(vtPrFil(nPos, 12)) = "S" Then 'ME
         Reg1.Rais01IndPorte.Value = "1" ' indicador de porte MICRO
      Else
         If UCase(vtPrFil(nPos, 13)) = "S" Then 'EPP
            Reg1.Rais01IndPorte.Value = "2" ' indicador de porte
         Else
            Reg1.Rais01IndPorte.Value = "3" ' indicador de porte DEMAIS
         End If
      End If
      If UCase(vtPrFil(nPos, 14)) = "S" Then 'Sim
         Reg1.Rais01Simples.Value = "1" ' indicador da empresa optante pelo simples (LC nº 123 de 14/12/2008)
      Else
         Reg1.Rais01Simples.Value = "2" ' indicador da empresa optante pelo simples (LC nº 123 de 14/12/2008)
      End If

      ' The group PAT flag overrides column 11 only when not blank; anything other than "S" writes
      ' "2".
      If dsetrai.Fields("raiCodGRPS").Value = 0 Then
         If UCase(vtPrFil(nPos, 11)) = "S" Then
            Reg1.Rais01PartPAT.Value = "1" ' indicador de participacao no PAT
         Else
            Reg1.Rais01PartPAT.Value = "2" ' indicador de participacao no PAT
         End If
      ElseIf Trim(grpPartPAT) <> "" Then
         If UCase(grpPartPAT) = "S" Then
            Reg1.Rais01PartPAT.Value = "1" ' indicador de participacao no PAT
         Else
            Reg1.Rais01PartPAT.Value = "2" ' indicador de participacao no PAT
         End If
      Else
         If UCase(vtPrFil(nPos, 11)) = "S" Then
            Reg1.Rais01PartPAT.Value = "1" ' indicador de participacao no PAT
         Else
            Reg1.Rais01PartPAT.Value = "2" ' indicador de participacao no PAT
         End If
      End If

      ' sPartPAT, not Rais01PartPAT, decides below whether the two counts above 5 SM are filled.
      sPartPAT = ""
      sVinc5SM = ""
      sVincAc5SM = ""
      If dsetrai.Fields("raiCodGRPS").Value = 0 Then
         sPartPAT = UCase(vtPrFil(nPos, 11))
         If IsNumeric6(vtPrFil(nPos, 15)) Then
            sVinc5SM = Format6(Trim(vtPrFil(nPos, 15)), "000000", 0, 0)
         End If
         If IsNumeric6(vtPrFil(nPos, 16)) Then
            sVincAc5SM = Format6(Trim(vtPrFil(nPos, 16)), "000000", 0, 0)
         End If
      Else
         If Trim(grpPartPAT) <> "" Then
            If UCase(Trim(grpPartPAT)) = "S" Then
               sPartPAT = "S"
            Else
               sPartPAT = "N"
            End If
         Else
            sPartPAT = UCase(vtPrFil(nPos, 11))
         End If

         If IsNumeric6(grpVinc5SM) Then
            sVinc5SM = Format6(Trim(grpVinc5SM), "000000", 0, 0)
         End If
         If IsNumeric6(grpVincAc5SM) Then
            sVincAc5SM = Format6(Trim(grpVincAc5SM), "000000", 0, 0)
         End If
      End If

      If sPartPAT = "S" Then

         ' Numero dos Vínculos Empregatícios Ativos + 5 SM
         If IsNumeric6(sVinc5SM) Then
            Reg1.Rais01Vinc5SM.Value = Format6(Trim(sVinc5SM), "000000", 0, 0)
         Else
            vAchouVinc = False
            For W_Cont = 0 To UBound6(vtVincRais, 1)
               If vtVincRais(W_Cont).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And vtVincRais(W_Cont).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                  vAchouVinc = True
                  Exit For
               End If
            Next W_Cont

            If vAchouVinc = False Then
               Reg1.Rais01Vinc5SM.Value = String6(6, "0") ' Numero dos Vínculos Empregatícios Ativos + 5 SM
            Else
               ' Exit For above leaves W_Cont on the matching entry.
               Reg1.Rais01Vinc5SM.Value = Format6(vtVincRais(W_Cont).Vinc5SM, "000000", 0, 0)
            End If
         End If

         ' Numero dos Vínculos Empregatícios com Aciente de Trabalho + 5 SM
         If IsNumeric6(sVincAc5SM) Then
            Reg1.Rais01VincAc5SM.Value = Format6(Trim(sVincAc5SM), "000000", 0, 0)
         Else
            vAchouVinc = False
            For W_Cont = 0 To UBound6(vtVincRais, 1)
               If vtVincRais(W_Cont).FilialPrinc = dsetrai.Fields("raiNroFilial").Value And vtVincRais(W_Cont).InscrVinc = dsetrai.Fields("raiInscrVinc").Value Then
                  vAchouVinc = True
                  Exit For
               End If
            Next W_Cont

            If vAchouVinc = False Then
               Reg1.Rais01VincAc5SM.Value = String6(6, "0") ' Numero dos Vínculos Empregatícios com Aciente de Trabalho + 5 SM
            Else
               Reg1.Rais01VincAc5SM.Value = Format6(vtVincRais(W_Cont).VincAc5SM, "000000", 0, 0)
            End If
         End If
      Else
         ' Without PAT participation both counts are zero even if the parameters hold numbers.
         Reg1.Rais01Vinc5SM.Value = String6(6, "0") ' Numero dos Vínculos Empregatícios Ativos + 5 SM
         Reg1.Rais01VincAc5SM.Value = String6(6, "0") ' Numero dos Vínculos Empregatícios com Aciente de Trabalho + 5 SM
      End If

      ' Blank entries are replaced with 0 inside vtPrFil itself, so the change stays in the shared
      ' array for any later read of the same row.
      If dsetrai.Fields("raiCodGRPS").Value = 0 Then
         If Trim(vtPrFil(nPos, 17)) = "" Then
            vtPrFil(nPos, 17) = 0
         End If
         If Trim(vtPrFil(nPos, 18)) = "" Then
            vtPrFil(nPos, 18) = 0
         End If
         If Trim(vtPrFil(nPos, 19)) = "" Then
            vtPrFil(nPos, 19) = 0
         End If
         If Trim(vtPrFil(nPos, 20)) = "" Then
            vtPrFil(nPos, 20) = 0
         End If
         If Trim(vtPrFil(nPos, 21)) = "" Then
            vtPrFil(nPos, 21) = 0
         End If
         If Trim(vtPrFil(nPos, 22)) = "" Then
            vtPrFil(nPos, 22) = 0
         End If
         ' Each percentage is zero padded to three digits, so "75" becomes "075".
         Reg1.Rais01PorcServProprio.Value = Format6(Trim(vtPrFil(nPos, 17)), "000", 0, 0) ' % de servicos proprios realizados pelos empregados
         Reg1.Rais01PorcAdmCozinha.Value = Format6(Trim(vtPrFil(nPos, 18)), "000", 0, 0) ' % de adm. da cozinha pelos proprios empregados
         Reg1.Rais01PorcRefConvenio.Value = Format6(Trim(vtPrFil(nPos, 19)), "000", 0, 0) ' % de refeicoes fornecidas direta ou indiretamente por convenio
         Reg1.Rais01PorcRefTransp.Value = Format6(Trim(vtPrFil(nPos, 20)), "000", 0, 0) ' % de refeicoes transportada
         Reg1.Rais01PorcCestaAlim.Value = Format6(Trim(vtPrFil(nPos, 21)), "000", 0, 0) ' % de alimentacao por meio de cesta de alimentos
         Reg1.Rais01PorcAlimConvenio.Value = Format6(Trim(vtPrFil(nPos, 22)), "000", 0, 0) ' % de alimentacao por meio de credito direto ao trabalhador por meio eletronico

         If Trim(vtPrFil(nPos, 25)) = "" Then
            vtPrFil(nPos, 25) = 0
         End If
         If Trim(vtPrFil(nPos, 26)) = "" Then
            vtPrFil(nPos, 26) = 0
         Else
            vtPrFil(nPos, 26) = fSoNumeros(vtPrFil(nPos, 26))
         End If
         If Trim(vtPrFil(nPos, 27)) = "" Then
            vtPrFil(nPos, 27) = 0
         End If
         If Trim(vtPrFil(nPos, 28)) = "" Then
            vtPrFil(nPos, 28) = 0
         Else
            vtPrFil(nPos, 28) = fSoNumeros(vtPrFil(nPos, 28))
         End If
         If Trim(vtPrFil(nPos, 29)) = "" Then
            vtPrFil(nPos, 29) = 0
         End If
         If Trim(vtPrFil(nPos, 30)) = "" Then
            vtPrFil(nPos, 30) = 0
         Else
            vtPrFil(nPos, 30) = fSoNumeros(vtPrFil(nPos, 30))
         End If
         If Trim(vtPrFil(nPos, 31)) = "" Then
            vtPrFil(nPos, 31) = 0
         End If
         If Trim(vtPrFil(nPos, 32)) = "" Then
            vtPrFil(nPos, 32) = 0
         Else
            vtPrFil(nPos, 32) = fSoNumeros(vtPrFil(nPos, 32))
         End If

         Reg1.Rais01CNPJSindPatrContrAssoc.Value = Format6(Trim(vtPrFil(nPos, 25)), "00000000000000", 0, 0) ' CNPJ do Sindicato Patronal Contribuição Assistencial
         Reg1.Rais01ValorSindPatrContrAssoc.Value = Format6(Trim(vtPrFil(nPos, 26)), "00000000", 0, 0) ' Valor Pago ao Sindicato Patronal Contribuição Assistencial
         Reg1.Rais01CNPJSindPatrContrSind.Value = Format6(Trim(vtPrFil(nPos, 27)), "00000000000000", 0, 0) ' CNPJ do Sindicato Patronal Contribuição Sindical Patronal
         Reg1.Rais01ValorSindPatrContrSind.Value = Format6(Trim(vtPrFil(nPos, 28)), "00000000", 0, 0) ' Valor Pago ao Sindicato Patronal Contribuição Sindical Patronal
         Reg1.Rais01CNPJSindPatrContrAssist.Value = Format6(Trim(vtPrFil(nPos, 29)), "00000000000000", 0, 0) ' CNPJ do Sindicato Patronal Contribuição Assistencial Patronal
         Reg1.Rais01ValorSindPatrContrAssist.Value = Format6(Trim(vtPrFil(nPos, 30)), "00000000", 0, 0) ' Valor Pago ao Sindicato Patronal Contribuição Assistencial Patronal
         Reg1.Rais01CNPJSindPatrContrConfed.Value = Format6(Trim(vtPrFil(nPos, 31)), "00000000000000", 0, 0) ' CNPJ do Sindicato Patronal Contribuição Confederativa
         Reg1.Rais01ValorSindPatrContrConfed.Value = Format6(Trim(vtPrFil(nPos, 32)), "00000000", 0, 0) ' Valor Pago ao Sindicato Patronal Contribuição Confederativa
      Else
         ' As in the branch path, blanks are overwritten in the grp and gpr variables themselves,
         ' so the zeros remain after this record.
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

         Reg1.Rais01PorcServProprio.Value = Format6(Trim(grpPorcServProp), "000", 0, 0) ' % de servicos proprios realizados pelos empregados
         Reg1.Rais01PorcAdmCozinha.Value = Format6(Trim(grpPorcAdmCozinha), "000", 0, 0) ' % de adm. da cozinha pelos proprios empregados
         Reg1.Rais01PorcRefConvenio.Value = Format6(Trim(grpPorcRefConv), "000", 0, 0) ' % de refeicoes fornecidas direta ou indiretamente por convenio
         Reg1.Rais01PorcRefTransp.Value = Format6(Trim(grpPorcRefTransp), "000", 0, 0) ' % de refeicoes transportada
         Reg1.Rais01PorcCestaAlim.Value = Format6(Trim(grpPorcCestaAlim), "000", 0, 0) ' % de alimentacao por meio de cesta de alimentos
         Reg1.Rais01PorcAlimConvenio.Value = Format6(Trim(grpPorcAlimConv), "000", 0, 0) ' % de alimentacao por meio de credito direto ao trabalhador por meio eletronico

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

         Reg1.Rais01CNPJSindPatrContrAssoc.Value = Format6(Trim(grpCNPJSindPatrContrAssoc), "00000000000000", 0, 0) ' CNPJ do Sindicato Patronal Contribuição Assistencial
         Reg1.Rais01ValorSindPatrContrAssoc.Value = Format6(Trim(gprValorSindPatrContrAssoc), "00000000", 0, 0) ' Valor Pago ao Sindicato Patronal Contribuição Assistencial
         Reg1.Rais01CNPJSindPatrContrSind.Value = Format6(Trim(gprCNPJSindPatrContrSind), "00000000000000", 0, 0) ' CNPJ do Sindicato Patronal Contribuição Sindical Patronal
         Reg1.Rais01ValorSindPatrContrSind.Value = Format6(Trim(gprValorSindPatrContrSind), "00000000", 0, 0) ' Valor Pago ao Sindicato Patronal Contribuição Sindical Patronal
         Reg1.Rais01CNPJSindPatrContrAssist.Value = Format6(Trim(gprCNPJSindPatrContrAssist), "00000000000000", 0, 0) ' CNPJ do Sindicato Patronal Contribuição Assistencial Patronal
         Reg1.Rais01ValorSindPatrContrAssist.Value = Format6(Trim(gprValorSindPatrContrAssist), "00000000", 0, 0) ' Valor Pago ao Sindicato Patronal Contribuição Assistencial Patronal
         Reg1.Rais01CNPJSindPatrContrConfed.Value = Format6(Trim(gprCNPJSindPatrContrConfed), "00000000000000", 0, 0) ' CNPJ do Sindicato Patronal Contribuição Confederativa
         Reg1.Rais01ValorSindPatrContrConfed.Value = Format6(Trim(gprValorSindPatrContrConfed), "00000000", 0, 0) ' Valor Pago ao Sindicato Patronal Contribuição Confederativa
      End If

      If dsetrai.Fields("raiCodGRPS").Value = 0 Then
         If UCase(vtPrFil(nPos, 23)) = "S" Then
            Reg1.Rais01IndEncerr.Value = "1" ' indicador de encerramento
            ' Indicator "1" with an unparsable or empty date still writes eight zeros as the date.
            ' A valid date is written as two-digit day, two-digit month and four-digit year.
            If Not IsDate6(vtPrFil(nPos, 24)) = True Then
               Reg1.Rais01DataEncerr.Value = String6(8, "0") ' numero branco se nao estiver encerrado ou com data nula
            Else
               objData = CDate6(vtPrFil(nPos, 24))
               Reg1.Rais01DataEncerr.Value = Format6(Day(objData), "00", 0, 0) & Format6(Month(objData), "00", 0, 0) & Format6(Year(objData), "0000", 0, 0) ' data do encerramento
            End If
         Else
            Reg1.Rais01IndEncerr.Value = "2" ' indicador de encerramento
            Reg1.Rais01DataEncerr.Value = String6(8, "0") ' numero branco se nao estiver encerrado
         End If
      Else
         ' A group closure flag overrides column 23, but the closure date still comes from column
         ' 24 of the branch row.
         If Trim(grpIndEncer) <> "" Then
            If UCase(Trim(grpIndEncer)) = "S" Then
               Reg1.Rais01IndEncerr.Value = "1" ' indicador de encerramento
               If Not IsDate6(vtPrFil(nPos, 24)) = True Then
                  Reg1.Rais01DataEncerr.Value = String6(8, "0") ' numero branco se nao estiver encerrado
               Else
                  objData = CDate6(vtPrFil(nPos, 24))
                  Reg1.Rais01DataEncerr.Value = Format6(Day(objData), "00", 0, 0) & Format6(Month(objData), "00", 0, 0) & Format6(Year(objData), "0000", 0, 0) ' data do encerramento
               End If
            Else
               Reg1.Rais01IndEncerr.Value = "2" ' indicador de encerramento
               Reg1.Rais01DataEncerr.Value = String6(8, "0") ' numero branco se nao estiver encerrado
            End If
         Else
            If UCase(vtPrFil(nPos, 23)) = "S" Then
               Reg1.Rais01IndEncerr.Value = "1" ' indicador de encerramento
               If Not IsDate6(vtPrFil(nPos, 24)) = True Then
                  Reg1.Rais01DataEncerr.Value = String6(8, "0") ' numero branco se nao estiver encerrado
               Else
                  objData = CDate6(vtPrFil(nPos, 24))
                  Reg1.Rais01DataEncerr.Value = Format6(Day(objData), "00", 0, 0) & Format6(Month(objData), "00", 0, 0) & Format6(Year(objData), "0000", 0, 0) ' data do encerramento
               End If
            Else
               Reg1.Rais01IndEncerr.Value = "2" ' indicador de encerramento
               Reg1.Rais01DataEncerr.Value = String6(8, "0") ' numero branco se nao estiver encerrado
            End If
         End If
      End If

      If dsetrai.Fields("raiCodGRPS").Value = 0 Then
         If UCase(vtPrFil(nPos, 33)) = "S" Then ' Sim = 1
            Reg1.Rais01Atividade.Value = "1" ' atividade da empresa durante o ano base
         Else
            Reg1.Rais01Atividade.Value = "2" ' atividade da empresa durante o ano base
         End If

      Else
         ' In the group path the activity indicator follows the group's own activity setting;
         ' column 33 is read only when it is blank.
         If Trim(gprAtividade) <> "" Then
            If UCase(Trim(gprAtividade)) = "S" Then
               Reg1.Rais01Atividade.Value = "1" ' atividade da empresa durante o ano base
            Else
               Reg1.Rais01Atividade.Value = "2" ' atividade da empresa durante o ano base
            End If
         Else
            If UCase(vtPrFil(nPos, 33)) = "S" Then ' Sim = 1
               Reg1.Rais01Atividade.Value = "1" ' atividade da empresa durante o ano base
            Else
               Reg1.Rais01Atividade.Value = "2" ' atividade da empresa durante o ano base
            End If
         End If
      End If

      ' Both centralizing fields are set together: blank column 7 gives zeros and "2", otherwise
      ' the CNPJ and "1".
      If Trim(vtPrFil(nPos, 7)) = "" Then
         Reg1.Rais01CNPJCentralizadora.Value = String6(14, "0") ' CNPJ da Empresa Centralizadora do Pagamento
         Reg1.Rais01IdCentralPgContrSind.Value = "2" ' Identificador de Empresa Centralizadora do Pagamento da Contribuicao Sindical
      Else
         Reg1.Rais01CNPJCentralizadora.Value = Format6(Trim(vtPrFil(nPos, 7)), "00000000000000", 0, 0) ' CNPJ da Empresa Centralizadora do Pagamento
         Reg1.Rais01IdCentralPgContrSind.Value = "1" ' Identificador de Empresa Centralizadora do Pagamento da Contribuicao Sindical

      End If
      ' Copied as stored, with no default when blank.
      Reg1.Rais01IndSindicalizada.Value = Trim(vtPrFil(nPos, 8)) ' Indicador de Empresa Sindicalizada

      Reg1.Rais01Fill01.Value = Space(93) ' filler
      Reg1.Rais01UsoEmpr.Value = Space(11) ' campo de uso reservado à empresa
      Reg1.Rais01UltPos.Value = "1" ' ultima posicao do registro

      ' Preenche a string de impressao com os dados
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

      ' grava a string no arquivo
      RsFun = fGravaRAIS(1)
      If RsFun = True Then
         fGeraReg1 = True
         Exit Function
      End If

      ' UltTipo changes only after a successful write.
      UltTipo = 1 ' marca que o ultimo registro gerado foi um tipo 1
      fGeraReg1 = False
      Exit Function

' Result 4 from CR_TrataErros retries the failing statement and 5 skips it and carries on; any
' other result returns True.
TrataErro:
      Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Reg-1 Filial: " & dsetrai.Fields("FilNroFilial").Value)
         Case 4
            Resume
         Case 5
            Resume Next
      End Select

      fGeraReg1 = True
   End Function

End Class
