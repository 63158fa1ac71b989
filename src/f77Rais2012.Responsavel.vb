' Builds the header record (type 0) of a fixed-width export and opens the pick lists the form uses
' for race/colour, states and rubric groups. fGeraReg0 raises the shared counters vrRegDisq and
' vrNrSeq. It fills each Reg0 field from the current dsetrai row and the form's controls, then
' joins the fields into Reg0Tx. Writing is handed to fGravaRAIS(0). The function returns -1 on any
' failure, and on success sets UltTipo to 0.
Option Strict Off
Option Explicit On

Imports VB = VBLibrary.VB6Methods
Imports VBLibrary.VB6Methods
Imports ADODB

Partial Friend Class f77Rais2012
    Inherits VBLibrary.VB6Form

    Private Sub cmdPLst_Click(ByRef Index As Short)
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        With PL1
            .DBClasse = CR77LibLogin.HSIS.BDClasse
            .DBConexao = CR77LibLogin.HSIS.BDConexao
            .Tipo = CRPLst80.crEnumTipoPickList.crPLPadrao
            .Indice = Index

            ' Index picks the list. Cases 0 and 1 switch to a local list named in Sql, and case 4
            ' queries GRUPO for the current company. Other indices set no title or query here
            ' before Ativa is called.
            Select Case Index
                Case 0 'Raca/Cor
                    .Tipo = CRPLst80.crEnumTipoPickList.crPLLocal
                    .Titulo = "Raça/Cor"
                    .Sql = "RACACOR"

                Case 1 'Estado
                    .Tipo = CRPLst80.crEnumTipoPickList.crPLLocal
                    .Titulo = "Estados"
                    .Sql = "ESTADO"

                Case 4 'Grupo de EST
                    .Tipo = CRPLst80.crEnumTipoPickList.crPLPadrao
                    .Titulo = "Grupos de Rubricas"
                    .Campo1 = "grpCodGrupo"
                    .Campo2 = "grpDenominacao"
                    ' Single quotes in the company code are doubled so it stays inside the SQL
                    ' literal, e.g. O'X becomes O''X.
                    .Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
                    .SqlOrdCod = "ORDER BY grpCodGrupo ASC"
            End Select

            ' Ativa runs only after every property above is set, so the list opens with this
            ' configuration.
            .Ativa()
        End With
    End Sub


    ''' <summary>
    ''' Returns -1 when writing or error handling fails. Success never assigns the result, so it
    ''' returns 0.
    ''' </summary>
    Private Function fGeraReg0() As Short
        On Error GoTo Erro_Geracao
        'REGISTRO 0
        vrRegDisq += 1
        vrNrSeq += 1

        Reg0.Rais00NumSeq.Value = VB.Format6(vrNrSeq, "000000")
        ' With opTpProc(0) chosen, empTipoEmpresa "1" selects the full CGC and any other value
        ' selects the CEI. Otherwise the CGC is used when it is non-null and non-blank, falling
        ' back to the CEI.
        If opTpProc(0).Value = True Then
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg0.Rais00Cgc.Value = VB.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
            Else
                Reg0.Rais00Cgc.Value = VB.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
            End If
        Else
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                Reg0.Rais00Cgc.Value = VB.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
            Else
                Reg0.Rais00Cgc.Value = VB.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
            End If
        End If

        Reg0.Rais00Prefixo.Value = "00"
        Reg0.Rais00Tipo.Value = "0"
        Reg0.Rais00IndResp.Value = "1"

        ' Inscription type is 1, 3 or 4 depending on the selected option. The number is
        ' left-padded with zeros and cut to its rightmost 14 characters, e.g. "123" becomes eleven
        ' zeros followed by 123.
        If opTpPess(0).Value Then
            Reg0.Rais00TpInscrResp.Value = "1"
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), 14)
        ElseIf opTpPess(1).Value Then
            Reg0.Rais00TpInscrResp.Value = "3"
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI), 14)
        Else
            Reg0.Rais00TpInscrResp.Value = "4"
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF), 14)
        End If

        Reg0.Rais00NomeResp.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)

        Reg0.Rais00EndResp.Value = oLib.CR_fEliminaAcentos(txEndRua.Text, True)
        Reg0.Rais00EndNroResp.Value = Strings.Right("000000" & txEndNumero.Text, 6)
        Reg0.Rais00EndComplResp.Value = oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
        Reg0.Rais00BaiResp.Value = oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
        Reg0.Rais00CepResp.Value = Strings.Right("00000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeEndCep), 8)

        Reg0.Rais00CdMunResp.Value = Strings.Right("0000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCodMunIBGE), 7)
        Reg0.Rais00NmMun.Value = oLib.CR_fEliminaAcentos(txEndCidade.Text, True)
        Reg0.Rais00UFResp.Value = txEndEstado.Text
        ' A longer DDD keeps only its last two characters, e.g. "011" gives "11". Shorter values
        ' pass through unpadded.
        If Len6(DDDTelefone) > 2 Then
            Reg0.Rais00DDDTelFax.Value = Strings.Right(DDDTelefone, 2)
        Else
            Reg0.Rais00DDDTelFax.Value = DDDTelefone
        End If
        Reg0.Rais00NroTelFax.Value = Strings.Right("000000000" & NroTelefone, 9)

        ' opRaisRetif(0) marks the file as not a rectification: flag "2" with zero-filled date and
        ' CREA. Otherwise the flag is "1" and the date is written as DDMMYYYY. Unparsable date
        ' text raises an error that goes to Erro_Geracao.
        If opRaisRetif(0).Value = True Then
            Reg0.Rais00Retifica.Value = "2"
            Reg0.Rais00DtRetif.Value = VB.String6(8, "0")
            Reg0.Rais00CreaRetif.Value = VB.String6(12, "0")
        Else
            Reg0.Rais00Retifica.Value = "1"
            Reg0.Rais00DtRetif.Value = VB.Format6(Day(CType(txeDtRetif.Text, Date)), "00") & VB.Format6(Month(CType(txeDtRetif.Text, Date)), "00") & VB.Format6(Year(CType(txeDtRetif.Text, Date)), "0000")
            Reg0.Rais00CreaRetif.Value = Strings.Right("000000000000" & txCreaRetif.Text, 12)
        End If

        ' Uses the same DDMMYYYY layout as the rectification date, built from day, month and year
        ' separately.
        Reg0.Rais00DtGeracao.Value = VB.Format6(Day(CType(txeDtGeracao.Text, Date)), "00") & VB.Format6(Month(CType(txeDtGeracao.Text, Date)), "00") & VB.Format6(Year(CType(txeDtGeracao.Text, Date)), "0000")
        Reg0.Rais00EmailResp.Value = txEmailResp.Text
        Reg0.Rais00Responsavel.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        Reg0.Rais00Fill01.Value = Space(24)

        Reg0.Rais00CpfRespEntrega.Value = Strings.Right("00000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), 11)
        Reg0.Rais00DtNascResp.Value = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeDtNascResp))
        Reg0.Rais00Fill02.Value = Space(159)

        Reg0.Rais00UltPos.Value = "1"

        ' The concatenation order, not the assignment order, fixes the layout. TpInscrResp follows
        ' InscrResp, and CreaRetif follows CpfRespEntrega. Text fields are joined exactly as
        ' assigned.
        Reg0Tx = Reg0.Rais00NumSeq.Value & Reg0.Rais00Cgc.Value & Reg0.Rais00Prefixo.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Tipo.Value & Reg0.Rais00IndResp.Value & Reg0.Rais00InscrResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00TpInscrResp.Value & Reg0.Rais00NomeResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00EndResp.Value & Reg0.Rais00EndNroResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00EndComplResp.Value & Reg0.Rais00BaiResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00CepResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00CdMunResp.Value & Reg0.Rais00NmMun.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00UFResp.Value & Reg0.Rais00DDDTelFax.Value & Reg0.Rais00NroTelFax.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Retifica.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00DtRetif.Value & Reg0.Rais00DtGeracao.Value & Reg0.Rais00EmailResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Responsavel.Value & Reg0.Rais00Fill01.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00CpfRespEntrega.Value & Reg0.Rais00CreaRetif.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00DtNascResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Fill02.Value & Reg0.Rais00UltPos.Value

        ' A -1 from fGravaRAIS is passed straight to the caller, and UltTipo is left unchanged.
        RsFun = fGravaRAIS(0)

        If RsFun = -1 Then
            fGeraReg0 = -1
            Exit Function
        End If

        ' UltTipo records that the last record written was type 0.
        UltTipo = 0
        Exit Function
Erro_Geracao:
        ' The handler's answer decides the outcome: 4 retries the failing statement and 5 skips
        ' it. Any other answer ends the function with -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-0")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGeraReg0 = -1
    End Function

End Class
