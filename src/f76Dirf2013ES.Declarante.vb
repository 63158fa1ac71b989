' Builds the header records of a DIRF output file from the form's option buttons, check boxes and
' masked fields, and supports that output. The header records are the Dirf line, the RESPO line,
' and either a DECPF or a DECPJ line. It also loads a month-by-month dependent deduction table
' from the fixed rubric table and reopens numbered output files when the output moves to another
' disk. The members share form-level state: the ArqMagto file number, the vrRegDisq counter, the
' RegDirf01 record and the vtDedDep array. fGeraReg1 sends each line through fGravaDirf and stops
' at the first write that returns -1.
Imports ADODB
Imports VBLibrary

Partial Friend Class f76Dirf2013ES
    Inherits VB6Form

    ''' <summary>
    ''' fGeraReg1 reads this mask through GetTextBoxValue, but only when opTpProc(0) is selected;
    ''' otherwise the responsible CPF comes from cpfRespCNPJ or is blank.
    ''' </summary>
    Public WithEvents txeCpfRespEst As VB6MaskEdBox
    ''' <summary>
    ''' Its raw value fills Dir01DataEvento for situations 1 to 3, and its FormattedText is parsed
    ''' again into a yyyymmdd date for the DECPF/DECPJ line.
    ''' </summary>
    Public WithEvents txeDataEvento As VB6MaskEdBox
    Public WithEvents PL1 As CRPLst80.PL

    ''' <summary>
    ''' Every argument is ByRef, so the caller's state is updated in place. ArqRmgOp = -1 means a
    ''' file is open. On Cancel the routine returns with prCancel = -1, ArqRmgOp = 0, no file open
    ''' and nrDisq unchanged. On success it leaves a new file open, ArqRmgOp = -1 and vrRegDisq = 0.
    ''' </summary>
    Private Sub TrocaDisq(ByRef ArqRmgOp As Short, ByRef X As Short, ByRef prCancel As Short, ByRef nrDisq As Short, ByRef ArqSaida As String)

        If ArqRmgOp = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If
        ArqRmgOp = 0

        ' Only destination option 2 asks the user to swap the disk; the other destinations go
        ' straight to reopening.
        If opMgDest(2).Value Then
            X = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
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

        ' Replaces the last three characters of the name with the zero-padded disk number, so
        ' "DIRF.001" becomes "DIRF.002" when nrDisq reaches 2. In any other mode the same path is
        ' opened again.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            ArqSaida = Mid(ArqSaida, 1, VB6Methods.Len6(ArqSaida) - 3)
            ArqSaida = ArqSaida & VB6Methods.Format6(nrDisq, "000", 0, 0)
        End If
        ArqMagto = VB6FileMethods.FreeFile6(0)
        VB6FileMethods.FileOpen6(ArqMagto, ArqSaida, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        ArqRmgOp = -1
        vrRegDisq = 0

    End Sub

    ''' <summary>
    ''' Index is copied into PL1.Indice so the pick list can tell which button opened it. Only Index
    ''' 4 sets a title, fields and query; any other index activates with whatever PL1 already holds.
    ''' The hourglass pointer is not reset here.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        Me.PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        Me.PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
        Me.PL1.Tipo = CRPLst80.crEnumTipoPickList.crDisplayEDR
        Me.PL1.Indice = Index

        Select Case Index
            Case 4
                Me.PL1.Tipo = CRPLst80.crEnumTipoPickList.crDisplayEDR
                Me.PL1.Titulo = "Grupos de Rubricas"
                Me.PL1.Campo1 = "grpCodGrupo"
                Me.PL1.Campo2 = "grpDenominacao"
                ' Single quotes in the company code are doubled so the literal stays valid SQL.
                Me.PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
                Me.PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
        End Select

        Me.PL1.Ativa()

    End Sub

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' FormChamador is set before Show so the report form already sees caller 1 when it opens;
        ' Show(0) opens it modeless.
        f76DirfEspImp.FormChamador = 1
        f76DirfEspImp.Show(0, Nothing)
        Me.Refresh()

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub

    ''' <summary>
    ''' Returns 0 when all twelve months end up with a non-zero deduction value for rubric 051. It
    ''' returns -1 after showing message 294 if any month is left at zero, and also returns -1 on a
    ''' database error.
    ''' </summary>
    Private Function fCargaDedDep()
        ' Carrega cada Mês da Rubrica_Fixa

        Dim Sql As String = ""

        On Error GoTo Trata_Erro

        ReDim vtDedDep(12)

        Dim X As Short
        For X = 1 To 12
            vtDedDep(X) = 0
        Next X

        ' Selects enabled rows for this company whose validity starts on or before DtFinal, newest
        ' first, so the first row that reaches a month wins.
        Sql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
        Sql = Sql & " AND rfxCodigoRubrica=051" ' Dedução Por Depedente IRF
        Sql = Sql & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND rfxHabilitado='1'"
        Sql = Sql & " ORDER BY rfxDtInicioVigencia DESC"

        Dim rstTmp As ADODB.Recordset
        rstTmp = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        If Not rstTmp.EOF Then
            While Not rstTmp.EOF
                Dim X1 As Short
                ' X1 is the first month a row covers: 1 if it started before dtInicio (yyyy/mm/dd
                ' strings compare in date order), otherwise its own start month. Example with
                ' dtInicio 2013-01-01: a row from 2013-07-01 worth 150 fills months 12 to 7. An
                ' older row from 2012-01-01 worth 100 gets X1 = 1 but fills only months 6 to 1,
                ' because the later months are no longer zero.
                If VB6Methods.Format6(rstTmp.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    X1 = 1
                Else
                    X1 = Month(CDate(rstTmp.Fields("rfxDtInicioVigencia").Value))
                End If
                Dim X2 As Short
                For X2 = 12 To X1 Step -1
                    If vtDedDep(X2) = 0 Then
                        vtDedDep(X2) = CR77Lib.oLib.CR_fFormataValor(rstTmp.Fields("rfxValor").Value)
                    End If
                Next X2
                rstTmp.MoveNext()

                VB6Methods.DoEvents6()

            End While
        End If

        fCargaDedDep = 0
        ' Verificar se há algum vetor com zero
        ' Se sim, então exibir Msg e sair fora
        For X = 1 To 12
            If vtDedDep(X) = 0 Then

                Dim x3 As Short
                x3 = CR77Lib.oErr.CR_Msg(294, 64, "Crítica")

                fCargaDedDep = -1
                Exit For
            End If
        Next X

' Reached both by normal flow and from the error handler, so the recordset is closed on every exit
' path.
Trata_SaiFunc:
        If Not rstTmp Is Nothing Then rstTmp.Close()
        rstTmp = Nothing
        Exit Function


' A CR_TrataErros result of 4 retries the failing statement, 5 skips it, and any other result
' returns -1 through the cleanup label.
Trata_Erro:
        Dim xPos As Short
        xPos = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Dedução por Dependente")
        Select Case xPos
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fCargaDedDep = -1
        Resume Trata_SaiFunc

    End Function

    ''' <summary>
    ''' Fills RegDirf01 from the form, then writes three lines in order. The function keeps its
    ''' default 0 when all three writes succeed and returns -1 on a failed write or an unresumed
    ''' error.
    ''' </summary>
    Private Function fGeraReg1() As Short


        ' -------------------------------------------------------------------------------------------
        ' a) Geração do registro tipo 01.
        ' -------------------------------------------------------------------------------------------
        On Error GoTo Trata_Erro

        RegDirf01.Dir01Cgc = filialCGCCompleto

        RegDirf01.Dir01AnoRet = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)

        ' When neither fixed option is chosen, the value comes from vtSitEst, indexed by the
        ' current branch number in oDrf.
        If opSitEst(0).Value Then
            RegDirf01.Dir01SEI = "N"
        ElseIf opSitEst(1).Value Then
            RegDirf01.Dir01SEI = "S"
        Else
            RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)
        End If

        ' Tipo Declaração - original
        If opSitDecl(0).Value Then
            RegDirf01.Dir01Decl = "1"
        Else
            RegDirf01.Dir01Decl = "2"
        End If

        ' A type of "1" (the company's sTpEmpresa in option 0, the branch's tipoFilial otherwise)
        ' yields Dir01TpDecl "2", which later selects the DECPJ line. Any other type yields "1"
        ' and the DECPF line.
        If opTpProc(0).Value Then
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

        ' Natureza Declaração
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

        ' The entered year plus one, padded to four digits: 2013 gives "2014", and a non-numeric
        ' entry gives "0001".
        RegDirf01.Dir01AnoRef = VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)

        If chkIdSocioOstensivo.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            RegDirf01.Dir01IdSocioOst = "0"
        Else
            RegDirf01.Dir01IdSocioOst = "1"
        End If

        If opTpProc(0).Value Then
            RegDirf01.Dir01NomEmp = Strings.Left(CR77LibLogin.HSIS.NomeEmpresa, 60)
        Else
            RegDirf01.Dir01NomEmp = Strings.Left(nomeFilial, 60)
        End If

        If opTpProc(0).Value Then
            RegDirf01.Dir01CpfRespEst = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        Else
            ' For a branch of type "1", cpfRespCNPJ is zero-padded to 11 digits; other branches
            ' send 11 spaces.
            If tipoFilial = "1" Then
                RegDirf01.Dir01CpfRespEst = VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0)
            Else
                RegDirf01.Dir01CpfRespEst = Space(11)
            End If
        End If

        ' Situação Declaração
        If opSitDecl(0).Value Then
            RegDirf01.Dir01DataEvento = Space(8)
            RegDirf01.Dir01TipoEvento = Space(1)
        Else
            If opSitDecl(1).Value Then
                RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
                RegDirf01.Dir01TipoEvento = Space(1)
            Else
                If opSitDecl(2).Value Then
                    RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
                    RegDirf01.Dir01TipoEvento = "1"
                Else
                    If opSitDecl(3).Value Then
                        RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
                        RegDirf01.Dir01TipoEvento = "2"
                    End If
                End If
            End If
        End If

        RegDirf01.Dir01NroRecibo = txNroRecibo.Text
        RegDirf01.Dir01CpfResp = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)

        ' Left caps each field at 60, 2, 9, 6, 9 and 50 characters; shorter values pass unchanged.
        RegDirf01.Dir01NomeResp = Strings.Left(txNomeResp.Text, 60)
        RegDirf01.Dir01DDDResp = Strings.Left(dddTelefResp, 2)
        RegDirf01.Dir01TelefoneResp = Strings.Left(nroTelefResp, 9)
        RegDirf01.Dir01RamalResp = Strings.Left(txRamalResp.Text, 6)
        RegDirf01.Dir01FaxResp = Strings.Left(nrofaxResp, 9)
        RegDirf01.Dir01E_mailResp = Strings.Left(txEmailResp.Text, 50)

        ' Header line: Dirf|AnoRef|AnoRet|SEI|receipt number|fixed code|.
        RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|F8UCL6S|"

        Dim x As Short
        ' Each write is checked right away so that no later line is written after a failure.
        x = fGravaDirf(RegDirf01Tx)

        If x = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"

        x = fGravaDirf(RegDirf01Tx)

        If x = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        If RegDirf01.Dir01TpDecl = "1" Then
            ' DECPF layout: CNPJ, name, fixed N, notary flag, health plan flag, event flag, event
            ' date, event type.
            RegDirf01Tx = "DECPF|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|N"
            If chkIdTitServNotasRegistros.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                ' Rebuilds the date as yyyymmdd with two-digit month and day; if the field is not
                ' a valid date, the date field is left empty.
                RegDirf01.Dir01DataEvento = Year(CDate(txeDataEvento.FormattedText)) & VB6Methods.Format6(Month(CDate(txeDataEvento.FormattedText)), "0#", 0, 0) & VB6Methods.Format6(Day(CDate(txeDataEvento.FormattedText)), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) = "" Then
                RegDirf01Tx = RegDirf01Tx & "|"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
            End If
        Else
            ' DECPJ layout: CNPJ, name, nature, responsible CPF, partner flag, three fixed N,
            ' health plan flag, sports event payments flag, event flag, event date; it has no
            ' event type field.
            RegDirf01Tx = "DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst
            If chkIdSocioOstensivo.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            RegDirf01Tx = RegDirf01Tx & "|N"
            RegDirf01Tx = RegDirf01Tx & "|N"
            RegDirf01Tx = RegDirf01Tx & "|N"
            If chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If chkIdPagtosRefCopa.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = Year(CDate(txeDataEvento.FormattedText)) & VB6Methods.Format6(Month(CDate(txeDataEvento.FormattedText)), "0#", 0, 0) & VB6Methods.Format6(Day(CDate(txeDataEvento.FormattedText)), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
        End If

        ' Closing pipe shared by both variants.
        RegDirf01Tx = RegDirf01Tx & "|"

        x = fGravaDirf(RegDirf01Tx)

        If x = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

Trata_SaiFunc:
        Exit Function

Trata_Erro:
        Dim xPos As Short
        ' Same retry, skip or fail scheme as fCargaDedDep; the message context carries the branch
        ' CNPJ.
        xPos = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
        Select Case xPos
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg1 = -1
        Resume Trata_SaiFunc

    End Function

    ''' <summary>
    ''' Trims the text and replaces each listed symbol with a space, keeping every other character.
    ''' For example, "A-B.C" becomes "A B C". A trailing symbol leaves a trailing space: "ABC."
    ''' becomes "ABC ".
    ''' </summary>
    Public Function fElimEsp(ByRef ptexto) As String
        Dim vposchar As Short
        Dim vtexto As String
        Dim vbuftxt As String
        Dim vcarac As String = ""

        vposchar = 1
        vtexto = Trim(ptexto)
        vbuftxt = ""

        ' Mid returns an empty string once vposchar passes the end, which ends the loop; an empty
        ' input returns "".
        While (Mid(vtexto, vposchar, 1) <> "")

            vcarac = Mid(vtexto, vposchar, 1)

            Select Case vcarac
                Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*", "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
                    vbuftxt = vbuftxt & " "
                    vposchar = vposchar + 1
                Case Else
                    vbuftxt = vbuftxt & vcarac
                    vposchar = vposchar + 1
            End Select

        End While

        fElimEsp = vbuftxt

    End Function

End Class
