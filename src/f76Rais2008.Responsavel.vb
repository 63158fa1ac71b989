' Handles the RAIS responsible-party screen: it closes the form, opens a shared pick list for
' race/color or states, and builds the type-0 record. fGeraReg0 advances the counters vrRegDisq
' and vrNrSeq, which are shared with other code. It then fills every Reg0 field from the dsetrai
' fields and this form's controls and concatenates them in a fixed order into Reg0Tx. It writes
' Reg0Tx through fGravaRAIS(0) and sets UltTipo only when that write succeeds. It returns 0 on
' success and -1 on any failure.
Imports VBLibrary

Partial Friend Class f76Rais2008
    Inherits VBLibrary.VB6Form



    '-------------------------------------------------------------------------------------------------------------------------------
    Private Sub cmdOK_Click()
        VB6Methods.Unload6(Me)
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------------
    '   Monta Picklist
    '-------------------------------------------------------------------------------------------------------------------------------
    Private Sub cmdPLst_Click(ByRef Index As Short)
        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' The pick list gets the login session's database class and connection before it is
        ' activated, so it queries the same database as the rest of the program.
        PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        PL1.DBConexao = CR77LibLogin.HSIS.BDConexao

        ' Tipo defaults to 0 and Indice keeps the button index; an index other than 0 or 1
        ' activates with Tipo 0 and whatever Titulo and Sql PL1 already held.
        PL1.Tipo = 0
        PL1.Indice = Index

        Select Case Index
            Case 0
                PL1.Tipo = 1
                PL1.Titulo = "Raça/Cor"
                PL1.Sql = "RACACOR"
            Case 1
                PL1.Tipo = 1
                PL1.Titulo = "Estados"
                PL1.Sql = "ESTADO"
        End Select
        ' Ativa runs only after every property above is set.
        PL1.Ativa()
    End Sub

    '---------------------------------------------------------
    '   Gera o registro tipo 0 (responsável) da RAIS
    '---------------------------------------------------------
    Private Function fGeraReg0() As Short
        ' Any runtime error goes to TrataErro, where the shared error handler chooses to retry,
        ' skip or fail.
        On Error GoTo TrataErro

        ' Inicialização
        vrRegDisq = vrRegDisq + 1
        ' The incremented value is formatted below as a six-digit, zero-padded sequence number,
        ' e.g. 42 becomes "000042".
        vrNrSeq = vrNrSeq + 1

        Reg0.Rais00NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)

        ' Alimenta CGC ou CEI Empresarial:
        If opTpProc(0).Value Then
            ' With the first processing option, empTipoEmpresa "1" takes the CGC and any other
            ' value takes the CEI; both are zero-padded to 14 digits.
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        Else
            ' The null check comes before Trim because converting DBNull to a string would raise
            ' an error; a null or blank CGC falls back to the CEI.
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
                If Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                    Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                Else
                    Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                End If
            Else
                Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        End If
        ' Prefixo
        Reg0.Rais00Prefixo.Value = "00"
        'Tipo
        Reg0.Rais00Tipo.Value = "0"
        ' Preenche o CGC/CEI do responsável para entrega
        Reg0.Rais00IndResp.Value = "1"
        ' Tipo de Pessoa
        If opTpPess(0).Value Then
            Reg0.Rais00TpInscrResp.Value = "1"
            ' Zeros are prepended and the rightmost 14 characters kept, e.g. "1234" gives
            ' "00000000001234"; longer input keeps only its last 14 characters.
            Reg0.Rais00InscrResp.Value = Microsoft.VisualBasic.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), 14)
        ElseIf opTpPess(1).Value Then
            Reg0.Rais00TpInscrResp.Value = "3"
            Reg0.Rais00InscrResp.Value = Microsoft.VisualBasic.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI), 14)
        Else
            Reg0.Rais00TpInscrResp.Value = "4"
            Reg0.Rais00InscrResp.Value = Microsoft.VisualBasic.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF), 14)
        End If
        ' Accents are removed from the free-text fields before they go into the record.
        Reg0.Rais00NomeResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        Reg0.Rais00EndResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndRua.Text, True)
        Reg0.Rais00EndNroResp.Value = Microsoft.VisualBasic.Right("000000" & txEndNumero.Text, 6)
        Reg0.Rais00EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
        Reg0.Rais00BaiResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
        ' The CEP is padded to 8 digits and the municipality code to 7 in the same right-aligned
        ' way.
        Reg0.Rais00CepResp.Value = Microsoft.VisualBasic.Right("00000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeEndCep), 8)
        Reg0.Rais00CdMunResp.Value = Microsoft.VisualBasic.Right("0000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCodMunIBGE), 7)
        Reg0.Rais00NmMun.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndCidade.Text, True)
        Reg0.Rais00UFResp.Value = txEndEstado.Text
        ' A longer area code keeps its last two characters, e.g. "011" gives "11"; a shorter one
        ' is passed unchanged and is not padded.
        If VB6Methods.Len6(DDDTelefone) > 2 Then
            Reg0.Rais00DDDTelFax.Value = Microsoft.VisualBasic.Right(DDDTelefone, 2)
        Else
            Reg0.Rais00DDDTelFax.Value = DDDTelefone
        End If
        Reg0.Rais00NroTelFax.Value = NroTelefone
        ' Retificação
        If opRaisRetif(0).Value Then
            ' With the first rectification option the indicator is "2", and the rectification date
            ' and CREA are zero-filled to 8 and 12 characters.
            Reg0.Rais00Retifica.Value = "2"
            Reg0.Rais00DtRetif.Value = VB6Methods.String6(8, "0")
            Reg0.Rais00CreaRetif.Value = VB6Methods.String6(12, "0")
        Else
            Reg0.Rais00Retifica.Value = "1"
            ' The date is rebuilt as DDMMYYYY, e.g. 5 March 2009 gives "05032009"; CDate fails on
            ' text that is not a date, which sends control to TrataErro.
            Reg0.Rais00DtRetif.Value = VB6Methods.Format6(Day(CDate(txeDtRetif.Text)), "00", 0, 0) _
                                       & VB6Methods.Format6(Month(CDate(txeDtRetif.Text)), "00", 0, 0) _
                                       & VB6Methods.Format6(Year(CDate(txeDtRetif.Text)), "0000", 0, 0)
            Reg0.Rais00CreaRetif.Value = Microsoft.VisualBasic.Right("000000000000" & txCreaRetif.Text, 12)
        End If
        ' The generation date uses the same DDMMYYYY layout.
        Reg0.Rais00DtGeracao.Value = VB6Methods.Format6(Day(CDate(txeDtGeracao.Text)), "00", 0, 0) _
                                   & VB6Methods.Format6(Month(CDate(txeDtGeracao.Text)), "00", 0, 0) _
                                   & VB6Methods.Format6(Year(CDate(txeDtGeracao.Text)), "0000", 0, 0)
        Reg0.Rais00EmailResp.Value = txEmailResp.Text
        Reg0.Rais00Responsavel.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        ' The two fills of 20 and 166 spaces and the fixed "0550" marker pad the record's layout
        ' around the remaining fields.
        Reg0.Rais00Fill01.Value = Space(20)
        Reg0.Rais00TamReg.Value = "0550"
        Reg0.Rais00CpfRespEntrega.Value = Microsoft.VisualBasic.Right("00000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), 11)
        Reg0.Rais00Fill02.Value = Space(166)
        Reg0.Rais00UltPos.Value = "1"

        ' Monta Registro
        Reg0Tx = _
        Reg0.Rais00NumSeq.Value & _
        Reg0.Rais00Cgc.Value & _
        Reg0.Rais00Prefixo.Value & _
        Reg0.Rais00Tipo.Value & _
        Reg0.Rais00IndResp.Value & _
        Reg0.Rais00InscrResp.Value & _
        Reg0.Rais00TpInscrResp.Value & _
        Reg0.Rais00NomeResp.Value & _
        Reg0.Rais00EndResp.Value & _
        Reg0.Rais00EndNroResp.Value & _
        Reg0.Rais00EndComplResp.Value & _
        Reg0.Rais00BaiResp.Value & _
        Reg0.Rais00CepResp.Value & _
        Reg0.Rais00CdMunResp.Value & _
        Reg0.Rais00NmMun.Value & _
        Reg0.Rais00UFResp.Value & _
        Reg0.Rais00DDDTelFax.Value & _
        Reg0.Rais00NroTelFax.Value & _
        Reg0.Rais00Retifica.Value & _
        Reg0.Rais00DtRetif.Value & _
        Reg0.Rais00DtGeracao.Value & _
        Reg0.Rais00EmailResp.Value & _
        Reg0.Rais00Responsavel.Value & _
        Reg0.Rais00Fill01.Value & _
        Reg0.Rais00TamReg.Value & _
        Reg0.Rais00CpfRespEntrega.Value & _
        Reg0.Rais00CreaRetif.Value & _
        Reg0.Rais00Fill02.Value & _
        Reg0.Rais00UltPos.Value

        ' Grava Lançamento
        RsFun = fGravaRAIS(0)
        ' A failed write returns -1 and leaves UltTipo unchanged.
        If RsFun = -1 Then
            fGeraReg0 = -1
            Exit Function
        End If
        ' UltTipo records that the last record written was of type 0.
        UltTipo = 0
        fGeraReg0 = 0

        Exit Function
TrataErro:
        ' A result of 4 re-runs the failing statement and 5 skips past it; any other result falls
        ' through and makes the function return -1.
        RsFun = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-0")
        Select Case RsFun
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg0 = -1
    End Function

End Class
