' Builds the header lines of a pipe-delimited declaration file and the data these lines need,
' working inside the form's shared state. fGeraReg1 fills the shared RegDirf01 record from the
' form's options, check boxes and text boxes. It then writes a "Dirf" line, a "RESPO" line and
' either a "DECPF" or a "DECPJ" line, each through fGravaDirf. fCargaDedDep fills the shared
' monthly table vtDedDep from the database, and fElimEsp turns punctuation into spaces. The
' functions return 0 on success and -1 on failure, and their error handlers pass errors to
' CR_TrataErros: a reply of 4 retries the failing statement and 5 skips it.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Dirf2015RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Sets up the shared pick list PL1 with the login connection, code-type lookup and the
    ''' caller's index, then opens it. Only index 4 gets a title, fields and filter, which list
    ''' rubric groups for the current company; any other index opens with just the connection, type
    ''' and index.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)

        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        PL1.DBConexao = CR77LibLogin.HSIS.BDConexao

        PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLTCodigo
        PL1.Indice = Index

        Select Case Index
            Case 4
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLTCodigo
                PL1.Titulo = "Grupos de Rubricas"
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                ' Doubling each apostrophe keeps the company code inside the SQL literal, so O'X
                ' is sent as 'O''X'.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
        End Select

        PL1.Ativa()

    End Sub
    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click

        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' FormChamador is set before Show so the value is already in place when the report form
        ' opens.
        f76DirfEspRRAImp.FormChamador = 1
        f76DirfEspRRAImp.Show(0, Nothing)
        Me.Refresh()
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    End Sub
    ''' <summary>
    ''' Returns 0 when all twelve months of vtDedDep get a nonzero amount, or -1 after message 294
    ''' or an error. It reads the enabled amounts of fixed rubric 051 for the company that start on
    ''' or before DtFinal, newest first. Because only months still at zero are filled, each month
    ''' keeps the newest amount in force. Example: rows starting 2015-07 (200) and 2014-03 (180)
    ''' with dtInicio 2015-01-01 give months 7 to 12 the value 200 and months 1 to 6 the value 180.
    ''' </summary>
    Private Function fCargaDedDep()
        Dim oReg As ADODB.Recordset
        Dim Sql As String
        Dim i As Short
        Dim iMes As Short
        Dim nCol As Short
        Dim nErro As Short

        On Error GoTo L1

        ' Carga Ded. Depend.
        ReDim vtDedDep(12)
        ' Slot 0 is unused; slots 1 to 12 are months, and zero marks a month not yet filled.
        For i = 1 To 12
            vtDedDep(i) = 0
        Next i

        Sql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
        Sql = Sql & " AND rfxCodigoRubrica=051"
        Sql = Sql & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND rfxHabilitado='1'"
        Sql = Sql & " ORDER BY rfxDtInicioVigencia DESC"

        oReg = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        If Not oReg.EOF Then

            While Not oReg.EOF

                ' Formatting both dates as yyyy/mm/dd makes string order match date order. A row
                ' that starts before dtInicio covers the whole year from January.
                If VBLibrary.VB6Methods.Format6(oReg.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    iMes = 1
                Else
                    iMes = Month(oReg.Fields("rfxDtInicioVigencia").Value)
                End If

                ' Runs down from December to the row's first month, so a row also covers months
                ' before a later row's start only where those months are still empty.
                For nCol = 12 To iMes Step -1
                    If vtDedDep(nCol) = 0 Then
                        vtDedDep(nCol) = CR77Lib.oLib.CR_fFormataValor(oReg.Fields("rfxValor").Value)
                    End If
                Next nCol

                oReg.MoveNext()
                ' Lets the form process pending events while rows are read.
                VBLibrary.VB6Methods.DoEvents6()

            End While
        End If

        fCargaDedDep = 0

        ' Any month still at zero, including one whose stored amount is zero, makes the load fail.
        For i = 1 To 12
            If vtDedDep(i) = 0 Then
                nErro = CR77Lib.oErr.CR_Msg(294, 64, "Crítica")
                fCargaDedDep = -1
                Exit For
            End If
        Next i

L0:
        ' oReg stays Nothing when the query fails before it is assigned, so it is closed only if
        ' it was opened.
        If Not oReg Is Nothing Then
            oReg.Close()
        End If
        oReg = Nothing
        Exit Function

L1:
        nErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Dedução por Dependente")
        Select Case nErro
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        ' Any other reply from the error handler returns -1 and goes through the cleanup at L0.
        fCargaDedDep = -1
        Resume L0
    End Function
    ''' <summary>
    ''' Returns 0 after writing three lines, or -1 at the first failed write or unhandled error.
    ''' Lines written before that failure stay written. Dir01TpDecl chooses the third line: "1"
    ''' gives DECPF and "2" gives DECPJ.
    ''' </summary>
    Private Function fGeraReg1() As Short
        Dim nErro As Short

        On Error GoTo L0

        RegDirf01.Dir01Cgc = filialCGCCompleto    ' Número da inscrição da Administração Centralizadora (CNPJ)
        RegDirf01.Dir01AnoRet = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) ' Ano base a que se refere a Declaração  (AAAA) 
        ' With neither fixed option chosen, the value comes from vtSitEst for the current branch
        ' number.
        If opSitEst(0).Value Then
            RegDirf01.Dir01SEI = "N"
        ElseIf opSitEst(1).Value Then
            RegDirf01.Dir01SEI = "S"
        Else
            RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)
        End If

        If opSitDecl(0).Value Then
            RegDirf01.Dir01Decl = "1"  ' Preencher com "1" se for (Original)
        Else
            RegDirf01.Dir01Decl = "2"     ' Preencher com "2" se for (Retificadora)
        End If

        ' Whole-company processing tests the company type and branch processing tests the branch
        ' type. A type of "1" gives "2", which later selects the DECPJ line.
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

        ' If none of the listed options is selected, the field keeps whatever value it already
        ' had.
        If opNatDecl(0).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "0"   ' (0) Empresa Privada; (1) Câmara e Senado; (2) Assembléia Legislativa; (3) Câmara Municipal; (4) Administração Pública Federal;
        ElseIf opNatDecl(1).Value Then            ' (5) Empresa Estatal Independente; (6) Autarquia Estadual ou Municipal; (7) Fundação Estadual ou Municipal; (8) Cartório de Serviços Notariais e de Registro - Lei 10.169/2000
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

        ' The year after the typed year, padded to four digits: 2015 gives "2016". It is written
        ' before the typed year in the header.
        RegDirf01.Dir01AnoRef = VBLibrary.VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)

        If chkIdSocioOstensivo.Value Then
            RegDirf01.Dir01IdSocioOst = "1"
        Else
            RegDirf01.Dir01IdSocioOst = "0"
        End If

        If opTpProc(0).Value Then
            RegDirf01.Dir01NomEmp = Strings.Left(CR77LibLogin.HSIS.NomeEmpresa, 60)
        Else
            RegDirf01.Dir01NomEmp = Strings.Left(nomeFilial, 60)
        End If

        If opTpProc(0).Value Then
            RegDirf01.Dir01CpfRespEst = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        Else
            If tipoFilial = "1" Then
                ' The branch responsible's CPF is padded to 11 digits with leading zeros. For
                ' other branch types the field becomes 11 spaces.
                RegDirf01.Dir01CpfRespEst = VBLibrary.VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0)
            Else
                RegDirf01.Dir01CpfRespEst = Space(11)
            End If
        End If

        ' Option 0 clears the event. Option 1 keeps a date with no type, and options 2 and 3 add
        ' event type "1" or "2".
        If opSitDecl(0).Value Then
            RegDirf01.Dir01DataEvento = Space(8)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(1).Value Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(2).Value Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "1"
        ElseIf opSitDecl(3).Value Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "2"
        End If

        RegDirf01.Dir01NroRecibo = txNroRecibo.Text ' Número de Recibo da Declaração (AAAA.BBBB.CCCC.DDDD.EEEE)

        RegDirf01.Dir01CpfResp = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)     ' CPF de quem será o responsável (Até 11 deígitos)
        RegDirf01.Dir01NomeResp = Strings.Left(txNomeResp.Text, 60)       ' Nome de quem será o responsável (Até 60 dígitos)
        RegDirf01.Dir01DDDResp = Strings.Left(dddTelefResp, 2)            ' DDD do telofone do responsável  (Até 2 dígitos)
        RegDirf01.Dir01TelefoneResp = Strings.Left(nroTelefResp, 9)       ' Telefone do Responsável (Até 9 dígitos)
        RegDirf01.Dir01RamalResp = Strings.Left(txRamalResp.Text, 6)      ' Ramal do Telefone do Responsável (Até 6 dígitos)
        RegDirf01.Dir01FaxResp = Strings.Left(nrofaxResp, 9)              ' Telefone FAX do Responsável (Até 9 dígitos)
        RegDirf01.Dir01E_mailResp = Strings.Left(txEmailResp.Text, 50)    ' E-mail do Responsável (Até 50 dígitos)

        '       COMEÇA AQUI A GERAÇÃO DO READ-1-0  TIPO  "DIRF"
        RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
        ' Every field, the last one included, is closed by a pipe, as in
        ' "Dirf|2016|2015|N|receipt|L35QJS2|".
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|" & "L35QJS2" & "|"

        ' A failed write stops generation before the next line is built.
        nErro = fGravaDirf(RegDirf01Tx)
        If nErro = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        ' CPF, name, area code and phone go out as stored; extension, fax and e-mail are trimmed.
        RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp

        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)

        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"

        nErro = fGravaDirf(RegDirf01Tx)
        If nErro = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        ' The individual-declarant line holds the CNPJ, the name, a fixed "N", and then S/N flags
        ' for the two check boxes and for whether an event type exists.
        If RegDirf01.Dir01TpDecl = "1" Then
            RegDirf01Tx = "DECPF|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|" & "N"

            If chkIdTitServNotasRegistros.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If chkIdPlanoPrivAssistSaude.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            ' The event date is rewritten as yyyymmdd, so 5 March 2015 becomes 20150305. An
            ' invalid or empty date leaves an empty field.
            If VBLibrary.VB6Methods.IsDate6(Me.txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = VB.Year(Me.txeDataEvento.FormattedText) & VBLibrary.VB6Methods.Format6(VB.Month(Me.txeDataEvento.FormattedText), "0#", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Day(Me.txeDataEvento.FormattedText), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If

            ' Only this line carries the event type; the DECPJ line stops at the event date.
            If Trim(RegDirf01.Dir01TipoEvento) = "" Then
                RegDirf01Tx = RegDirf01Tx & "|"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
            End If

        Else
            ' The company line holds the CNPJ, name, organ code, the CPF of the person responsible
            ' for the establishment, the S/N flags, then the event flag and date.
            RegDirf01Tx = "DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp

            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst

            If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            ' These three fields are always sent as "N" whatever the form shows.
            RegDirf01Tx = RegDirf01Tx & "|" & "N"           ' inibe parceiro. (retorno inibido pela RF)
            RegDirf01Tx = RegDirf01Tx & "|" & "N"           ' inibe parceiro. (retorno inibido pela RF)
            RegDirf01Tx = RegDirf01Tx & "|" & "N"           ' inibe parceiro. (retorno inibido pela RF)

            If chkIdPlanoPrivAssistSaude.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            If chkIdPagtosRefCopa.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            If chkIdPagtosRefOlimpiada.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            If VBLibrary.VB6Methods.IsDate6(Me.txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = VB.Year(Me.txeDataEvento.FormattedText) & VBLibrary.VB6Methods.Format6(VB.Month(Me.txeDataEvento.FormattedText), "0#", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Day(Me.txeDataEvento.FormattedText), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If

        End If

        ' The closing pipe makes the third line end in "|" like the first two.
        RegDirf01Tx = RegDirf01Tx & "|"        ' COLOCADO NO FINAL "|" PARA ATENDER ATT'c'
        nErro = fGravaDirf(RegDirf01Tx)
        If nErro = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If


        fGeraReg1 = 0
        Exit Function

L0:
        ' The message names the full CNPJ so the failing declarant can be identified.
        nErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
        Select Case nErro
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGeraReg1 = -1
    End Function
    ''' <summary>
    ''' Returns the trimmed text with each listed punctuation character replaced by a space, so the
    ''' result is as long as the trimmed input. Letters, digits, accented characters, quotes and
    ''' existing spaces are kept. For example, "S.A." becomes "S A ", whose final space is added
    ''' after trimming, and an empty input returns "".
    ''' </summary>
    Public Function fElimEsp(ByRef ptexto As Object) As String
        Dim i As Short
        Dim TextoAux As String
        Dim Simbolo As String
        Dim Sresposta As String

        i = 1
        TextoAux = Trim(CStr(ptexto))
        Sresposta = ""
        ' Mid returns "" once i passes the last character, which ends the loop.
        Do While Mid(TextoAux, i, 1) <> ""

            Simbolo = Mid(TextoAux, i, 1)

            Select Case Simbolo

                Case ",", "."
                    Sresposta = Sresposta & " "
                Case ";", ":"
                    Sresposta = Sresposta & " "
                Case "?", "<"
                    Sresposta = Sresposta & " "
                Case ">", "/"
                    Sresposta = Sresposta & " "
                Case "|", "\"
                    Sresposta = Sresposta & " "
                Case "!", "@"
                    Sresposta = Sresposta & " "
                Case "#", "$"
                    Sresposta = Sresposta & " "
                Case "%", "&"
                    Sresposta = Sresposta & " "
                Case "*"
                    Sresposta = Sresposta & " "
                Case "(", ")"
                    Sresposta = Sresposta & " "
                Case "-", "_"
                    Sresposta = Sresposta & " "
                Case "+", "="
                    Sresposta = Sresposta & " "
                Case "§"
                    Sresposta = Sresposta & " "
                Case "[", "]"
                    Sresposta = Sresposta & " "
                Case "{", "}"
                    Sresposta = Sresposta & " "

                Case Else
                    Sresposta = Sresposta & Simbolo

            End Select

            i = i + 1

        Loop

        fElimEsp = Sresposta
    End Function
End Class
