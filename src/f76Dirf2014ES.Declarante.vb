' Builds parts of a pipe-delimited DIRF declaration from this form's option buttons, check boxes
' and text boxes, together with form-level values such as filialCGCCompleto, tipoFilial,
' nomeFilial, dtInicio and DtFinal, which must be set before these routines run. fGeraReg1 copies
' those inputs into the shared RegDirf01 structure. It then hands three records in turn to
' fGravaDirf: a Dirf header, a RESPO responsible line and a DECPF or DECPJ declarant line, and it
' stops with -1 at the first failed write. fCargaDedDep fills the shared monthly array vtDedDep
' with the per-dependent deduction from rubric 051. The remaining handlers open the rubric-group
' picklist or the special report form, and fElimEsp blanks punctuation out of text.
Partial Friend Class f76Dirf2014ES
    Inherits VBLibrary.VB6Form

#Region "txeAnoRef - txeAnoRef_GotFocus()"
#Region "txeAnoRef - txeAnoRef_LostFocus()"
#End Region
#End Region
#Region "chkIdPlanoPrivAssistSaude"

#End Region
#Region "chkIdTitServNotasRegistros"
#End Region
#Region "chkIdSocioOstensivo"
#End Region
#Region "chkIdPagtosRefCopa"
#End Region
#Region "txNroRecibo"
#End Region
#Region "txeCPF"

#End Region
#Region "txEmailResp"

#End Region
#Region "txRamalResp"

#End Region
#Region "txNomeResp"

#End Region
#Region "txeDataEvento"

#End Region
#Region "txeCpfRespEst - txeCpfRespEst_GotFocus()"
#Region "txeCpfRespEst - txeCpfRespEst_LostFocus()"
#End Region
#End Region
#Region "CRIAÇÃO DOS PICKLIST - PL(s)"
#End Region
    Private Sub cmdPLst_Click(ByRef Index As Short)
        ' --- Variaveis de trabalho ---------------------------------------------------------------
        ' (nenhuma)
        ' --- Faz a chamada do picklist pesquisado ------------------------------------------------
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' --- Configura e dispara a pesquisa ------------------------------------------------------
        PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
        PL1.Tipo = CRPLst80.crEnumTipoPickList.PickList
        PL1.Indice = Index
        ' Only Index 4 gets a title, columns and a query; any other index reaches PL1.Ativa with
        ' just the connection, type and index set above.
        Select Case Index
            Case 4
                PL1.Tipo = CRPLst80.crEnumTipoPickList.PickList
                PL1.Titulo = "Grupos de Rubricas" ' Titulo principal do picklist
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                ' Sql carries only the table and filter, and SqlOrdCod carries the ordering
                ' separately. Single quotes in the company code are doubled, so A'B is sent as
                ' A''B.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"  ' Codigo da Empresa Origem dos dados
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC" ' Outros Parametros
        End Select
        PL1.Ativa()
    End Sub
    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' FormChamador is set to 1 before Show, so the value is already in place when the report
        ' form is displayed.
        f76DirfEspImp.FormChamador = 1
        f76DirfEspImp.Show(0, Nothing)
        Me.Refresh()
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub
    ''' <summary>
    ''' Returns 0 when all twelve months of vtDedDep end with a nonzero deduction. Returns -1 when a
    ''' month stays empty (after showing message 294) or when an error is neither retried nor
    ''' skipped.
    ''' </summary>
    Private Function fCargaDedDep() As Object
        'IMPORTANTE: DEPENDENTES - SOMENTE RUBRICA 051 - NAO INCIDE IRF, NAO E REDUTOR DE BASE, NAO COMP PREV
        'Dedução por Dependente
        Dim Sql As String = ""
        Dim RdoRub As ADODB.Recordset
        Dim iRetorno As Short
        Dim X As Short, I As Short
        Dim j As Short
        On Error GoTo TrataErro
        ' Index 0 is unused; months 1 to 12 start at zero, and zero marks a month that no rule has
        ' filled yet.
        ReDim vtDedDep(12)
        For j = 1 To 12
            vtDedDep(j) = 0
        Next j
        ' Selects the company's enabled rubric 051 rows already in force by DtFinal, newest start
        ' date first; that order lets the newest rate claim the later months before older rows
        ' fill the earlier ones.
        Sql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
        Sql = Sql & " AND rfxCodigoRubrica=051"
        Sql = Sql & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND rfxHabilitado='1'"
        Sql = Sql & " ORDER BY rfxDtInicioVigencia DESC"
        RdoRub = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        If Not RdoRub.EOF Then
            Do While Not RdoRub.EOF
                ' Dates are compared as yyyy/mm/dd strings, which sort like the dates because
                ' every part is zero-padded. A row starting before dtInicio covers from January,
                ' otherwise from its own start month.
                If VBLibrary.VB6Methods.Format6(RdoRub.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd") _
                    < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd") Then
                    I = 1
                Else
                    I = Month(RdoRub.Fields("rfxDtInicioVigencia").Value)
                End If
                ' Months are filled backwards from December, skipping those already set. With rows
                ' starting 2014-04-01 at 100 and 2013-01-01 at 90 and dtInicio 2014-01-01, the
                ' first fills April to December with 100 and the second fills only January to
                ' March with 90.
                For X = 12 To I Step -1
                    If vtDedDep(X) = 0 Then
                        vtDedDep(X) = CR77Lib.oLib.CR_fFormataValor(RdoRub.Fields("rfxValor").Value)
                    End If
                Next X
                RdoRub.MoveNext()
                VBLibrary.VB6Methods.DoEvents6()
            Loop
        End If
        fCargaDedDep = 0
        ' A month still at zero had no rule covering it; the first one found shows message 294 and
        ' fails the whole load.
        For j = 1 To 12
            If vtDedDep(j) = 0 Then
                iRetorno = CR77Lib.oErr.CR_Msg(294, 64, "Crítica")
                fCargaDedDep = -1
                Exit For
            End If
        Next j
Libera:
        ' Reached after the month check and from the error handler, so the recordset is closed on
        ' both paths out.
        If Not RdoRub Is Nothing Then
            RdoRub.Close()
        End If
        RdoRub = Nothing
        Exit Function
TrataErro:
        iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Dedução por Dependente")
        ' 4 retries the failing statement and 5 skips it. Any other answer returns -1 and goes
        ' through Libera to close the recordset.
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fCargaDedDep = -1
        Resume Libera
    End Function
    ''' <summary>
    ''' Returns 0 when all three records are written. Returns -1 when fGravaDirf reports -1 or when
    ''' an error is neither retried nor skipped.
    ''' </summary>
    Private Function fGeraReg1() As Short
        Dim X As Short
        On Error GoTo TrataErro
        RegDirf01.Dir01Cgc = filialCGCCompleto
        RegDirf01.Dir01AnoRet = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        ' Option 0 writes N and option 1 writes S; with neither selected, the flag is taken from
        ' vtSitEst for the branch number held in oDrf.
        If opSitEst(0).Value = True Then  'Situação Especial - Inexistente
            RegDirf01.Dir01SEI = "N"
        ElseIf opSitEst(1).Value = True Then  'Situação Especial - Sucessora (SEI)
            RegDirf01.Dir01SEI = "S"
        Else
            RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)  'Situação Especial - Nenhum destes últimos
        End If
        If opSitDecl(0).Value = True Then  'Situação da Declaração - Normal
            RegDirf01.Dir01Decl = "1"
        Else
            RegDirf01.Dir01Decl = "2"
        End If

        ' The input code is inverted for the file: a company or branch type of 1 becomes declarant
        ' type 2 (PJ), and any other value becomes 1 (PF). For example, tipoFilial "1" under
        ' branch processing gives "2".
        If opTpProc(0).Value = True Then  'Processamento - Eletrônico - EMPRESA
            If Trim(sTpEmpresa) = "1" Then
                RegDirf01.Dir01TpDecl = "2"  'É PJ
            Else
                RegDirf01.Dir01TpDecl = "1"  'É PF
            End If
        Else  'Processamento - Eletrônico - FILIAL
            If Trim(tipoFilial) = "1" Then
                RegDirf01.Dir01TpDecl = "2"  'É PJ
            Else
                RegDirf01.Dir01TpDecl = "1"  'É PF
            End If
        End If

        ' The code written is the selected option's own index; only indexes 0 to 4 and 8 are
        ' checked, and with none selected the field keeps whatever RegDirf01 already held.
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

        ' The reference year is the entered year plus one, padded to four digits, so 2013 gives
        ' 2014.
        RegDirf01.Dir01AnoRef = VBLibrary.VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000")
        If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            RegDirf01.Dir01IdSocioOst = "0"
        Else
            RegDirf01.Dir01IdSocioOst = "1"
        End If

        If opTpProc(0).Value = True Then  'Processamento - Eletrônico - EMPRESA
            RegDirf01.Dir01NomEmp = Strings.Left(CR77LibLogin.HSIS.NomeEmpresa, 60)
        Else  'Filial
            RegDirf01.Dir01NomEmp = Strings.Left(nomeFilial, 60)
        End If

        If opTpProc(0).Value = True Then  'Processamento - Eletrônico - EMPRESA
            RegDirf01.Dir01CpfRespEst = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        Else  'Filial
            ' A branch of type 1 gets cpfRespCNPJ padded with leading zeros to 11 digits; any
            ' other branch gets 11 spaces.
            If tipoFilial = "1" Then  'A filial é PJ - ESTABELECIMENTO
                RegDirf01.Dir01CpfRespEst = VBLibrary.VB6Methods.Format6(cpfRespCNPJ, "00000000000")
            Else 'A filial é PF
                RegDirf01.Dir01CpfRespEst = Space(11)
            End If
        End If

        ' Normal leaves date and event type blank, and the rectifying option keeps the date with
        ' no type. The next two options write type 1 or 2. With no option matched, both fields
        ' keep their previous values.
        If opSitDecl(0).Value = True Then  'Situação da Declaração - Normal
            RegDirf01.Dir01DataEvento = Space(8)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(1).Value = True Then  'Situação da Declaração - Retificadora
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(2).Value = True Then  'Situação da Declaração - Tipo Evento - Cisão
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "1"
        ElseIf opSitDecl(3).Value = True Then  'Situação da Declaração - Tipo Evento - Fusão
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "2"
        End If

        RegDirf01.Dir01NroRecibo = txNroRecibo.Text

        RegDirf01.Dir01CpfResp = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        ' Responsible-person fields are cut to fixed maximum lengths (60, 2, 9, 6, 9 and 50
        ' characters) before being joined into the RESPO record.
        RegDirf01.Dir01NomeResp = Strings.Left(txNomeResp.Text, 60)
        RegDirf01.Dir01DDDResp = Strings.Left(dddTelefResp, 2)
        RegDirf01.Dir01TelefoneResp = Strings.Left(nroTelefResp, 9)
        RegDirf01.Dir01RamalResp = Strings.Left(txRamalResp.Text, 6)
        RegDirf01.Dir01FaxResp = Strings.Left(nrofaxResp, 9)
        RegDirf01.Dir01E_mailResp = Strings.Left(txEmailResp.Text, 50)


        'REGISTRO 1 GERADO PARA TODOS OS ORGAOS (EMP ELET E NAO ELET)
        RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
        ' The header ends with the trimmed receipt number, a fixed literal and a closing pipe,
        ' after the reference year, calendar year and special-situation flag.
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|M1LB5V2|"
        ' Each record is written as soon as it is built; a -1 from fGravaDirf stops generation, so
        ' no later record follows a failed one.
        X = fGravaDirf(RegDirf01Tx)
        If X = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        'REGISTRO 2 - RESPONSÁVEL PELO PREENCHIMENTO
        RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
        ' Ramal, fax and e-mail are trimmed, while CPF, name, DDD and phone are written exactly as
        ' stored.
        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"
        X = fGravaDirf(RegDirf01Tx)
        If X = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        'REGISTRO 3 - DECLARANTE
        If RegDirf01.Dir01TpDecl = "1" Then  'PF
            ' The PF layout is branch CGC, name and a fixed N. These are followed by S/N flags for
            ' notary services, private health plan and whether an event type is set, then the
            ' event date and type.
            RegDirf01Tx = "DECPF|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|N"
            If chkIdTitServNotasRegistros.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If chkIdPlanoPrivAssistSaude.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            ' The date written is recomputed from the text box whenever it parses as a date, even
            ' under the Normal situation, and formatted as yyyymmdd, so 5 March 2014 becomes
            ' 20140305. An unparseable date writes an empty field.
            If VBLibrary.VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = Year((txeDataEvento.FormattedText)) _
                    & VBLibrary.VB6Methods.Format6(Month(txeDataEvento.FormattedText), "0#") & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(txeDataEvento.FormattedText), "0#")
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) = "" Then
                RegDirf01Tx = RegDirf01Tx & "|"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
            End If
        Else 'PJ
            ' The PJ layout is CGC, name, organ code, responsible CPF, partner flag, three fixed N
            ' flags, health-plan and payments flags, event flag and event date. Unlike the PF
            ' line, no event type is appended.
            RegDirf01Tx = "DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst
            If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            RegDirf01Tx = RegDirf01Tx & "|N"  'ID-LIVRO-CAIXA
            RegDirf01Tx = RegDirf01Tx & "|N"  'ID-AFAST-ESTUDO-EXT
            RegDirf01Tx = RegDirf01Tx & "|N"  'ID-AFAST-MISSÃO-DIPLOM
            If chkIdPlanoPrivAssistSaude.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If chkIdPagtosRefCopa.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|N"
            End If
            If VBLibrary.VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = Year(txeDataEvento.FormattedText) & VBLibrary.VB6Methods.Format6(Month(txeDataEvento.FormattedText), "0#") & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(txeDataEvento.FormattedText), "0#")
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
        End If
        ' This closing pipe is shared by both layouts, so every declarant record ends with |.
        RegDirf01Tx = RegDirf01Tx & "|"
        X = fGravaDirf(RegDirf01Tx)
        If X = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If
        Exit Function
TrataErro:
        ' --- Trata possíveis erros na execução da function ---------------------------------------
        X = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
        ' These are the same retry (4) and skip (5) answers as in fCargaDedDep; any other answer
        ' ends the function with -1.
        Select Case X
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg1 = -1
    End Function
    ' --- Substitui caracteres especiais por espaço nas String’s  ----------------------------------
    Function fElimEsp(ByRef ptexto As Object) As String
        Dim i As Short
        Dim lTexto, caracter, lNovoTexto As String
        i = 1
        lTexto = Trim(ptexto)
        lNovoTexto = ""
        caracter = ""
        ' Walks the trimmed text one character at a time until Mid returns an empty string past
        ' the end. Each listed mark becomes one space and everything else, accented letters
        ' included, is kept, so length is preserved and runs are not collapsed: "A.B-C" becomes "A
        ' B C", and "a, b" becomes "a  b".
        Do Until Mid(lTexto, i, 1) = ""
            caracter = Mid(lTexto, i, 1)
            Select Case caracter
                Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*"
                    lNovoTexto = lNovoTexto & " "
                Case "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
                    lNovoTexto = lNovoTexto & " "
                Case Else
                    lNovoTexto = lNovoTexto & caracter
            End Select
            i = i + 1
        Loop
        fElimEsp = lNovoTexto
    End Function
End Class
