' Writes a pipe-delimited declaration file and supports the form that drives it. TrocaDisq closes
' the current output file and opens the next numbered one, asking for a new diskette when
' opMgDest(2) is selected. fCargaDedDep loads a 12-month table of per-dependent deduction values
' into vtDedDep. fGeraReg1 fills RegDirf01 from the form's controls and writes the Dirf, RESPO and
' DECPF or DECPJ records through fGravaDirf. The routines share the ArqMagto file handle, the
' vrRegDisq counter and the RegDirf01/RegDirf01Tx buffers, so only one output file is open at a
' time.
Imports VBLibrary
Imports VBLibrary.VBRUN
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports CRLib80.CRBiblioteca

Partial Friend Class f76Dirf2018RRA
    Inherits VB6Form

    ''' <summary>
    ''' ArqRmgOp = -1 marks ArqMagto as open, and the method resets it to 0 after closing. If the
    ''' user cancels the diskette prompt, prCancel becomes -1 and the method returns with no file
    ''' open and nrDisq unchanged. Otherwise nrDisq is incremented, the output name may be
    ''' renumbered, and a new file is opened. All arguments are ByRef, so the caller sees the new
    ''' file name and counters.
    ''' </summary>
    Private Sub TrocaDisq(ByRef ArqRmgOp As Short, ByRef X As Short, ByRef prCancel As Short, ByRef nrDisq As Short, ByRef ArqSaida As String)
        If ArqRmgOp = -1 Then
            FileClose6(ArqMagto)
        End If
        ArqRmgOp = 0
        If opMgDest(2).Value = True Then
            X = CShort(MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete"))
            If X = MsgBoxResult.Cancel Then
                prCancel = -1
                Exit Sub
            Else
                prCancel = 0
            End If
        Else
            prCancel = 0
        End If
        nrDisq = nrDisq + 1
        If opMgDest(1).Value Or opTpProc(1).Value Then
            ' Assumes ArqSaida ends in a three-character counter, which is replaced with nrDisq
            ' padded to three digits. For example, "DIRF.001" with nrDisq going from 1 to 2
            ' becomes "DIRF.002".
            ArqSaida = Mid(ArqSaida, 1, Len6(ArqSaida) - 3)
            ArqSaida = ArqSaida & Format6(nrDisq, "000")
        End If
        ArqMagto = FreeFile6(0)
        ' 730 is passed as the record-length argument for the new output file.
        Call FileOpen6(ArqMagto, ArqSaida, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        ArqRmgOp = -1
        ' Restarts the per-file record count, because a new file has just been opened.
        vrRegDisq = 0
    End Sub

    ''' <summary>
    ''' Configures the shared PL1 pick list with the current database class, connection and button
    ''' index. Only index 4 sets a title, fields and SQL; any other index activates PL1 with
    ''' whatever settings it already holds.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)
        Me.MousePointer = MousePointerConstants.vbHourglass
        With PL1
            .DBClasse = HSIS.BDClasse
            .DBConexao = HSIS.BDConexao
            .Tipo = CRPLst80.crEnumTipoPickList.crPL_Consulta
            .Indice = Index
            Select Case Index
                Case 4
                    .Tipo = CRPLst80.crEnumTipoPickList.crPL_Consulta
                    .Titulo = "Grupos de Rubricas"
                    .Campo1 = "grpCodGrupo"
                    .Campo2 = "grpDenominacao"
                    ' Single quotes in P_EmpRubrica are doubled so the company code stays one SQL
                    ' string literal.
                    .Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
                    .SqlOrdCod = "ORDER BY grpCodGrupo ASC"
            End Select
            .Ativa()
        End With
    End Sub

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        Me.MousePointer = MousePointerConstants.vbHourglass
        ' FormChamador is set before Show so the report form can read which form opened it.
        f76DirfEspRRAImp.FormChamador = 1
        Call f76DirfEspRRAImp.Show(0, Nothing)
        Me.Refresh()
        Me.MousePointer = MousePointerConstants.vbDefault
    End Sub

    ''' <summary>
    ''' Returns 0 when every month 1 to 12 has a nonzero deduction value. It returns -1 if any month
    ''' is still zero, after showing message 294, or if an error is not recovered.
    ''' </summary>
    Private Function fCargaDedDep()
        Dim RegTrab As ADODB.Recordset
        Dim rc As Short
        Dim i As Short
        Dim X As Short
        Dim Obj As Object
        Dim Msg As String = ""

        On Error GoTo Carga_err

        ' ReDim (12) gives indexes 0 to 12; only indexes 1 to 12 are used, one per month.
        ReDim vtDedDep(12)

        For i = 1 To 12
            vtDedDep(i) = 0
        Next i

        Msg = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
        Msg = Msg & " AND rfxCodigoRubrica=051"
        Msg = Msg & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Msg = Msg & " AND rfxHabilitado='1'"
        ' Newest rows come first, so each month is filled by the most recent row in force from
        ' that month on.
        Msg = Msg & " ORDER BY rfxDtInicioVigencia DESC"
        RegTrab = HSIS.BDConexao.Execute(Msg)
        If Not RegTrab.EOF Then
            Do While Not RegTrab.EOF
                ' A row that started before dtInicio covers the year from January. The dates are
                ' compared as yyyy/mm/dd strings, which sort in date order. Example: rows from
                ' 2018/05 with value 200 and from 2017/01 with value 150, with dtInicio
                ' 2018/01/01. The first row fills months 12 down to 5 with 200; the second has X =
                ' 1 and fills months 4 down to 1 with 150.
                If Format6(RegTrab.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
                    X = 1
                Else
                    X = Month(RegTrab.Fields("rfxDtInicioVigencia").Value)
                End If
                For i = 12 To X Step -1
                    ' Only empty months are filled, so older rows never overwrite newer ones. A
                    ' stored value of zero counts as missing here and in the check below.
                    If vtDedDep(i) = 0 Then
                        vtDedDep(i) = CR77Lib.oLib.CR_fFormataValor(RegTrab.Fields("rfxValor").Value)
                    End If
                Next i
                RegTrab.MoveNext()
                DoEvents6()
            Loop
        End If
        Obj = 0
        For i = 1 To 12
            If vtDedDep(i) = 0 Then
                rc = CR77Lib.oErr.CR_Msg(294, 64, "Crítica")
                Obj = -1
                Exit For
            End If
        Next i

' The success and error paths both reach this point, so the recordset is closed either way.
Carga_fim:
        If (RegTrab IsNot Nothing) Then
            RegTrab.Close()
        End If
        RegTrab = Nothing
        fCargaDedDep = Obj
        Exit Function

' When CR_TrataErros returns 4, the failing statement is retried; when it returns 5, the statement
' is skipped. Any other result returns -1 through Carga_fim.
Carga_err:
        rc = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Dedução por Dependente")
        Select Case rc
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Obj = -1
        Resume Carga_fim

    End Function

    ''' <summary>
    ''' Returns 0 after all three records are written. It stops and returns -1 as soon as fGravaDirf
    ''' returns -1 or an error is not recovered.
    ''' </summary>
    Private Function fGeraReg1() As Short
        Dim rc As Short

        On Error GoTo Grava_err

        With Me
            RegDirf01.Dir01Cgc = filialCGCCompleto
            RegDirf01.Dir01AnoRet = GetTextBoxValue(txeAnoRef)
            ' When neither option is selected, the value comes from the vtSitEst entry for the
            ' current filial number.
            If .opSitEst(0).Value Then
                RegDirf01.Dir01SEI = "N"
            ElseIf .opSitEst(1).Value Then
                RegDirf01.Dir01SEI = "S"
            Else
                RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)
            End If
            If .opSitDecl(0).Value Then RegDirf01.Dir01Decl = "1" Else RegDirf01.Dir01Decl = "2"
            ' The type code comes from sTpEmpresa in company mode (opTpProc(0)) and from
            ' tipoFilial otherwise. Code "1" gives Dir01TpDecl "2", which leads to the DECPJ
            ' record below; anything else gives "1", which leads to DECPF.
            If .opTpProc(0).Value Then
                If Trim(sTpEmpresa) = "1" Then
                    RegDirf01.Dir01TpDecl = "2"
                Else
                    RegDirf01.Dir01TpDecl = "1"
                End If
            Else
                If Trim(tipoFilial) = "1" Then
                    RegDirf01.Dir01TpDecl = "2"
                Else
                    RegDirf01.Dir01TpDecl = "1"
                End If
            End If
            ' If none of these options is selected, Dir01IdOrgaoFederal keeps its previous value.
            If .opNatDecl(0).Value Then
                RegDirf01.Dir01IdOrgaoFederal = "0"
            ElseIf .opNatDecl(1).Value Then
                RegDirf01.Dir01IdOrgaoFederal = "1"
            ElseIf .opNatDecl(2).Value Then
                RegDirf01.Dir01IdOrgaoFederal = "2"
            ElseIf .opNatDecl(3).Value Then
                RegDirf01.Dir01IdOrgaoFederal = "3"
            ElseIf .opNatDecl(4).Value Then
                RegDirf01.Dir01IdOrgaoFederal = "4"
            ElseIf .opNatDecl(8).Value Then
                RegDirf01.Dir01IdOrgaoFederal = "8"
            End If
            ' The reference year is the entered year plus one, for example 2017 becomes "2018". An
            ' empty box gives Val 0, which becomes "0001".
            RegDirf01.Dir01AnoRef = Format6(CStr(Val(GetTextBoxValue(txeAnoRef)) + 1), "0000")
            If .chkIdSocioOstensivo.Value = CheckBoxConstants.vbUnchecked Then
                RegDirf01.Dir01IdSocioOst = "0"
            Else
                RegDirf01.Dir01IdSocioOst = "1"
            End If
            If .opTpProc(0).Value Then ' se Empresa
                RegDirf01.Dir01NomEmp = Strings.Left(HSIS.NomeEmpresa, 60)
            Else
                RegDirf01.Dir01NomEmp = Strings.Left(nomeFilial, 60)
            End If
            If Me.opTpProc(0).Value Then ' se Empresa
                RegDirf01.Dir01CpfRespEst = GetTextBoxValue(txeCpfRespEst)
            Else
                ' Unlike the earlier test, tipoFilial is compared here without Trim.
                If tipoFilial = "1" Then
                    RegDirf01.Dir01CpfRespEst = Format6(cpfRespCNPJ, "00000000000")
                Else
                    RegDirf01.Dir01CpfRespEst = Space(11)
                End If
            End If
            ' The DECPF and DECPJ branches later overwrite Dir01DataEvento with a yyyymmdd date
            ' whenever txeDataEvento holds a valid date, whichever option is selected.
            If .opSitDecl(0).Value Then
                RegDirf01.Dir01DataEvento = Space(8)
                RegDirf01.Dir01TipoEvento = Space(1)
            ElseIf .opSitDecl(1).Value Then
                RegDirf01.Dir01DataEvento = GetTextBoxValue(txeDataEvento)
                RegDirf01.Dir01TipoEvento = Space(1)
            ElseIf .opSitDecl(2).Value Then
                RegDirf01.Dir01DataEvento = GetTextBoxValue(txeDataEvento)
                RegDirf01.Dir01TipoEvento = "1"
            ElseIf .opSitDecl(3).Value Then
                RegDirf01.Dir01DataEvento = GetTextBoxValue(txeDataEvento)
                RegDirf01.Dir01TipoEvento = "2"
            End If
            RegDirf01.Dir01NroRecibo = .txNroRecibo.Text
            RegDirf01.Dir01CpfResp = GetTextBoxValue(txeCPF)
            RegDirf01.Dir01NomeResp = Strings.Left(.txNomeResp.Text, 60)
            RegDirf01.Dir01DDDResp = Strings.Left(dddTelefResp, 2)
            RegDirf01.Dir01TelefoneResp = Strings.Left(nroTelefResp, 9)
            RegDirf01.Dir01RamalResp = Strings.Left(.txRamalResp.Text, 6)
            RegDirf01.Dir01FaxResp = Strings.Left(nrofaxResp, 9)
            RegDirf01.Dir01E_mailResp = Strings.Left(.txEmailResp.Text, 50)

            ' The Dirf record holds the reference year, the entered year, the situation flag and
            ' the trimmed receipt number, followed by a fixed literal field.
            RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
            RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|VR4QLM8|"
            rc = fGravaDirf(RegDirf01Tx)
            If rc = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If

            RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)
            RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"

            rc = fGravaDirf(RegDirf01Tx)
            If rc = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If
            ' The fields are written in this order: CNPJ, name, a fixed "N", the notary,
            ' health-plan and partner flags, the event flag, the event date, the event type, the
            ' death flag, the death date, the estate flag, and the CPF and name of the estate's
            ' representative.
            If RegDirf01.Dir01TpDecl = "1" Then
                RegDirf01Tx = "DECPF|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|N"
                If .chkIdTitServNotasRegistros.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                If .chkIdPlanoPrivAssistSaude.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                If .chkIdSocioOstensivo.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                ' Dates are written as yyyymmdd, with month and day padded to two digits, so 15
                ' March 2018 becomes "20180315". An invalid date leaves the field empty.
                If IsDate6(Me.txeDataEvento.FormattedText) Then
                    RegDirf01.Dir01DataEvento = Year(txeDataEvento.FormattedText) & _
                                                Format6(Month(txeDataEvento.FormattedText), "0#") & _
                                                Format6(Day(txeDataEvento.FormattedText), "0#")
                    RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
                Else
                    RegDirf01Tx = RegDirf01Tx & "|"
                End If
                If Trim(RegDirf01.Dir01TipoEvento) = "" Then
                    RegDirf01Tx = RegDirf01Tx & "|"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
                End If
                If .chkIndDeclFalec.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                If IsDate6(txeDtObito.FormattedText) Then
                    RegDirf01Tx = RegDirf01Tx & "|" & Year(Me.txeDtObito.FormattedText) & _
                                       Format6(Month(Me.txeDtObito.FormattedText), "0#") & _
                                       Format6(Day(Me.txeDtObito.FormattedText), "0#")
                Else
                    RegDirf01Tx = RegDirf01Tx & "|"
                End If
                If .chkIndSitEspolio.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|1"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|0"
                End If
                ' The representative's name is written as typed, without trimming or truncation.
                RegDirf01Tx = RegDirf01Tx & "|" & GetTextBoxValue(txeCPfInvent)
                RegDirf01Tx = RegDirf01Tx & "|" & .txNomeInvent.Text
            Else
                ' The fields are written in this order: CNPJ, name, federal-agency code,
                ' responsible CPF, partner flag, three fixed "N" flags, the health-plan,
                ' Union-controlled, public-fund and event flags, and the event date.
                RegDirf01Tx = "DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst
                If .chkIdSocioOstensivo.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                RegDirf01Tx = RegDirf01Tx & "|N"
                RegDirf01Tx = RegDirf01Tx & "|N"
                RegDirf01Tx = RegDirf01Tx & "|N"
                If .chkIdPlanoPrivAssistSaude.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                If .chkEntContrlUniao.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                If .chkIndFundPubl.Value = CheckBoxConstants.vbChecked Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                    RegDirf01Tx = RegDirf01Tx & "|S"
                Else
                    RegDirf01Tx = RegDirf01Tx & "|N"
                End If
                If IsDate6(txeDataEvento.FormattedText) Then
                    RegDirf01.Dir01DataEvento = Year(txeDataEvento.FormattedText) & _
                                                Format6(Month(txeDataEvento.FormattedText), "0#") & _
                                                Format6(Day(txeDataEvento.FormattedText), "0#")
                    RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
                Else
                    RegDirf01Tx = RegDirf01Tx & "|"
                End If
            End If
            ' The trailing pipe closes whichever record was built, matching the Dirf and RESPO
            ' records, which also end with "|".
            RegDirf01Tx = RegDirf01Tx & "|"
            rc = fGravaDirf(RegDirf01Tx)
            If rc = -1 Then
                fGeraReg1 = -1
                Exit Function
            End If
        End With
        fGeraReg1 = 0
        Exit Function

' Error results are handled as in fCargaDedDep: 4 retries the statement, 5 skips it, and anything
' else makes the function return -1.
Grava_err:
        rc = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
        Select Case rc
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg1 = -1

    End Function

End Class
