' Holds the code of a VB6-style form for building a responsible-party record and for choosing
' values from pick lists. cmdPLst_Click sets up the shared picker PL1 for the pressed button and
' opens it. fGeraReg0 reads the current row of dsetrai and the form controls. It fills the fields
' of Reg0, joins them into the fixed-width text Reg0Tx and hands it to fGravaRAIS. It shares the
' counters vrRegDisq and vrNrSeq and the marker UltTipo with the rest of the class, so dsetrai
' must already sit on the right row.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CRPLst80
Imports VBLibrary.VB6Methods

Partial Class f77Rais2017AvPrj
    Inherits VBLibrary.VB6Form

    Private Sub cmdPLst_Click(ByRef Index As Short)
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
        ' List is the default type, and some cases below override it. Other indexes reach Ativa
        ' with only the connection, the type and the index set here.
        PL1.Tipo = CRPLst80.crEnumTipoPickList.Lista
        PL1.Indice = Index

        Select Case Index
            Case 0
                PL1.Tipo = CRPLst80.crEnumTipoPickList.Com_Cod
                PL1.Titulo = "Raça/Cor"
                PL1.Sql = "RACACOR"
            Case 1
                PL1.Tipo = CRPLst80.crEnumTipoPickList.Com_Cod
                PL1.Titulo = "Estados"
                PL1.Sql = "ESTADO"
            Case 4
                PL1.Tipo = CRPLst80.crEnumTipoPickList.Lista
                PL1.Titulo = "Grupos de Rubricas"
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                ' Apostrophes in the company code are doubled so that the value stays inside the
                ' quoted SQL literal.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
        End Select

        PL1.Ativa()

    End Sub

    ''' <summary>
    ''' Returns 0 after the record is written, or -1 if the write or error handling fails.
    ''' </summary>
    Private Function fGeraReg0() As Short

        On Error GoTo TrataErro

        ' Both counters go up before anything is written, so each call takes the next sequence
        ' number, for example 6 becomes 7.
        vrRegDisq += 1
        vrNrSeq += 1

        Reg0.Rais00NumSeq.Value = Format6(vrNrSeq, "000000")

        ' With opTpProc(0), empTipoEmpresa "1" chooses filCGCCompleto and any other value chooses
        ' filCEINumero. Otherwise filCGCCompleto is used when it is neither null nor blank, and
        ' filCEINumero is the fallback. The pattern pads the result to 14 digits.
        If opTpProc(0).Value Then
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
            Else
                Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
            End If
        Else
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
                If Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                    Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
                Else
                    Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
                End If
            Else
                Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
            End If
        End If

        Reg0.Rais00Prefixo.Value = "00"
        Reg0.Rais00Tipo.Value = "0"
        Reg0.Rais00IndResp.Value = "1"

        ' The first option gives type "1" from txeCGC, the second gives "3" from txeCEI, and any
        ' other gives "4" from txeCPF. Right over a zero prefix pads on the left and keeps the
        ' last 14 characters, so "12345678901" becomes "00012345678901".
        If opTpPess(0).Value Then
            Reg0.Rais00TpInscrResp.Value = "1"
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), 14)
        ElseIf opTpPess(1).Value Then
            Reg0.Rais00TpInscrResp.Value = "3"
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI), 14)
        Else
            Reg0.Rais00TpInscrResp.Value = "4"
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF), 14)
        End If

        Reg0.Rais00NomeResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        Reg0.Rais00EndResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndRua.Text, True)
        ' An input of "25" becomes "000025". Input longer than six characters loses its leading
        ' characters.
        Reg0.Rais00EndNroResp.Value = VB.Right("000000" & txEndNumero.Text, 6)
        Reg0.Rais00EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
        Reg0.Rais00BaiResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
        Reg0.Rais00CepResp.Value = VB.Right("00000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeEndCep), 8)
        Reg0.Rais00CdMunResp.Value = VB.Right("0000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCodMunIBGE), 7)
        Reg0.Rais00NmMun.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndCidade.Text, True)
        Reg0.Rais00UFResp.Value = txEndEstado.Text

        ' A longer DDD keeps its last two characters, so "011" becomes "11". A shorter value
        ' passes through unpadded.
        If Len6(DDDTelefone) > 2 Then
            Reg0.Rais00DDDTelFax.Value = VB.Right(DDDTelefone, 2)
        Else
            Reg0.Rais00DDDTelFax.Value = DDDTelefone
        End If

        Reg0.Rais00NroTelFax.Value = VB.Right("000000000" & NroTelefone, 9)

        ' The first option marks the record as "2" and zero-fills the date and CREA fields. The
        ' other marks it "1" and takes both values from the form.
        If opRaisRetif(0).Value Then
            Reg0.Rais00Retifica.Value = "2"

            Reg0.Rais00DtRetif.Value = String6(8, "0")
            Reg0.Rais00CreaRetif.Value = String6(12, "0")
        Else
            Reg0.Rais00Retifica.Value = "1"
            ' The date is written as day, month and four-digit year with no separators.
            Reg0.Rais00DtRetif.Value = Format6(Day(txeDtRetif.Text), "00") & Format6(Month(txeDtRetif.Text), "00") & Format6(Year(txeDtRetif.Text), "0000")
            Reg0.Rais00CreaRetif.Value = VB.Right("000000000000" & txCreaRetif.Text, 12)
        End If

        Reg0.Rais00DtGeracao.Value = Format6(Day(txeDtGeracao.Text), "00") & Format6(Month(txeDtGeracao.Text), "00") & Format6(Year(txeDtGeracao.Text), "0000")
        Reg0.Rais00EmailResp.Value = txEmailResp.Text
        Reg0.Rais00Responsavel.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        Reg0.Rais00Fill01.Value = Space(24)
        Reg0.Rais00CpfRespEntrega.Value = VB.Right("00000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), 11)
        Reg0.Rais00DtNascResp.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDtNascResp)
        Reg0.Rais00Fill02.Value = Space(159)
        Reg0.Rais00UltPos.Value = "1"


        ' The order of concatenation, not the order of assignment above, sets the record layout.
        ' InscrResp comes before TpInscrResp, and CreaRetif follows CpfRespEntrega.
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

        ' A result of -1 is passed straight back, and UltTipo keeps its earlier value.
        RsFun = fGravaRAIS(0)

        If RsFun = -1 Then
            fGeraReg0 = -1
            Exit Function
        End If

        ' UltTipo is set only after a successful write.
        UltTipo = 0

        Return 0

TrataErro:
        ' A result of 4 retries the failing statement, and 5 continues after it. Any other result
        ' falls through and returns -1.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-0")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        fGeraReg0 = -1

    End Function
End Class
