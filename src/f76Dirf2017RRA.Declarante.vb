' Builds parts of a DIRF RRA declaration from this form: a pick list of rubric groups, a button
' that opens a companion print form, a monthly per-dependent deduction table, the identification
' records, and a punctuation cleaner. fCargaDedDep fills the form-level vtDedDep array from
' RUBRICA_FIXA for the period from dtInicio to DtFinal, and returns -1 when any month has no
' value. fGeraReg1 copies option buttons, check boxes and text boxes into RegDirf01. It then
' passes three pipe-delimited lines to fGravaDirf in order: Dirf, RESPO, and either DECPF or
' DECPJ. It stops at the first -1. Both functions send runtime errors to
' CR77Lib.oErr.CR_TrataErros, whose result chooses between retrying, skipping and failing.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CRLib80
Imports VBLibrary
Partial Class f76Dirf2017RRA

	Inherits VBLibrary.VB6Form

	''' <summary>
	''' Sets up the shared pick list PL1 with the login database class and connection and the
	''' clicked index, then opens it. Only index 4 gets a title, fields and a query; any other index
	''' opens it with just the common settings.
	''' </summary>
	Private Sub cmdPLst_Click(ByRef Index As Short)

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

		PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
		PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
		PL1.Tipo = CRPLst80.crEnumTipoPickList.crPickList_Nivel1
		PL1.Indice = Index

        Select Case Index

            Case 4
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crPickList_Nivel1
                PL1.Titulo = "Grupos de Rubricas"
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                ' The query text starts at the table name and keeps only groups of the rubric
                ' company. Each single quote in the company code is doubled so it stays inside the
                ' SQL literal.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"

        End Select
		PL1.Ativa()
    End Sub
    Private Sub cmdRelEsp_Click() _
        Handles cmdRelEsp.Click

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' The value is set before Show so it is already in place when the print form opens.
        ' Show(0, ...) opens the form modeless, so the pointer is restored straight away.
        My.Forms.f76DirfEspRRAImp.FormChamador = 1

        My.Forms.f76DirfEspRRAImp.Show(0, Nothing)

        Me.Refresh()

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    End Sub

    'Carrega Tabela de Deduções por número de dependente do ano de apuração
    Private Function fCargaDedDep() As Object

        ' Fills vtDedDep(1..12) with the per-dependent deduction in force in each month and
        ' returns 0. It returns -1 when a month is left empty or when an error is neither retried
        ' nor skipped. Slot 0 of the 13-slot array is not used.
        Dim strSql As String = ""

        On Error GoTo DedDepErr

        ' Every month starts at zero, which the loop below reads as not yet filled, so a stored
        ' value of zero would also count as missing.
        ReDim vtDedDep(12)

        For i As Short = 1 To 12
            vtDedDep(i) = 0
        Next

        strSql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"

        ' Only enabled rows of rubric 051 whose validity starts on or before DtFinal qualify, and
        ' the newest comes first.
        strSql = strSql & " AND rfxCodigoRubrica=051"

        strSql = strSql & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)

        strSql = strSql & " AND rfxHabilitado='1'"

        strSql = strSql & " ORDER BY rfxDtInicioVigencia DESC"

        Dim rsTemp As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(strSql, , 0)

        If Not rsTemp.EOF Then
            Do While Not rsTemp.EOF

                Dim mes_inicial As Short
                ' Both dates are formatted as yyyy/mm/dd text so that string comparison follows
                ' calendar order. A row already in force before dtInicio covers the year from
                ' January; a row starting inside the year covers it from its own month.
                If VB6Methods.Format6(rsTemp.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    mes_inicial = 1
                Else
                    mes_inicial = Month(rsTemp.Fields("rfxDtInicioVigencia").Value)
                End If
                ' Walking from December down to the start month and writing only empty slots lets
                ' the newest row, read first, keep its months, while older rows fill only the
                ' earlier ones. Example: a row starting April 2017 with value A and one from 2016
                ' with value B give A for months 4 to 12 and B for months 1 to 3.
                For i As Short = 12 To mes_inicial Step -1
                    If vtDedDep(i) = 0 Then
                        vtDedDep(i) = CR77Lib.oLib.CR_fFormataValor(rsTemp.Fields("rfxValor").Value)
                    End If
                Next
                rsTemp.MoveNext()
                ' Lets the form process pending events while the rows are read.
                VB6Methods.DoEvents6()
            Loop
        End If

        fCargaDedDep = 0

        ' A month still at zero means no row covered it, so message 294 is shown once and the
        ' function returns -1.
        For i As Short = 1 To 12
            If vtDedDep(i) = 0 Then
                CR77Lib.oErr.CR_Msg(294, 64, "Crítica")
                fCargaDedDep = -1
                Exit For
            End If
        Next

ExitDedDepFunc:
        ' Reached both on success and from the error handler, so the recordset is closed on either
        ' path.
        If Not rsTemp Is Nothing Then
            rsTemp.Close()
        End If
        rsTemp = Nothing

        Exit Function

DedDepErr:
        ' The handler's result decides what happens: 4 repeats the failing statement, 5 continues
        ' after it, and anything else marks failure and jumps to the cleanup.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Dedução por Dependente")

            Case 4 'TrataErros pede pra gente tentar de novo
                Resume
            Case 5
                Resume Next
            Case Else
                fCargaDedDep = -1
                Resume ExitDedDepFunc

        End Select


    End Function

    '  Gera registro 1 (conteúdo do registro)
    Private Function fGeraReg1() As Short

        ' Returns 0 once the three identification lines are written, or -1 when fGravaDirf fails
        ' or an error ends in failure. RegDirf01 and RegDirf01Tx are not local, so their contents
        ' remain after the call.
        On Error GoTo L0

        RegDirf01.Dir01Cgc = filialCGCCompleto

        RegDirf01.Dir01AnoRet = CRBiblioteca.GetTextBoxValue(txeAnoRef)

        ' Options 0 and 1 force N or S. Otherwise the value comes from vtSitEst at the branch
        ' number held in oDrf.
        If opSitEst(0).Value = True Then

            RegDirf01.Dir01SEI = "N"

        ElseIf opSitEst(1).Value = True Then

            RegDirf01.Dir01SEI = "S"

        Else

            RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)

        End If

        If opSitDecl(0).Value = True Then

            RegDirf01.Dir01Decl = "1"

        Else

            RegDirf01.Dir01Decl = "2"

        End If
        ' The type comes from sTpEmpresa when opTpProc(0) is set and from tipoFilial otherwise. A
        ' type of 1 gives 2 and anything else gives 1. Dir01TpDecl later chooses between the DECPF
        ' and DECPJ lines.
        If opTpProc(0).Value = True Then

            If Trim(sTpEmpresa) = "1" Then

                'CAIXA
                RegDirf01.Dir01TpDecl = "2"

            Else
                'OUTROS
                RegDirf01.Dir01TpDecl = "1"

            End If

        Else

            If Trim(tipoFilial) = "1" Then
                'CAIXA
                RegDirf01.Dir01TpDecl = "2"

            Else
                'OUTROS
                RegDirf01.Dir01TpDecl = "1"

            End If

        End If

        ' If none of the listed options is selected, Dir01IdOrgaoFederal keeps whatever value it
        ' already had.
        If opNatDecl(0).Value = True Then

            RegDirf01.Dir01IdOrgaoFederal = "0"

        ElseIf opNatDecl(1).Value = True Then

            RegDirf01.Dir01IdOrgaoFederal = "1"

        ElseIf opNatDecl(2).Value = True Then

            RegDirf01.Dir01IdOrgaoFederal = "2"

        ElseIf opNatDecl(3).Value = True Then

            RegDirf01.Dir01IdOrgaoFederal = "3"

        ElseIf opNatDecl(4).Value = True Then

            RegDirf01.Dir01IdOrgaoFederal = "4"

        ElseIf opNatDecl(8).Value = True Then

            RegDirf01.Dir01IdOrgaoFederal = "8"

        End If

        ' This is the text box year plus one, zero-padded to four digits: 2016 gives 2017. Val
        ' returns 0 for non-numeric text, which gives 0001.
        RegDirf01.Dir01AnoRef = VB6Methods.Format6(CStr(Val(CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)


        '  campo a ser incluído após a liberação da operacionalização
        '  da presença de sócio ostensivo (códigos 18, 19 e 20)
        If chkIdSocioOstensivo.Value = 0 Then

            RegDirf01.Dir01IdSocioOst = "0"

        Else

            ' Any check box value other than 0, a grayed one included, gives 1 here, while the
            ' record lines below write S only for a value of exactly 1.
            RegDirf01.Dir01IdSocioOst = "1"

        End If
        '  Fim - campo a ser incluído após a liberação da operacionalização

        If opTpProc(0).Value = True Then

            ' Names are cut to 60 characters. The company name is used when opTpProc(0) is set and
            ' the branch name otherwise.
            RegDirf01.Dir01NomEmp = Strings.Left(CR77LibLogin.HSIS.NomeEmpresa, 60)

        Else

            RegDirf01.Dir01NomEmp = Strings.Left(nomeFilial, 60)

        End If

        If opTpProc(0).Value = True Then

            RegDirf01.Dir01CpfRespEst = CRBiblioteca.GetTextBoxValue(txeCpfRespEst)

        Else

            ' Outside opTpProc(0), only branch type 1 gets a responsible CPF: cpfRespCNPJ padded
            ' with zeros to 11 digits. Other branches get 11 spaces.
            If tipoFilial = "1" Then
                RegDirf01.Dir01CpfRespEst = VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0)
            Else
                RegDirf01.Dir01CpfRespEst = Space(11)
            End If


        End If

        ' Situation 0 leaves the event date and type blank. Situations 1 to 3 take the date from
        ' txeDataEvento, with an event type of blank, 1 or 2 respectively.
        If Me.opSitDecl(0).Value = True Then

            RegDirf01.Dir01DataEvento = Space(8)
            RegDirf01.Dir01TipoEvento = Space(1)

        ElseIf Me.opSitDecl(1).Value = True Then

            RegDirf01.Dir01DataEvento = CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf Me.opSitDecl(2).Value = True Then

            RegDirf01.Dir01DataEvento = CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "1"
        ElseIf Me.opSitDecl(3).Value = True Then
            RegDirf01.Dir01DataEvento = CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "2"
        End If

        RegDirf01.Dir01NroRecibo = txNroRecibo.Text

        RegDirf01.Dir01CpfResp = CRBiblioteca.GetTextBoxValue(txeCPF)
        RegDirf01.Dir01NomeResp = Strings.Left(txNomeResp.Text, 60)
        ' Contact fields are cut to fixed widths: DDD 2, phone and fax 9, extension 6, e-mail 50.
        RegDirf01.Dir01DDDResp = Strings.Left(dddTelefResp, 2)
        RegDirf01.Dir01TelefoneResp = Strings.Left(nroTelefResp, 9)
        RegDirf01.Dir01RamalResp = Strings.Left(txRamalResp.Text, 6)
        RegDirf01.Dir01FaxResp = Strings.Left(nrofaxResp, 9)
        RegDirf01.Dir01E_mailResp = Strings.Left(txEmailResp.Text, 50)


        '  Começa a gravar o registro
        '  Registro 01 - Identificação da declaração

        Dim lret As Short
        ' The header holds the incremented year before the text box year, then the SEI flag, the
        ' trimmed receipt number and a fixed literal, and ends with a pipe.
        RegDirf01Tx = ("Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI)


        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|Q84FV63|"

        ' Each line goes to fGravaDirf as soon as it is built. A -1 ends the function, so no later
        ' line is written.
        lret = fGravaDirf(RegDirf01Tx)
        If lret = -1 Then
            fGeraReg1 = lret
            Exit Function
        End If


        '  Registro 02
        '  Responsáveis pela informação

        RegDirf01Tx = ("RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp)

        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)

        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"

        lret = fGravaDirf(RegDirf01Tx)
        If lret = -1 Then
            fGeraReg1 = lret
            Exit Function
        End If
        '  Registro 03 (Incluída)
        If RegDirf01.Dir01TpDecl = "1" Then
            ' The DECPF layout holds the CNPJ, the name and a fixed N. It is followed by S/N flags
            ' for three check boxes and for whether an event type is present.
            RegDirf01Tx = ("DECPF|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|" & "N")

            If Me.chkIdTitServNotasRegistros.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            If Me.chkIdPlanoPrivAssistSaude.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            If Me.chkIdSocioOstensivo.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If


            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            ' The date is read again from the formatted text and rewritten as yyyymmdd,
            ' overwriting Dir01DataEvento: 5 March 2017 becomes 20170305. An invalid or empty date
            ' leaves the field empty.
            If VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = VB.Year(CDate(txeDataEvento.FormattedText)) & _
                                                    VB6Methods.Format6(VB.Month(CDate(txeDataEvento.FormattedText)), "0#", 0, 0) & VB6Methods.Format6(VB.Day(CDate(txeDataEvento.FormattedText)), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If

            ' Only this layout carries an event type field, and a blank type gives an empty field.
            If Trim(RegDirf01.Dir01TipoEvento) = "" Then
                RegDirf01Tx = RegDirf01Tx & "|"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
            End If

        Else

            '  Registro 03 (Conteúdo Original)
            RegDirf01Tx = ("DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp)

            ' The DECPJ layout holds the CNPJ, the name, the federal body code, the responsible
            ' CPF and a partner flag, then three fixed N fields. It continues with the health
            ' plan, Olympics payment and Union control flags, the event flag and the date. Unlike
            ' DECPF, it has no event type field.
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal

            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst


            If Me.chkIdSocioOstensivo.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            'COMITÊ BOLSA FAMÍLIA
            RegDirf01Tx = RegDirf01Tx & "|" & "N"

            ' Pagamentos a Judiciário relativos a trabalho não assalariado
            RegDirf01Tx = RegDirf01Tx & "|" & "N"

            'Fundos de investimento imobiliários
            RegDirf01Tx = RegDirf01Tx & "|" & "N"

            If Me.chkIdPlanoPrivAssistSaude.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If Me.chkIdPagtosRefOlimpiada.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If Me.chkEntContrlUniao.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"

            End If
            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If

            If VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = VB.Year(CDate(txeDataEvento.FormattedText)) & _
                                                    VB6Methods.Format6(VB.Month(CDate(txeDataEvento.FormattedText)), "0#", 0, 0) & VB6Methods.Format6(VB.Day(CDate(txeDataEvento.FormattedText)), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If

        End If

        ' Both layouts end with a closing pipe after their last field.
        RegDirf01Tx = RegDirf01Tx & "|"

        lret = fGravaDirf(RegDirf01Tx)
        If lret = -1 Then
            fGeraReg1 = lret
            Exit Function
        End If


        fGeraReg1 = 0
        Exit Function

L0:
        ' Uses the same result codes as fCargaDedDep, but failure returns directly because there
        ' is nothing to close.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)

            Case 4 'TrataErros pede pra gente tentar de novo
                Resume
            Case 5
                Resume Next
            Case Else
                fGeraReg1 = -1
                Exit Function

        End Select

    End Function
    '  Elimina os caracteres especiais de um texto
    Public Function fElimEsp(ByRef ptexto As Object) As String
        ' Returns the trimmed text with each listed punctuation character replaced by one space
        ' and all other characters kept, so the trimmed length is unchanged: "A.B-C" gives "A B
        ' C". The pipe is in the list; it is the separator in the record lines above.
        Dim i As Short
        Dim src As String
        Dim Tmp As String
        Dim letra As String

        i = 1

        src = Trim(CStr(ptexto))
        Tmp = ""
        letra = ""

        ' Mid returns an empty string once i passes the end, which ends the loop. The GoTo skips
        ' adding the original character.
        Do While Mid(src, CInt(i), 1) <> ""
            letra = Mid(src, CInt(i), 1)

            Select Case letra

                Case ",", ".", ";", ":", "?", "<", ">", "/", "\", "|", "!", "@", "#", "$", "%", "&", "*"
                    Tmp = Tmp & " "
                    GoTo PROXI

                Case "(", ")", "-", "+", "_", "=", "§", "[", "]", "{", "}"
                    Tmp = Tmp & " "
                    GoTo PROXI

                Case Else

            End Select

            Tmp = Tmp & letra
PROXI:
            i = i + 1
        Loop

        fElimEsp = Tmp

    End Function

End Class
