' Builds the header record (type 1) of a fixed-width DIRF export and loads monthly per-dependent
' deduction values for the form. fCargaDedDep fills vtDedDep for months 1 to 12 from enabled
' fixed-rubric rows, letting the newest applicable row win per month. fGeraReg1 reads the form's
' option groups, check box and text boxes, formats each field, concatenates them into RegDirf01Tx
' and hands the text to fGravaDirf(1). fGeraReg1 also advances the shared counters vrRegDisq and
' vrNrSeq, so each call uses the next sequence number. Both functions return 0 on success and -1
' on failure.
Imports ADODB
Partial Friend Class f76Dirf2007
    Inherits VBLibrary.VB6Form

    Public WithEvents txeAnoRef As VBLibrary.VB6MaskEdBox
    Public WithEvents chkIdSocioOstensivo As VBLibrary.VB6CheckBox
    Public WithEvents txNroRecibo As VBLibrary.VB6TextBox
    Public WithEvents txNomeResp As VBLibrary.VB6TextBox
    Public WithEvents txRamalResp As VBLibrary.VB6TextBox
    Public WithEvents txEmailResp As VBLibrary.VB6TextBox
    Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCpfRespEst As VBLibrary.VB6MaskEdBox
    Public WithEvents txeDataEvento As VBLibrary.VB6MaskEdBox

    Private Sub cmdOK_Click()
        VBLibrary.VB6Methods.Unload6(Me)
    End Sub

    ''' <summary>
    ''' Opens f76DirfEspImp modelessly (style 0), showing the hourglass cursor while it loads and
    ''' restoring it afterwards.
    ''' </summary>
    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        f76DirfEspImp.Show(0, Nothing)

        Refresh()
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Function fCargaDedDep() As Object
        Dim vsSql As String = ""
        Dim vErro As Short
        Dim oRsRF As ADODB.Recordset

        On Error GoTo Trata_Erro

        ' vtDedDep is indexed by month 1 to 12, and index 0 is unused; a zero slot means "not
        ' filled yet", which both later loops rely on.
        ReDim vtDedDep(12)
        For i As Short = 1 To 12
            vtDedDep(i) = 0
        Next

        ' Doubling quotes keeps the company code a valid SQL literal. Only enabled rubric 051 rows
        ' starting on or before DtFinal are read, newest first.
        vsSql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
        vsSql = vsSql & " AND rfxCodigoRubrica=051"
        vsSql = vsSql & " AND rfxDtInicioVigencia<=" & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        vsSql = vsSql & " AND rfxHabilitado='1'"
        vsSql = vsSql & " ORDER BY rfxDtInicioVigencia DESC"
        oRsRF = HSIS.BDConexao.Execute(vsSql, , 0)
        If Not oRsRF.EOF Then
            Do Until oRsRF.EOF
                Dim mes As Short
                ' Formatting both dates as yyyy/mm/dd lets the string comparison follow date
                ' order. A row starting before dtInicio applies from January.
                If VBLibrary.VB6Methods.Format6(oRsRF.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    mes = 1
                Else
                    mes = Month(oRsRF.Fields("rfxDtInicioVigencia").Value)
                End If
                Dim m As Short
                ' Fills from December back to the start month, touching only slots that are still
                ' zero, so the newer rows read first keep their months. Example: a July row with
                ' value A, then an older row with value B: months 12 to 7 get A, and months 6 to 1
                ' get B.
                For m = 12 To mes Step -1
                    If vtDedDep(m) = 0 Then
                        vtDedDep(m) = oLib.CR_fFormataValor(oRsRF.Fields("rfxValor").Value)
                    End If
                Next
                oRsRF.MoveNext()
                VBLibrary.VB6Methods.DoEvents6()
            Loop
        End If
        ' Any month left at zero shows message 294 and returns -1; the check stops at the first
        ' missing month.
        fCargaDedDep = 0
        For i As Short = 1 To 12
            If vtDedDep(i) = 0 Then
                vErro = oErr.CR_Msg(294, 64, "Crítica")
                fCargaDedDep = -1
                Exit For
            End If
        Next i


Sair:

        ' Sair is reached on both the normal path and the error path, so the recordset is closed
        ' either way.
        If Not oRsRF Is Nothing Then oRsRF.Close()
        oRsRF = Nothing

        Exit Function

Trata_Erro:

        ' CR_TrataErros picks the recovery: 4 retries the failing statement, 5 continues with the
        ' next one, and anything else returns -1 through Sair.
        vErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Dedução por Dependente")
        Select Case vErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fCargaDedDep = -1
        Resume Sair

    End Function

    Private Function fGeraReg1() As Short

        On Error GoTo TrataErro

        With RegDirf01

            ' Both counters are shared across record generation; the sequence number is
            ' zero-padded to 8 digits, e.g. 7 becomes "00000007".
            vrRegDisq = vrRegDisq + 1

            vrNrSeq = vrNrSeq + 1
            .Dir01NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
            .Dir01Tipo.Value = "1"
            .Dir01Cgc.Value = VBLibrary.VB6Methods.Format6(filialCGCCompleto, "00000000000000", 0, 0)
            .Dir01NomArq.Value = "DIRF"
            .Dir01AnoRet.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)

            ' Options 1 and 2 both yield "R". With none of the first three checked, the value
            ' comes from vtSitEst, indexed by the current branch number oDrf.NroFilial.
            If opSitEst(0).Value Then
                .Dir01SEI.Value = "O"
            ElseIf opSitEst(1).Value Then
                .Dir01SEI.Value = "R"
            ElseIf opSitEst(2).Value Then
                .Dir01SEI.Value = "R"
            Else
                .Dir01SEI.Value = vtSitEst(oDrf.NroFilial)
            End If

            If opSitDecl(0).Value Then
                .Dir01Decl.Value = "1"
            Else
                .Dir01Decl.Value = "2"
            End If

            ' opTpProc(0) selects company-level processing, which takes the declarant type from
            ' sTpEmpresa; otherwise tipoFilial is used. In both cases "1" maps to "2" and anything
            ' else maps to "1".
            If opTpProc(0).Value Then
                If Trim(sTpEmpresa) = "1" Then
                    .Dir01TpDecl.Value = "2"
                Else
                    .Dir01TpDecl.Value = "1"
                End If
            Else
                If Trim(tipoFilial) = "1" Then
                    .Dir01TpDecl.Value = "2"
                Else
                    .Dir01TpDecl.Value = "1"
                End If
            End If

            ' Select Case True takes the first checked opNatDecl option and writes its index as
            ' the digit; if none is checked, the field keeps its previous value.
            Select Case True
                Case opNatDecl(0).Value
                    .Dir01IdOrgaoFederal.Value = "0"
                Case opNatDecl(1).Value
                    .Dir01IdOrgaoFederal.Value = "1"
                Case opNatDecl(2).Value
                    .Dir01IdOrgaoFederal.Value = "2"
                Case opNatDecl(3).Value
                    .Dir01IdOrgaoFederal.Value = "3"
                Case opNatDecl(4).Value
                    .Dir01IdOrgaoFederal.Value = "4"
                Case opNatDecl(5).Value
                    .Dir01IdOrgaoFederal.Value = "5"
                Case opNatDecl(6).Value
                    .Dir01IdOrgaoFederal.Value = "6"
                Case opNatDecl(7).Value
                    .Dir01IdOrgaoFederal.Value = "7"
                Case opNatDecl(8).Value
                    .Dir01IdOrgaoFederal.Value = "8"
                Case opNatDecl(9).Value
                    .Dir01IdOrgaoFederal.Value = "9"
            End Select

            .Dir01IdTipoRend.Value = "0"
            ' The reference year is the typed year plus one, as four digits, e.g. 2007 gives
            ' "2008".
            .Dir01AnoRef.Value = VBLibrary.VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)
            .Dir01IdDeclDep.Value = "0"

            If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                .Dir01IdSocioOst.Value = "0"
            Else
                .Dir01IdSocioOst.Value = "1"
            End If

            If opTpProc(0).Value Then
                .Dir01NomEmp.Value = oLib.CR_fEliminaAcentos(HSIS.NomeEmpresa, True)
            Else
                .Dir01NomEmp.Value = oLib.CR_fEliminaAcentos(nomeFilial, True)
            End If

            If opTpProc(0).Value Then
                .Dir01CpfRespEst.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
            Else
                ' At branch level the establishment's responsible CPF is written only for
                ' tipoFilial "1"; otherwise 11 spaces keep the field width.
                If tipoFilial = "1" Then
                    .Dir01CpfRespEst.Value = VBLibrary.VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0)
                Else
                    .Dir01CpfRespEst.Value = Space(11)
                End If
            End If

            ' The declaration situation drives the event fields: option 0 blanks both; option 1
            ' sets the date with a blank type; options 2 and 3 set the date with type "1" or "2".
            ' With no option checked, both fields are left unchanged.
            If opSitDecl(0).Value Then
                .Dir01DataEvento.Value = Space(8)
                .Dir01TipoEvento.Value = Space(1)
            ElseIf opSitDecl(1).Value Then
                .Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
                .Dir01TipoEvento.Value = Space(1)
            ElseIf opSitDecl(2).Value Then
                .Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
                .Dir01TipoEvento.Value = "1"
            ElseIf opSitDecl(3).Value Then
                .Dir01DataEvento.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
                .Dir01TipoEvento.Value = "2"
            End If

            ' Fill fields are fixed runs of blanks. Width-padding here comes only from Format6
            ' masks and Space; the receipt number and e-mail are assigned exactly as typed.
            .Dir01Fill02.Value = Space(42)
            .Dir01NroRecibo.Value = txNroRecibo.Text

            .Dir01Fill05.Value = Space(229)
            .Dir01CpfResp.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
            .Dir01NomeResp.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
            .Dir01DDDResp.Value = VBLibrary.VB6Methods.Format6(dddTelefResp, "0000", 0, 0)
            .Dir01TelefoneResp.Value = VBLibrary.VB6Methods.Format6(nroTelefResp, "00000000", 0, 0)
            ' The extension is zero-padded to 6 digits, e.g. "12" becomes "000012".
            .Dir01RamalResp.Value = VBLibrary.VB6Methods.Format6(txRamalResp.Text, "000000", 0, 0)
            .Dir01FaxResp.Value = VBLibrary.VB6Methods.Format6(nrofaxResp, "00000000", 0, 0)
            .Dir01E_mailResp.Value = txEmailResp.Text
            .Dir01Fill03.Value = Space(177)
            .Dir01Fill04.Value = "9"

            ' The concatenation order defines the record layout, so moving or dropping a field
            ' shifts every field after it.
            RegDirf01Tx = .Dir01NumSeq.Value & .Dir01Tipo.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01Cgc.Value & .Dir01NomArq.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01AnoRet.Value & .Dir01SEI.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01Decl.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01TpDecl.Value & .Dir01IdOrgaoFederal.Value & .Dir01IdTipoRend.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01AnoRef.Value & .Dir01IdDeclDep.Value & .Dir01IdSocioOst.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01NomEmp.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01CpfRespEst.Value & .Dir01DataEvento.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01TipoEvento.Value & .Dir01Fill02.Value & .Dir01NroRecibo.Value & .Dir01Fill05.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01CpfResp.Value & .Dir01NomeResp.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01DDDResp.Value & .Dir01TelefoneResp.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01RamalResp.Value & .Dir01FaxResp.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01E_mailResp.Value & .Dir01Fill03.Value
            RegDirf01Tx = RegDirf01Tx & .Dir01Fill04.Value

            ' The record is written through fGravaDirf with record type 1, and its -1 failure is
            ' passed on to the caller.
            Dim ret As Short = fGravaDirf(1)
            If ret = -1 Then
                Return -1
            Else
                Return 0
            End If

        End With
        Exit Function

TrataErro:
        ' Uses the same recovery codes as fCargaDedDep; any other answer falls through and returns
        ' -1.
        Dim vErro As Short = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
        Select Case vErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg1 = -1

    End Function
End Class
