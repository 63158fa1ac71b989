' Builds the fixed-width header record (type 0) of a RAIS export and sets up lookup pick lists for
' the form. cmdPLst_Click configures the shared pick-list control PL1 for the lookup chosen by the
' button index and then activates it. fGeraReg0 advances the shared counters vrRegDisq and vrNrSeq
' and fills the Reg0 fields from the current dsetrai row and the form's controls. It then joins
' those fields into Reg0Tx in a fixed order and passes the record to fGravaRAIS(0). It returns 0
' on success and -1 on failure, and sets UltTipo to 0 only after a successful write.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = VBLibrary.VB6Methods
Imports VBLibrary
Imports VBLibrary.VB6Bridge
Imports ADODB
Imports System.Management
Imports CRLib80.CRBiblioteca

Partial Class f77Rais2015AvPrj
    Inherits VB6Form

    Private Sub cmdPLst_Click(ByRef Index As Short)
        ' The hourglass cursor is set here but not restored in this method.
        MousePointer = VBRUN.MousePointerConstants.vbHourglass
        PL1.DBClasse = HSIS.BDClasse
        PL1.DBConexao = HSIS.BDConexao
        ' SQL is the default type; cases 0 and 1 switch it to a plain table lookup.
        PL1.Tipo = CRPLst80.crEnumTipoPickList.crTpPLSql
        PL1.Indice = Index
        Select Case Index
            Case 0
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crTpPLTabela
                PL1.Titulo = "Raça/Cor"
                PL1.Sql = "RACACOR"
            Case 1
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crTpPLTabela
                PL1.Titulo = "Estados"
                PL1.Sql = "ESTADO"
            Case 4
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crTpPLSql
                PL1.Titulo = "Grupos de Rubricas"
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                ' Single quotes in the company code are doubled so it stays inside the SQL
                ' literal, so O'B becomes O''B.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
        End Select
        PL1.Ativa()
    End Sub

    Private Function fGeraReg0() As Short

        On Error GoTo Trata_Erro

        ' Both counters are incremented before anything can fail, so an error later in the method
        ' leaves them already advanced.
        vrRegDisq += 1
        vrNrSeq += 1

        ' The sequence number is zero-padded to six digits, so a counter of 1 gives "000001".
        Reg0.Rais00NumSeq.Value = Format6(vrNrSeq, "000000", 0, 0)

        ' With opTpProc(0) set, the employer type decides between CGC ("1") and CEI. Otherwise CGC
        ' is used when it is non-null and non-blank, and CEI is the fallback.
        If opTpProc(0).Value = True Then
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        Else
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
                If VB.Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                    Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                Else
                    Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                End If
            Else
                Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        End If

        Reg0.Rais00Prefixo.Value = "00"
        Reg0.Rais00Tipo.Value = "0"
        Reg0.Rais00IndResp.Value = "1"

        If opTpPess(0).Value = True Then 'PESSOA JURÍDICA
            Reg0.Rais00TpInscrResp.Value = "1"
            ' Prepending 14 zeros and keeping the rightmost 14 pads short values and cuts long
            ' ones from the left, so "123" gives "00000000000123".
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & GetTextBoxValue(txeCGC), 14)
        ElseIf opTpPess(1).Value = True Then 'CONSTRUTORA (PESSOA JURÍDICA)
            Reg0.Rais00TpInscrResp.Value = "3"
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & GetTextBoxValue(txeCEI), 14)
        Else 'PESSOA FÍSICA
            Reg0.Rais00TpInscrResp.Value = "4"
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & GetTextBoxValue(txeCPF), 14)
        End If

        Reg0.Rais00NomeResp.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        Reg0.Rais00EndResp.Value = oLib.CR_fEliminaAcentos(txEndRua.Text, True)
        Reg0.Rais00EndNroResp.Value = VB.Right("000000" & txEndNumero.Text, 6)
        Reg0.Rais00EndComplResp.Value = oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
        Reg0.Rais00BaiResp.Value = oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
        Reg0.Rais00CepResp.Value = VB.Right("00000000" & GetTextBoxValue(txeEndCep), 8)
        Reg0.Rais00CdMunResp.Value = VB.Right("0000000" & GetTextBoxValue(txeCodMunIBGE), 7)
        Reg0.Rais00NmMun.Value = oLib.CR_fEliminaAcentos(txEndCidade.Text, True) 'CidadeEmp
        Reg0.Rais00UFResp.Value = txEndEstado.Text 'UFEmp
        ' A DDD longer than two characters keeps its last two, so "011" gives "11". Shorter values
        ' pass through unpadded.
        If VB6.Len6(DDDTelefone) > 2 Then
            Reg0.Rais00DDDTelFax.Value = VB.Right(DDDTelefone, 2)
        Else
            Reg0.Rais00DDDTelFax.Value = DDDTelefone
        End If
        Reg0.Rais00NroTelFax.Value = VB.Right("000000000" & NroTelefone, 9)

        ' Option 0 writes "2" with a zeroed date and a zeroed 12-character field. Any other choice
        ' writes "1" and takes the date and the number from the form.
        If opRaisRetif(0).Value = True Then
            Reg0.Rais00Retifica.Value = "2"
            Reg0.Rais00DtRetif.Value = VB6.String6(8, "0")
            Reg0.Rais00CreaRetif.Value = VB6.String6(12, "0")
        Else
            Reg0.Rais00Retifica.Value = "1"
            Reg0.Rais00DtRetif.Value = Format6(Day(txeDtRetif.Text), "00", 0, 0) _
                                       & Format6(Month(txeDtRetif.Text), "00", 0, 0) _
                                       & Format6(Year(txeDtRetif.Text), "0000", 0, 0)
            Reg0.Rais00CreaRetif.Value = VB.Right("000000000000" & txCreaRetif.Text, 12)
        End If

        ' The date is written as DDMMYYYY, so day 5 of month 3 gives "05", then "03", then the
        ' four-digit year.
        Reg0.Rais00DtGeracao.Value = Format6(Day(txeDtGeracao.Text), "00", 0, 0) _
                                   & Format6(Month(txeDtGeracao.Text), "00", 0, 0) _
                                   & Format6(Year(txeDtGeracao.Text), "0000", 0, 0)

        Reg0.Rais00EmailResp.Value = txEmailResp.Text
        Reg0.Rais00Responsavel.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        ' The 24 and 159 spaces are fixed-width filler between fields.
        Reg0.Rais00Fill01.Value = Space(24)
        Reg0.Rais00CpfRespEntrega.Value = VB.Right("00000000000" & GetTextBoxValue(txeCpfRespEntrega), 11)
        Reg0.Rais00DtNascResp.Value = GetTextBoxValue(txeDtNascResp)
        Reg0.Rais00Fill02.Value = Space(159)
        Reg0.Rais00UltPos.Value = "1"

        ' This order, not the assignment order above, sets the record layout. InscrResp comes
        ' before TpInscrResp, and CreaRetif follows CpfRespEntrega, so reordering these lines
        ' shifts every later field.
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


        ' A -1 from the writer is passed straight back to the caller.
        RsFun = fGravaRAIS(0)

        If RsFun = -1 Then
            fGeraReg0 = -1
            Exit Function
        End If

        UltTipo = 0

        fGeraReg0 = 0
        Exit Function

Trata_Erro:

        ' The shared error handler returns 4 to retry the failing statement and 5 to skip it. Any
        ' other result makes the function return -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-0")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg0 = -1

    End Function

End Class
