' Builds the opening lines of a pipe-delimited text file from the form's controls and shared
' fields. It also loads month-by-month dependent-deduction values, sets up a picklist of rubric
' groups, opens a special report form, and replaces punctuation with spaces. fGeraReg1 fills the
' shared RegDirf01 record and reuses RegDirf01Tx as a buffer for three lines, which it passes to
' fGravaDirf in a fixed order: the "Dirf" header, the "RESPO" line, then one "DECPF" or "DECPJ"
' line. Each step stops at the first failed write and returns -1. fCargaDedDep fills the shared
' vtDedDep array and returns -1 when any month is left without a value.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports ADODB
Partial Friend Class f76Dirf2016RRA
	Inherits VBLibrary.VB6Form


    ''' <summary>
    ''' Points the shared picklist PL1 at the current database and stores the button index. Only
    ''' index 4 gets a title, fields and query, so any other index activates PL1 with just the
    ''' connection and type set.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        'Prepara a Picklist...

        PL1.DBClasse = HSIS.BDClasse
        PL1.DBConexao = HSIS.BDConexao
        PL1.Tipo = CRPLst80.crEnumTipoPickList.crNormal

        PL1.Indice = Index
        Select Case Index
            'Grupo de Rubricas
            Case 4
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crNormal
                PL1.Titulo = "Grupos de Rubricas"
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                ' Single quotes in the company code are doubled so the value stays inside the SQL
                ' string literal.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
        End Select

        PL1.Ativa()
	End Sub

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        With f76DirfEspRRAImp
            .FormChamador = 1
            .Show(0, Nothing)
        End With
        Me.Refresh()
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    ''' <summary>
    ''' Fills vtDedDep(1) to vtDedDep(12) with the value in force for each month. Returns 0 when
    ''' every month has a value, and -1 when a month stays at zero or an error is not retried.
    ''' </summary>
    Private Function fCargaDedDep() As Object
        'Carrega as Rubricas Fixas de Dedução por Dependentes
        On Error GoTo Erro

        Sql = ""
        ' The array gets bounds 0 to 12; only indexes 1 to 12 are used, so each month number is
        ' its own index.
        ReDim vtDedDep(12)
        Dim i As Short
        Dim mes As Short
        Dim rRecordSet As Recordset

        For i = 1 To 12
            vtDedDep(i) = 0
        Next

        Sql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
        Sql = Sql & " AND rfxCodigoRubrica=051"
        Sql = Sql & " AND rfxDtInicioVigencia<=" & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND rfxHabilitado='1'"
        ' Newest-first order matters because the loop only fills months that are still zero. For
        ' example, a record starting in March with 200 fills months 3 to 12. An older record
        ' starting before dtInicio, with 150, then fills only months 1 and 2.
        Sql = Sql & " ORDER BY rfxDtInicioVigencia DESC"
        rRecordSet = HSIS.BDConexao.Execute(Sql)
        If Not rRecordSet.EOF Then
            Do While Not rRecordSet.EOF
                ' Both dates are formatted as yyyy/mm/dd strings, so the string comparison follows
                ' date order. A record that started before dtInicio applies from January;
                ' otherwise it applies from its own start month.
                If VB6Methods.Format6((rRecordSet.Fields("rfxDtInicioVigencia").Value), "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    mes = 1
                Else
                    mes = Month(rRecordSet.Fields("rfxDtInicioVigencia").Value)
                End If
                For i = mes To 12
                    If vtDedDep(i) = 0 Then
                        vtDedDep(i) = oLib.CR_fFormataValor(rRecordSet.Fields("rfxValor").Value)
                    End If
                Next i
                rRecordSet.MoveNext()
                VB6Methods.DoEvents6()
            Loop
        End If

        ' Any month left at zero shows message 294 and fails the load. The loop variable takes the
        ' message result, and the loop exits right away.
        fCargaDedDep = 0
        For i = 1 To 12
            If vtDedDep(i) = 0 Then
                i = oErr.CR_Msg(294, 64, "Crítica")
                fCargaDedDep = -1
                Exit For
            End If
        Next i

Saida:

        ' Both the normal path and the error path arrive here, so the recordset is closed either
        ' way.
        If Not rRecordSet Is Nothing Then rRecordSet.Close()
        rRecordSet = Nothing
        Exit Function

Erro:
        ' A handler result of 4 retries the failing line, 5 skips it, and any other result makes
        ' the function return -1.
        i = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Carga Dedução por Dependente")
        Select Case i
            Case 4
                Resume
            Case 5
                Resume Next
            Case Else
                fCargaDedDep = -1
                Resume Saida
        End Select
    End Function

    ''' <summary>
    ''' Copies the form's choices into RegDirf01 and writes the three opening lines. Returns 0 on
    ''' success, or -1 when a write fails or an error is not retried.
    ''' </summary>
    Private Function fGeraReg1() As Short
        'GERAÇÃO DO REGISTRO 01
        'Abertura do Arquivo e Gravação da 1a Linha do Arquivo Texto
        On Error GoTo Erro
        Dim i As Short

        RegDirf01.Dir01Cgc = filialCGCCompleto
        RegDirf01.Dir01AnoRet = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        ' Option 0 gives "N" and option 1 gives "S". With neither chosen, the per-branch value in
        ' vtSitEst for oDrf.NroFilial is used.
        If opSitEst(0).Value Then
            RegDirf01.Dir01SEI = "N"
        Else
            If opSitEst(1).Value Then
                RegDirf01.Dir01SEI = "S"
            Else
                RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)
            End If
        End If
        If opSitDecl(0).Value Then '26-01-2010
            RegDirf01.Dir01Decl = "1"
        Else
            RegDirf01.Dir01Decl = "2"
        End If

        ' TpDecl "1" later selects the DECPF line and "2" the DECPJ line. The company-wide choice
        ' checks sTpEmpresa; the branch choice checks tipoFilial.
        If opTpProc(0).Value Then
            If Trim(sTpEmpresa) = "1" Then
                RegDirf01.Dir01TpDecl = "2"
            Else
                RegDirf01.Dir01TpDecl = "1"
            End If

        Else
            If Trim(tipoFilial) = "1" Then
                RegDirf01.Dir01TpDecl = "2" 'EMPREGADOR FILIAL
            Else
                RegDirf01.Dir01TpDecl = "1" 'EMPREGADOR HABILITADO
            End If
        End If

        ' If none of options 0 to 4 or 8 is chosen, Dir01IdOrgaoFederal keeps whatever value it
        ' already held.
        If opNatDecl(0).Value Then '26-01-2010
            RegDirf01.Dir01IdOrgaoFederal = "0" '13-01-09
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

        'Atenção: chkIdSocioOstensivo - Anterior a Dirf2011 => chkIdPrEredeiroPrTrb

        RegDirf01.Dir01AnoRef = VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)

        If chkIdSocioOstensivo.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            RegDirf01.Dir01IdSocioOst = "0"
        Else
            RegDirf01.Dir01IdSocioOst = "1"
        End If

        If opTpProc(0).Value Then
            RegDirf01.Dir01NomEmp = VB.Left(CR77LibLogin.HSIS.NomeEmpresa, 60)
        Else
            RegDirf01.Dir01NomEmp = VB.Left(nomeFilial, 60)
        End If

        If opTpProc(0).Value Then
            RegDirf01.Dir01CpfRespEst = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        Else
            ' For tipoFilial "1" the CPF is zero-padded to 11 digits, so 1234567 becomes
            ' 00001234567. Other branch types send 11 spaces.
            If tipoFilial = "1" Then 'Filial e Filial-sede
                RegDirf01.Dir01CpfRespEst = VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0)
            Else
                RegDirf01.Dir01CpfRespEst = Space(11)
            End If
        End If

        ' Option 0 leaves both event fields blank and option 1 sends only the date. Options 2 and
        ' 3 send the date with event type "1" or "2".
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


        RegDirf01.Dir01NroRecibo = txNroRecibo.Text
        RegDirf01.Dir01CpfResp = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        RegDirf01.Dir01NomeResp = VB.Left(txNomeResp.Text, 60)
        RegDirf01.Dir01DDDResp = VB.Left(dddTelefResp, 2)
        RegDirf01.Dir01TelefoneResp = VB.Left(nroTelefResp, 9)
        RegDirf01.Dir01RamalResp = VB.Left(txRamalResp.Text, 6)
        RegDirf01.Dir01FaxResp = VB.Left(nrofaxResp, 9)
        RegDirf01.Dir01E_mailResp = VB.Left(txEmailResp.Text, 50)

        ' Dir01AnoRef is the entered year plus one, padded to four digits, so 2016 gives 2017. It
        ' comes before the entered year, the SEI flag and the trimmed receipt number.
        RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & _
            RegDirf01.Dir01AnoRet & "|" & _
            RegDirf01.Dir01SEI
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|P49VS72|"
        ' Stopping at the first failed write keeps later lines out of the file.
        i = fGravaDirf(RegDirf01Tx)
        If i = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        ' Extension, fax and e-mail are trimmed; CPF, name, area code and phone number are written
        ' as held.
        RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"
        i = fGravaDirf(RegDirf01Tx)
        If i = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        ' After the CNPJ and name come a fixed N and then S/N flags for the notary, health-plan
        ' and socio checkboxes. These are followed by an event flag, another fixed N, the event
        ' date and the event type, which is left empty when there is none.
        If RegDirf01.Dir01TpDecl = "1" Then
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

            If chkIdSocioOstensivo.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If

            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If

            RegDirf01Tx = RegDirf01Tx & "|N"

            ' The date is rebuilt as yyyymmdd from the parsed text, so 5 March 2016 gives
            ' 20160305. This overwrites the raw value stored earlier.
            If VB6Methods.IsDate6(txeDataEvento.FormattedText) Then 'Data do Evento
                RegDirf01.Dir01DataEvento = CStr(Year(txeDataEvento.FormattedText)) & VB6Methods.Format6(Month(txeDataEvento.FormattedText), "0#", 0, 0) & VB6Methods.Format6(VB.Day(txeDataEvento.FormattedText), "0#", 0, 0)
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
            ' After the CNPJ and name come the nature code and the responsible CPF. Then follow
            ' the socio flag, three fixed N values, the health-plan, Olympic-payment and event
            ' flags, and the event date. Unlike DECPF, this line carries no event type.
            RegDirf01Tx = "DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal '13-01-09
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

            If chkIdPagtosRefOlimpiada.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If

            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If VB6Methods.IsDate6(txeDataEvento.FormattedText) Then 'Data do Evento
                RegDirf01.Dir01DataEvento = CStr(Year(txeDataEvento.FormattedText)) & VB6Methods.Format6(Month(txeDataEvento.FormattedText), "0#", 0, 0) & VB6Methods.Format6(VB.Day(txeDataEvento.FormattedText), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
        End If

        ' Both branches end with a closing pipe before the single write.
        RegDirf01Tx = RegDirf01Tx & "|"
        i = fGravaDirf(RegDirf01Tx)
        If i = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        fGeraReg1 = 0

Saida:
        Exit Function

Erro:
        ' Same retry and skip handling as fCargaDedDep, with the branch CNPJ added to the message
        ' context.
        i = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
        Select Case i
            Case 4
                Resume
            Case 5
                Resume Next
            Case Else
                fGeraReg1 = -1
                Resume Saida
        End Select
    End Function

    ''' <summary>
    ''' Trims the text, then copies it one character at a time, turning each listed punctuation mark
    ''' into a space. For example, "A.B-C" becomes "A B C". Letters, digits and any unlisted
    ''' character are kept, and an empty input returns "".
    ''' </summary>
    Function fElimEsp(ByRef ptexto As Object) As String

        Dim i As Short
        Dim Linha, caracter As String

        i = 1
        Linha = VB.Trim(ptexto)
        caracter = ""
        fElimEsp = ""
        ' Mid returns "" once i passes the last character, which ends the loop.
        While Mid(Linha, i, 1) <> ""
            caracter = Mid(Linha, i, 1)
            Select Case caracter
                Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*", "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
                    fElimEsp = fElimEsp & " "
                Case Else
                    fElimEsp = fElimEsp & caracter
            End Select
            i = i + 1
        End While

    End Function

End Class
