' Fills the monthly fields of one detail record and writes the header records of the declaration
' file. sMoveDepPaSalDef picks one column from iIdSubGrupo. For rows 1 to 14, it adds that column
' of vtDirfGlo and vtDirfAux into oDrfDet.RTPA01 to RTPA14. fGeraReg1 reads the form's option
' buttons, checkboxes and text boxes into the shared RegDirf01 structure. It then writes three
' pipe-delimited lines through fGravaDirf: a Dirf header, a RESPO line, then either DECPF or
' DECPJ. fGeraReg1 returns -1 when a write reports -1 or an error is not resumed, and 0 otherwise.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports CRCalUnv80.CRCalUniversal
Imports CRLib80
Imports CRLib80.CRBiblioteca
Imports CR_URLCheck
Imports System.Management
Imports CRLgnMgr80.CRLoginManager
Imports VBLibrary.VB6Methods
Partial Friend Class f76Dirf2016ES
    Inherits VBLibrary.VB6Form
#Region "Rotinas de Movimentação"
    Private Sub sMoveDepPaSalDef()
        ' The subgroup picks one column, which is 128 plus three times the subgroup: 1 gives 131
        ' and 10 gives 158. Any value outside 1 to 10 matches no Case, so the RTPA fields keep
        ' whatever they held before.
        Select Case iIdSubGrupo
            Case 1
                ' Row i of both arrays goes to field RTPAi, so rows 1 to 14 become RTPA01 to
                ' RTPA14, each the sum of the global and auxiliary values.
                oDrfDet.RTPA01 = vtDirfGlo(1, 131) + vtDirfAux(1, 131)
                oDrfDet.RTPA02 = vtDirfGlo(2, 131) + vtDirfAux(2, 131)
                oDrfDet.RTPA03 = vtDirfGlo(3, 131) + vtDirfAux(3, 131)
                oDrfDet.RTPA04 = vtDirfGlo(4, 131) + vtDirfAux(4, 131)
                oDrfDet.RTPA05 = vtDirfGlo(5, 131) + vtDirfAux(5, 131)
                oDrfDet.RTPA06 = vtDirfGlo(6, 131) + vtDirfAux(6, 131)
                oDrfDet.RTPA07 = vtDirfGlo(7, 131) + vtDirfAux(7, 131)
                oDrfDet.RTPA08 = vtDirfGlo(8, 131) + vtDirfAux(8, 131)
                oDrfDet.RTPA09 = vtDirfGlo(9, 131) + vtDirfAux(9, 131)
                oDrfDet.RTPA10 = vtDirfGlo(10, 131) + vtDirfAux(10, 131)
                oDrfDet.RTPA11 = vtDirfGlo(11, 131) + vtDirfAux(11, 131)
                oDrfDet.RTPA12 = vtDirfGlo(12, 131) + vtDirfAux(12, 131)
                oDrfDet.RTPA13 = vtDirfGlo(13, 131) + vtDirfAux(13, 131)
                oDrfDet.RTPA14 = vtDirfGlo(14, 131) + vtDirfAux(14, 131)
            Case 2
                oDrfDet.RTPA01 = vtDirfGlo(1, 134) + vtDirfAux(1, 134)
                oDrfDet.RTPA02 = vtDirfGlo(2, 134) + vtDirfAux(2, 134)
                oDrfDet.RTPA03 = vtDirfGlo(3, 134) + vtDirfAux(3, 134)
                oDrfDet.RTPA04 = vtDirfGlo(4, 134) + vtDirfAux(4, 134)
                oDrfDet.RTPA05 = vtDirfGlo(5, 134) + vtDirfAux(5, 134)
                oDrfDet.RTPA06 = vtDirfGlo(6, 134) + vtDirfAux(6, 134)
                oDrfDet.RTPA07 = vtDirfGlo(7, 134) + vtDirfAux(7, 134)
                oDrfDet.RTPA08 = vtDirfGlo(8, 134) + vtDirfAux(8, 134)
                oDrfDet.RTPA09 = vtDirfGlo(9, 134) + vtDirfAux(9, 134)
                oDrfDet.RTPA10 = vtDirfGlo(10, 134) + vtDirfAux(10, 134)
                oDrfDet.RTPA11 = vtDirfGlo(11, 134) + vtDirfAux(11, 134)
                oDrfDet.RTPA12 = vtDirfGlo(12, 134) + vtDirfAux(12, 134)
                oDrfDet.RTPA13 = vtDirfGlo(13, 134) + vtDirfAux(13, 134)
                oDrfDet.RTPA14 = vtDirfGlo(14, 134) + vtDirfAux(14, 134)
            Case 3
                oDrfDet.RTPA01 = vtDirfGlo(1, 137) + vtDirfAux(1, 137)
                oDrfDet.RTPA02 = vtDirfGlo(2, 137) + vtDirfAux(2, 137)
                oDrfDet.RTPA03 = vtDirfGlo(3, 137) + vtDirfAux(3, 137)
                oDrfDet.RTPA04 = vtDirfGlo(4, 137) + vtDirfAux(4, 137)
                oDrfDet.RTPA05 = vtDirfGlo(5, 137) + vtDirfAux(5, 137)
                oDrfDet.RTPA06 = vtDirfGlo(6, 137) + vtDirfAux(6, 137)
                oDrfDet.RTPA07 = vtDirfGlo(7, 137) + vtDirfAux(7, 137)
                oDrfDet.RTPA08 = vtDirfGlo(8, 137) + vtDirfAux(8, 137)
                oDrfDet.RTPA09 = vtDirfGlo(9, 137) + vtDirfAux(9, 137)
                oDrfDet.RTPA10 = vtDirfGlo(10, 137) + vtDirfAux(10, 137)
                oDrfDet.RTPA11 = vtDirfGlo(11, 137) + vtDirfAux(11, 137)
                oDrfDet.RTPA12 = vtDirfGlo(12, 137) + vtDirfAux(12, 137)
                oDrfDet.RTPA13 = vtDirfGlo(13, 137) + vtDirfAux(13, 137)
                oDrfDet.RTPA14 = vtDirfGlo(14, 137) + vtDirfAux(14, 137)
            Case 4
                oDrfDet.RTPA01 = vtDirfGlo(1, 140) + vtDirfAux(1, 140)
                oDrfDet.RTPA02 = vtDirfGlo(2, 140) + vtDirfAux(2, 140)
                oDrfDet.RTPA03 = vtDirfGlo(3, 140) + vtDirfAux(3, 140)
                oDrfDet.RTPA04 = vtDirfGlo(4, 140) + vtDirfAux(4, 140)
                oDrfDet.RTPA05 = vtDirfGlo(5, 140) + vtDirfAux(5, 140)
                oDrfDet.RTPA06 = vtDirfGlo(6, 140) + vtDirfAux(6, 140)
                oDrfDet.RTPA07 = vtDirfGlo(7, 140) + vtDirfAux(7, 140)
                oDrfDet.RTPA08 = vtDirfGlo(8, 140) + vtDirfAux(8, 140)
                oDrfDet.RTPA09 = vtDirfGlo(9, 140) + vtDirfAux(9, 140)
                oDrfDet.RTPA10 = vtDirfGlo(10, 140) + vtDirfAux(10, 140)
                oDrfDet.RTPA11 = vtDirfGlo(11, 140) + vtDirfAux(11, 140)
                oDrfDet.RTPA12 = vtDirfGlo(12, 140) + vtDirfAux(12, 140)
                oDrfDet.RTPA13 = vtDirfGlo(13, 140) + vtDirfAux(13, 140)
                oDrfDet.RTPA14 = vtDirfGlo(14, 140) + vtDirfAux(14, 140)
            ' Subgroup 5 reads column 143, which is 128 + 3 × 5.
            Case 5
                oDrfDet.RTPA01 = vtDirfGlo(1, 143) + vtDirfAux(1, 143)
                oDrfDet.RTPA02 = vtDirfGlo(2, 143) + vtDirfAux(2, 143)
                oDrfDet.RTPA03 = vtDirfGlo(3, 143) + vtDirfAux(3, 143)
                oDrfDet.RTPA04 = vtDirfGlo(4, 143) + vtDirfAux(4, 143)
                oDrfDet.RTPA05 = vtDirfGlo(5, 143) + vtDirfAux(5, 143)
                oDrfDet.RTPA06 = vtDirfGlo(6, 143) + vtDirfAux(6, 143)
                oDrfDet.RTPA07 = vtDirfGlo(7, 143) + vtDirfAux(7, 143)
                oDrfDet.RTPA08 = vtDirfGlo(8, 143) + vtDirfAux(8, 143)
                oDrfDet.RTPA09 = vtDirfGlo(9, 143) + vtDirfAux(9, 143)
                oDrfDet.RTPA10 = vtDirfGlo(10, 143) + vtDirfAux(10, 143)
                oDrfDet.RTPA11 = vtDirfGlo(11, 143) + vtDirfAux(11, 143)
                oDrfDet.RTPA12 = vtDirfGlo(12, 143) + vtDirfAux(12, 143)
                oDrfDet.RTPA13 = vtDirfGlo(13, 143) + vtDirfAux(13, 143)
                oDrfDet.RTPA14 = vtDirfGlo(14, 143) + vtDirfAux(14, 143)
            Case 6
                oDrfDet.RTPA01 = vtDirfGlo(1, 146) + vtDirfAux(1, 146)
                oDrfDet.RTPA02 = vtDirfGlo(2, 146) + vtDirfAux(2, 146)
                oDrfDet.RTPA03 = vtDirfGlo(3, 146) + vtDirfAux(3, 146)
                oDrfDet.RTPA04 = vtDirfGlo(4, 146) + vtDirfAux(4, 146)
                oDrfDet.RTPA05 = vtDirfGlo(5, 146) + vtDirfAux(5, 146)
                oDrfDet.RTPA06 = vtDirfGlo(6, 146) + vtDirfAux(6, 146)
                oDrfDet.RTPA07 = vtDirfGlo(7, 146) + vtDirfAux(7, 146)
                oDrfDet.RTPA08 = vtDirfGlo(8, 146) + vtDirfAux(8, 146)
                oDrfDet.RTPA09 = vtDirfGlo(9, 146) + vtDirfAux(9, 146)
                oDrfDet.RTPA10 = vtDirfGlo(10, 146) + vtDirfAux(10, 146)
                oDrfDet.RTPA11 = vtDirfGlo(11, 146) + vtDirfAux(11, 146)
                oDrfDet.RTPA12 = vtDirfGlo(12, 146) + vtDirfAux(12, 146)
                oDrfDet.RTPA13 = vtDirfGlo(13, 146) + vtDirfAux(13, 146)
                oDrfDet.RTPA14 = vtDirfGlo(14, 146) + vtDirfAux(14, 146)
            Case 7
                oDrfDet.RTPA01 = vtDirfGlo(1, 149) + vtDirfAux(1, 149)
                oDrfDet.RTPA02 = vtDirfGlo(2, 149) + vtDirfAux(2, 149)
                oDrfDet.RTPA03 = vtDirfGlo(3, 149) + vtDirfAux(3, 149)
                oDrfDet.RTPA04 = vtDirfGlo(4, 149) + vtDirfAux(4, 149)
                oDrfDet.RTPA05 = vtDirfGlo(5, 149) + vtDirfAux(5, 149)
                oDrfDet.RTPA06 = vtDirfGlo(6, 149) + vtDirfAux(6, 149)
                oDrfDet.RTPA07 = vtDirfGlo(7, 149) + vtDirfAux(7, 149)
                oDrfDet.RTPA08 = vtDirfGlo(8, 149) + vtDirfAux(8, 149)
                oDrfDet.RTPA09 = vtDirfGlo(9, 149) + vtDirfAux(9, 149)
                oDrfDet.RTPA10 = vtDirfGlo(10, 149) + vtDirfAux(10, 149)
                oDrfDet.RTPA11 = vtDirfGlo(11, 149) + vtDirfAux(11, 149)
                oDrfDet.RTPA12 = vtDirfGlo(12, 149) + vtDirfAux(12, 149)
                oDrfDet.RTPA13 = vtDirfGlo(13, 149) + vtDirfAux(13, 149)
                oDrfDet.RTPA14 = vtDirfGlo(14, 149) + vtDirfAux(14, 149)
            Case 8
                oDrfDet.RTPA01 = vtDirfGlo(1, 152) + vtDirfAux(1, 152)
                oDrfDet.RTPA02 = vtDirfGlo(2, 152) + vtDirfAux(2, 152)
                oDrfDet.RTPA03 = vtDirfGlo(3, 152) + vtDirfAux(3, 152)
                oDrfDet.RTPA04 = vtDirfGlo(4, 152) + vtDirfAux(4, 152)
                oDrfDet.RTPA05 = vtDirfGlo(5, 152) + vtDirfAux(5, 152)
                oDrfDet.RTPA06 = vtDirfGlo(6, 152) + vtDirfAux(6, 152)
                oDrfDet.RTPA07 = vtDirfGlo(7, 152) + vtDirfAux(7, 152)
                oDrfDet.RTPA08 = vtDirfGlo(8, 152) + vtDirfAux(8, 152)
                oDrfDet.RTPA09 = vtDirfGlo(9, 152) + vtDirfAux(9, 152)
                oDrfDet.RTPA10 = vtDirfGlo(10, 152) + vtDirfAux(10, 152)
                oDrfDet.RTPA11 = vtDirfGlo(11, 152) + vtDirfAux(11, 152)
                oDrfDet.RTPA12 = vtDirfGlo(12, 152) + vtDirfAux(12, 152)
                oDrfDet.RTPA13 = vtDirfGlo(13, 152) + vtDirfAux(13, 152)
                oDrfDet.RTPA14 = vtDirfGlo(14, 152) + vtDirfAux(14, 152)
            Case 9
                oDrfDet.RTPA01 = vtDirfGlo(1, 155) + vtDirfAux(1, 155)
                oDrfDet.RTPA02 = vtDirfGlo(2, 155) + vtDirfAux(2, 155)
                oDrfDet.RTPA03 = vtDirfGlo(3, 155) + vtDirfAux(3, 155)
                oDrfDet.RTPA04 = vtDirfGlo(4, 155) + vtDirfAux(4, 155)
                oDrfDet.RTPA05 = vtDirfGlo(5, 155) + vtDirfAux(5, 155)
                oDrfDet.RTPA06 = vtDirfGlo(6, 155) + vtDirfAux(6, 155)
                oDrfDet.RTPA07 = vtDirfGlo(7, 155) + vtDirfAux(7, 155)
                oDrfDet.RTPA08 = vtDirfGlo(8, 155) + vtDirfAux(8, 155)
                oDrfDet.RTPA09 = vtDirfGlo(9, 155) + vtDirfAux(9, 155)
                oDrfDet.RTPA10 = vtDirfGlo(10, 155) + vtDirfAux(10, 155)
                oDrfDet.RTPA11 = vtDirfGlo(11, 155) + vtDirfAux(11, 155)
                oDrfDet.RTPA12 = vtDirfGlo(12, 155) + vtDirfAux(12, 155)
                oDrfDet.RTPA13 = vtDirfGlo(13, 155) + vtDirfAux(13, 155)
                oDrfDet.RTPA14 = vtDirfGlo(14, 155) + vtDirfAux(14, 155)
            ' Subgroup 10 is the last one handled and reads column 158. There is no Case Else.
            Case 10
                oDrfDet.RTPA01 = vtDirfGlo(1, 158) + vtDirfAux(1, 158)
                oDrfDet.RTPA02 = vtDirfGlo(2, 158) + vtDirfAux(2, 158)
                oDrfDet.RTPA03 = vtDirfGlo(3, 158) + vtDirfAux(3, 158)
                oDrfDet.RTPA04 = vtDirfGlo(4, 158) + vtDirfAux(4, 158)
                oDrfDet.RTPA05 = vtDirfGlo(5, 158) + vtDirfAux(5, 158)
                oDrfDet.RTPA06 = vtDirfGlo(6, 158) + vtDirfAux(6, 158)
                oDrfDet.RTPA07 = vtDirfGlo(7, 158) + vtDirfAux(7, 158)
                oDrfDet.RTPA08 = vtDirfGlo(8, 158) + vtDirfAux(8, 158)
                oDrfDet.RTPA09 = vtDirfGlo(9, 158) + vtDirfAux(9, 158)
                oDrfDet.RTPA10 = vtDirfGlo(10, 158) + vtDirfAux(10, 158)
                oDrfDet.RTPA11 = vtDirfGlo(11, 158) + vtDirfAux(11, 158)
                oDrfDet.RTPA12 = vtDirfGlo(12, 158) + vtDirfAux(12, 158)
                oDrfDet.RTPA13 = vtDirfGlo(13, 158) + vtDirfAux(13, 158)
                oDrfDet.RTPA14 = vtDirfGlo(14, 158) + vtDirfAux(14, 158)
        End Select
    End Sub
    ' Grava Registro01(ID + DECPF) por Nova estrutura (2004)
    Private Function fGeraReg1() As Short
        ' Every runtime error goes to eGeraReg1. On the normal path the Short result is never set,
        ' so success returns 0.
        On Error GoTo eGeraReg1
        ' Grava cabecalho
        RegDirf01.Dir01Cgc = filialCGCCompleto
        RegDirf01.Dir01AnoRet = GetTextBoxValue(txeAnoRef)
        ' If neither of the first two options is set, the S/N flag comes from vtSitEst, indexed by
        ' the current branch number and converted to text.
        If opSitEst(0).Value Then
            RegDirf01.Dir01SEI = "N"
        ElseIf opSitEst(1).Value Then
            RegDirf01.Dir01SEI = "S"
        Else
            RegDirf01.Dir01SEI = CStr(vtSitEst(oDrf.NroFilial))
        End If
        If opSitDecl(0).Value Then
            RegDirf01.Dir01Decl = "1"
        Else
            RegDirf01.Dir01Decl = "2"
        End If
        ' In company mode (opTpProc(0)) the type comes from sTpEmpresa, otherwise from tipoFilial.
        ' A trimmed "1" gives TpDecl "2" and anything else gives "1". TpDecl later chooses between
        ' the DECPF and DECPJ layouts.
        If opTpProc(0).Value Then
            If VB.Trim(sTpEmpresa) = "1" Then
                RegDirf01.Dir01TpDecl = "2"
            Else
                RegDirf01.Dir01TpDecl = "1"
            End If
        Else
            If VB.Trim(tipoFilial) = "1" Then
                RegDirf01.Dir01TpDecl = "2"
            Else
                RegDirf01.Dir01TpDecl = "1"
            End If
        End If
        ' Options 0 to 4 and 8 map to the same digit. If none of these is selected,
        ' Dir01IdOrgaoFederal is not assigned and keeps its earlier value in the shared structure,
        ' which then goes into DECPJ.
        If opNatDecl(0).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "0"
        ElseIf opNatDecl(1).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "1"
        ElseIf opNatDecl(2).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "2"
        ElseIf opNatDecl(3).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "3"
        ElseIf opNatDecl(4).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "4"
        ElseIf opNatDecl(8).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "8"
        End If
        ' The second year is the entered year plus one, formatted with mask 0000. For example,
        ' "2015" gives "2016". Text that Val cannot read counts as 0.
        RegDirf01.Dir01AnoRef = Format6(CStr(Val(GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)
        ' This field is filled but never read below. The DECPF and DECPJ lines check the checkbox
        ' directly.
        If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            RegDirf01.Dir01IdSocioOst = "0"
        Else
            RegDirf01.Dir01IdSocioOst = "1"
        End If
        ' The name is capped at 60 characters. In company mode it is the logged-in company's name,
        ' otherwise the branch name.
        If opTpProc(0).Value Then
            RegDirf01.Dir01NomEmp = VB.Left(CR77LibLogin.HSIS.NomeEmpresa, 60)
        Else
            RegDirf01.Dir01NomEmp = VB.Left(nomeFilial, 60)
        End If
        ' In branch mode only a tipoFilial exactly equal to "1" supplies cpfRespCNPJ with the
        ' 11-digit mask. Any other value gets 11 spaces, which keeps the field width.
        If opTpProc(0).Value Then
            RegDirf01.Dir01CpfRespEst = GetTextBoxValue(txeCpfRespEst)
        Else
            If tipoFilial = "1" Then
                RegDirf01.Dir01CpfRespEst = Format6(cpfRespCNPJ, "00000000000", 0, 0)
            Else
                RegDirf01.Dir01CpfRespEst = Space(11)
            End If
        End If
        ' The situation options set the event date and type together. Option 0 blanks both, 1 sets
        ' a date with a blank type, and 2 and 3 set type "1" and "2". If no option is set, both
        ' keep their earlier values.
        If opSitDecl(0).Value Then
            RegDirf01.Dir01DataEvento = Space(8)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(1).Value Then
            RegDirf01.Dir01DataEvento = GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(2).Value Then
            RegDirf01.Dir01DataEvento = GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "1"
        ElseIf opSitDecl(3).Value Then
            RegDirf01.Dir01DataEvento = GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "2"
        End If
        ' Widths for the responsible person: name 60, area code 2, phone 9, extension 6, fax 9,
        ' e-mail 50. The receipt number is not truncated.
        RegDirf01.Dir01NroRecibo = txNroRecibo.Text
        RegDirf01.Dir01CpfResp = GetTextBoxValue(txeCPF)
        RegDirf01.Dir01NomeResp = VB.Left(txNomeResp.Text, 60)
        RegDirf01.Dir01DDDResp = VB.Left(dddTelefResp, 2)
        RegDirf01.Dir01TelefoneResp = VB.Left(nroTelefResp, 9)
        RegDirf01.Dir01RamalResp = VB.Left(txRamalResp.Text, 6)
        RegDirf01.Dir01FaxResp = VB.Left(nrofaxResp, 9)
        RegDirf01.Dir01E_mailResp = VB.Left(txEmailResp.Text, 50)
        ' The header line holds the reference year, the base year, the S/N flag, the trimmed
        ' receipt number and a fixed literal code, and ends with a pipe. For example, base year
        ' 2015, flag N and an empty receipt give Dirf|2016|2015|N|| followed by the code and |.
        RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
        RegDirf01Tx = RegDirf01Tx & "|" & VB.Trim(RegDirf01.Dir01NroRecibo) & "|P49VS72|"
        ' Each write is checked as soon as it is made. A -1 from fGravaDirf stops the function at
        ' once, so later lines are never written and earlier ones stay written.
        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraReg1 = -1 : Exit Function
        End If
        ' Only the extension, fax and e-mail are trimmed here. The CPF, name, area code and phone
        ' go out as stored.
        RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & VB.Trim(RegDirf01.Dir01RamalResp)
        RegDirf01Tx = RegDirf01Tx & "|" & VB.Trim(RegDirf01.Dir01FaxResp) & "|" & VB.Trim(RegDirf01.Dir01E_mailResp) & "|"
        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraReg1 = -1 : Exit Function
        End If
        ' TpDecl is always "1" or "2" by this point, so exactly one of the two layouts is built.
        If RegDirf01.Dir01TpDecl = "1" Then
            ' DECPF field order after CGC and name: a fixed N, then S/N flags for the notary,
            ' health-plan and socio checkboxes, an event flag, another fixed N, the event date and
            ' the event type.
            RegDirf01Tx = "DECPF|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|N"
            If chkIdTitServNotasRegistros.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If chkIdPlanoPrivAssistSaude.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            ' The event flag is S only when an event type was set, which means situation option 2
            ' or 3.
            If VB.Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            RegDirf01Tx = RegDirf01Tx & "|N"
            ' The date is rebuilt as yyyymmdd from the formatted text and overwrites the value set
            ' earlier, whatever the situation option. For example, 5 March 2016 becomes 20160305.
            ' If the text is not a valid date, the field stays empty.
            If IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = CStr(VB.Year(CDate(txeDataEvento.FormattedText))) & Format6(VB.Month(CDate(txeDataEvento.FormattedText)), "0#", 0, 0) & Format6(VB.Day(CDate(txeDataEvento.FormattedText)), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
            ' A blank event type still produces an empty field, so the field count is the same
            ' either way.
            If VB.Trim(RegDirf01.Dir01TipoEvento) = "" Then
                RegDirf01Tx = RegDirf01Tx & "|"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
            End If
        Else
            ' DECPJ order after CGC and name: the federal-body digit, the responsible CPF, the
            ' socio flag, three fixed N fields, then the health-plan, special-payments and event
            ' flags, and the date. Unlike DECPF, it has no event-type field.
            RegDirf01Tx = "DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst
            If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            RegDirf01Tx = RegDirf01Tx & "|N"
            RegDirf01Tx = RegDirf01Tx & "|N"
            RegDirf01Tx = RegDirf01Tx & "|N"
            If chkIdPlanoPrivAssistSaude.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If chkIdPagtosRefOlimpiada.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If VB.Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            ' The date is built the same way as in DECPF. It is written whenever the text parses,
            ' even when the event flag is N.
            If IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = CStr(VB.Year(CDate(txeDataEvento.FormattedText))) & Format6(VB.Month(CDate(txeDataEvento.FormattedText)), "0#", 0, 0) & Format6(VB.Day(CDate(txeDataEvento.FormattedText)), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
        End If
        ' Both layouts get their closing pipe here, just before the third and last write.
        RegDirf01Tx = RegDirf01Tx & "|"
        If fGravaDirf(RegDirf01Tx) = -1 Then
            fGeraReg1 = -1 : Exit Function
        End If
        ' Success leaves the result at its default of 0.
        Exit Function
eGeraReg1:
        ' CR_TrataErros gets the error and the branch CGC and returns a choice. A retry result
        ' re-runs the failing statement. A result of 5 skips to the next statement, and the record
        ' build goes on with whatever the failed step left. Any other result falls through and
        ' returns -1.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
            Case CInt(vbRetry)
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg1 = -1
    End Function
#End Region
End Class
