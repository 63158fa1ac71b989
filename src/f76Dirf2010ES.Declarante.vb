' Collects declarant data on the form and turns it into pipe-delimited export records. The
' rubric-group picklist is filtered by P_EmpRubrica, the same company code used to load fixed
' rubric 051 into the month array vtDedDep. fCargaDedDep needs dtInicio and DtFinal set first, and
' it fails if any month from 1 to 12 ends with no value. fGeraReg1 reads the option buttons, check
' boxes and text boxes into the shared RegDirf01 structure. It then writes the Dirf header, RESPO
' and DECPF or DECPJ lines, in that order, through fGravaDirf, and stops at the first failed
' write. fElimEsp is a helper that swaps punctuation for spaces.
Partial Friend Class f76Dirf2010ES
    Inherits VBLibrary.VB6Form


    'Como cada campo que pode ser preenchido tem uma posi«ªo na grade,
    ' e eu n«ªo quero confindir o usu«írio, vou deixar assim
Private Sub cmdPLst_Click(ByRef Index As Short)

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' The picklist gets the application's own database class and open connection, so its query
        ' runs against the same database as the rest of the form.
        PL1.DBClasse = HSIS.BDClasse
        PL1.DBConexao = HSIS.BDConexao

        ' Type and index are set before the Select, so every index reaches Ativa with these
        ' values; only index 4 also gets a title, fields and a query.
        PL1.Tipo = CRPLst80.crEnumTipoPickList.plTabelada
        PL1.Indice = Index
        Select Case Index
            Case 4

                PL1.Tipo = CRPLst80.crEnumTipoPickList.plTabelada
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


    ''' <summary>
    ''' Returns 0 when all twelve months of vtDedDep hold a non-zero value, and -1 when any month is
    ''' left at zero or an error occurs.
    ''' </summary>
    Private Function fCargaDedDep() As Object
On Error GoTo l_Erro

    Dim Sql As String = ""
    Dim i As Short
    Dim ii As Short
    Dim MesIni As Short
    Dim vI As Short
    Dim mrsFixa As ADODB.Recordset

    fCargaDedDep = 0

    ' Slot 0 is unused; months 1 to 12 start at zero, which the loop below reads as "not filled
    ' yet".
    ReDim vtDedDep(12)
    For i = 1 To 12
        vtDedDep(i) = 0
    Next

    'Montagem do sql
    Sql = "SELECT * FROM RUBRICA_FIXA WHERE " & _
          "rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
    ' Nao sei se esta rubrica Ç a correta (051-COMANDO DEDUïO POR DEPENDENTE )???
    Sql = Sql & " AND rfxCodigoRubrica=051"
    ' Only entries already in force by DtFinal are read, newest first, so later entries claim
    ' months before older ones.
    Sql = Sql & " AND rfxDtInicioVigencia<=" & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
    Sql = Sql & " AND rfxHabilitado='1'"
    Sql = Sql & " ORDER BY rfxDtInicioVigencia DESC"

    mrsFixa = HSIS.BDConexao.Execute(Sql)

    If mrsFixa.EOF = 0 Then
        Do While Not mrsFixa.EOF
            ' Both dates are formatted as yyyy/mm/dd, so comparing the strings gives the same
            ' result as comparing the dates; an entry that started before dtInicio covers the year
            ' from January.
            If VBLibrary.VB6Methods.Format6(mrsFixa!rfxDtInicioVigencia, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                MesIni = 1
            Else
                MesIni = Month(mrsFixa!rfxDtInicioVigencia)
            End If
            ' Fills from December back to the start month, touching only empty months. Example:
            ' rows 2010/07 worth 150, then 2009/03 worth 140, with dtInicio in 2010. Months 7 to
            ' 12 get 150, then months 1 to 6 get 140.
            For ii = 12 To MesIni Step -1
                If vtDedDep(ii) = 0 Then
                    vtDedDep(ii) = oLib.CR_fFormataValor(mrsFixa!rfxValor)
                End If
            Next
            mrsFixa.MoveNext()
            ' Yields to the message loop between rows, so the form keeps repainting during a long
            ' read.
            VBLibrary.VB6Methods.DoEvents6()
        Loop
    End If
    

    fCargaDedDep = 0

    ' A month still at zero means no entry covered it; message 294 is shown once and the scan
    ' stops at the first gap.
    For i = 1 To 12
        If vtDedDep(i) = 0 Then
            Call oErr.CR_Msg(294, 64, "Crítica")
            fCargaDedDep = -1
            Exit For
        End If
    Next i

l_Sai:

    ' The recordset is Nothing if the error came before Execute, so it is closed only when it
    ' exists.
    If Not mrsFixa Is Nothing Then mrsFixa.Close()

    mrsFixa = Nothing

    Exit Function

l_Erro:
    ' The handler's answer decides the flow: 4 retries the failing statement, 5 skips it, and any
    ' other answer returns -1 through the cleanup label.
    vI = oErr.CR_TrataErros(Err.Number, ErrorToString(), False, "Carga Dedução por Dependente")
    Select Case vI
        Case 4
            Resume
        Case 5
            Resume Next
    End Select
    fCargaDedDep = -1
    Resume l_Sai

End Function

Private Function fGeraReg1() As Short
On Error GoTo l_Erro

    Dim i As Short

    RegDirf01.Dir01Cgc = filialCGCCompleto
    RegDirf01.Dir01AnoRet = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
    ' Option 0 gives "N" and option 1 gives "S"; otherwise the value comes from vtSitEst for the
    ' current branch number in oDrf.
    If opSitEst(0).Value = True Then
        RegDirf01.Dir01SEI = "N"
    Else
        If opSitEst(1).Value = True Then
            RegDirf01.Dir01SEI = "S"
        Else
            RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)
        End If
    End If

    If opSitDecl(0).Value = True Then
        RegDirf01.Dir01Decl = "1"
    Else
        RegDirf01.Dir01Decl = "2"
    End If

    ' TpDecl is "2" for a head office when sTpEmpresa is "1", or for a branch when tipoFilial is
    ' "1", and "1" otherwise; the record type chosen below depends on it.
    If opTpProc(0).Value = True Then
        If Trim(sTpEmpresa) = "1" Then 'Empresa/Forma juridica = 209 (Orgao Publico)
            RegDirf01.Dir01TpDecl = "2"
        Else
            RegDirf01.Dir01TpDecl = "1"
        End If
    Else
        If Trim(tipoFilial) = "1" Then   'Filial Ç orgao publico, a matriz tamb«®m deve ser
            RegDirf01.Dir01TpDecl = "2"
        Else
            RegDirf01.Dir01TpDecl = "1"
        End If
    End If

    ' The first checked option among 0, 1, 2, 3, 4 and 8 sets the code; if none is checked, the
    ' field keeps whatever it held before.
    If opNatDecl(0).Value = True Then
        RegDirf01.Dir01IdOrgaoFederal = "0"
    Else
        If opNatDecl(1).Value = True Then
            RegDirf01.Dir01IdOrgaoFederal = "1"
        Else
            If opNatDecl(2).Value = True Then
                RegDirf01.Dir01IdOrgaoFederal = "2"
            Else
                If opNatDecl(3).Value = True Then
                    RegDirf01.Dir01IdOrgaoFederal = "3"
                Else
                    If opNatDecl(4).Value = True Then
                        RegDirf01.Dir01IdOrgaoFederal = "4"
                    Else
                        If opNatDecl(8).Value = True Then
                            RegDirf01.Dir01IdOrgaoFederal = "8"
                        End If
                    End If
                End If
            End If
        End If
    End If

    ' One year after the typed reference year, padded to four digits: 2009 gives "2010".
    RegDirf01.Dir01AnoRef = VBLibrary.VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)

    If chkIdSocioOstensivo.Value = VBRUN.CheckBoxConstants.vbUnchecked Then 'Check box indicador socio ostensivo esta desmarcado
        RegDirf01.Dir01IdSocioOst = "0"
    Else
        RegDirf01.Dir01IdSocioOst = "1"
    End If

    If opTpProc(0).Value = True Then 'Tipo de Procedimento: Matriz
        RegDirf01.Dir01NomEmp = Strings.Left(HSIS.NomeEmpresa, 60)
    Else                                 'Tipo de Procedimento: Filial
        RegDirf01.Dir01NomEmp = Strings.Left(nomeFilial, 60)
    End If

    If opTpProc(0).Value = True Then 'Tipo de Procedimento: Matriz
        ' A head office uses the typed CPF; a public-body branch pads cpfRespCNPJ to 11 digits;
        ' any other branch gets 11 spaces.
        RegDirf01.Dir01CpfRespEst = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
    Else                                 'Tipo de Procedimento: Filial
        If tipoFilial = "1" Then ' Orgao Publico.
            RegDirf01.Dir01CpfRespEst = VBLibrary.VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0) 'Cpf ou Cnpj conforme tabela 824 MR VL. 7
        Else
            RegDirf01.Dir01CpfRespEst = Space(11)
        End If
    End If

    ' Option 0 clears the event fields; options 2 and 3 also set event type "1" or "2", which
    ' later drives the event flag.
    If opSitDecl(0).Value = True Then
        RegDirf01.Dir01DataEvento = Space(8)
        RegDirf01.Dir01TipoEvento = Space(1)
    ElseIf opSitDecl(1).Value = True Then
        RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento) '   Dir01DataEvento 516 a 523 523 a 530 C
        RegDirf01.Dir01TipoEvento = Space(1)
    ElseIf opSitDecl(2).Value = True Then
        RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento) '   Dir01DataEvento 516 a 523 523 a 530 C
        RegDirf01.Dir01TipoEvento = "1" '"1" para remuneraªü de titular do servico notarial ou do registro pago diretamente pelos
    ElseIf opSitDecl(3).Value = True Then                       'usuarios de servicos, por depositos n ointermediador financeiro
        RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)     'Dir01TipoEvento 524 a 524 531 A
        RegDirf01.Dir01TipoEvento = "2" '"2" para remuneraªü de plano de seguro ou de plano de previdÎncia privada
    End If

    RegDirf01.Dir01NroRecibo = txNroRecibo.Text
    RegDirf01.Dir01CpfResp = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
    RegDirf01.Dir01NomeResp = Strings.Left(txNomeResp.Text, 60)
    RegDirf01.Dir01DDDResp = Strings.Left(dddTelefResp, 2)
    RegDirf01.Dir01TelefoneResp = Strings.Left(nroTelefResp, 8)
    RegDirf01.Dir01RamalResp = Strings.Left(txRamalResp.Text, 6)
    RegDirf01.Dir01FaxResp = Strings.Left(nrofaxResp, 8)
    RegDirf01.Dir01E_mailResp = Strings.Left(txEmailResp.Text, 50)

    ' Header line; if a write fails, -1 is returned at once and none of the later records are
    ' written.
    RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
    RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|1A4MA1R|"
    If fGravaDirf(RegDirf01Tx) = -1 Then
        fGeraReg1 = -1
        Exit Function        
    End If

    RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
    RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)
    RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"
    If fGravaDirf(RegDirf01Tx) = -1 Then
        fGeraReg1 = -1
        Exit Function
    End If

    ' Type "1" produces a DECPF line with a fixed "N" as its first flag; any other type produces
    ' DECPJ.
    If RegDirf01.Dir01TpDecl = "1" Then
        RegDirf01Tx = "DECPF" & "|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|" & "N"
        If chkIdTitServNotasRegistros.Value = VBRUN.CheckBoxConstants.vbChecked Then
            RegDirf01Tx = RegDirf01Tx & "|" & "S"
        Else
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
        End If
        If chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbChecked Then
            RegDirf01Tx = RegDirf01Tx & "|" & "S"
        Else
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
        End If

        ' The event flag is "S" only when an event type was set, which means option 2 or 3.
        If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
            RegDirf01Tx = RegDirf01Tx & "|" & "S"
        Else
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
        End If

        ' Rebuilds the date as yyyymmdd from its parts, so 5 March 2010 becomes "20100305"; an
        ' invalid date leaves an empty field.
        If VBLibrary.VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
            RegDirf01.Dir01DataEvento = Year(txeDataEvento.FormattedText) & VBLibrary.VB6Methods.Format6(Month(txeDataEvento.FormattedText), "0#", 0, 0) & VBLibrary.VB6Methods.Format6(Day(txeDataEvento.FormattedText), "0#", 0, 0)
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
        Else
            RegDirf01Tx = RegDirf01Tx & "|"
        End If
        If Trim(RegDirf01.Dir01TipoEvento) = "" Then
            RegDirf01Tx = RegDirf01Tx & "|" & ""
        Else
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
        End If
 
    Else
        ' DECPJ carries the federal-body code and responsible CPF, then three fixed "N" flags, and
        ' unlike DECPF it has no event-type field.
        RegDirf01Tx = "DECPJ" & "|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal
        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst

        If chkIdSocioOstensivo.Value = VBRUN.CheckBoxConstants.vbChecked Then
            RegDirf01Tx = RegDirf01Tx & "|" & "S"
        Else
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
        End If

        RegDirf01Tx = RegDirf01Tx & "|" & "N"
        RegDirf01Tx = RegDirf01Tx & "|" & "N"
        RegDirf01Tx = RegDirf01Tx & "|" & "N"

        If chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbChecked Then
            RegDirf01Tx = RegDirf01Tx & "|" & "S"
        Else
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
        End If

        If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
            RegDirf01Tx = RegDirf01Tx & "|" & "S"
        Else
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
        End If
        If VBLibrary.VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
            RegDirf01.Dir01DataEvento = Year(txeDataEvento.FormattedText) & VBLibrary.VB6Methods.Format6(Month(txeDataEvento.FormattedText), "0#", 0, 0) & VBLibrary.VB6Methods.Format6(Day(txeDataEvento.FormattedText), "0#", 0, 0)
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
        Else
            RegDirf01Tx = RegDirf01Tx & "|"
        End If
    End If

    ' Every DECPF or DECPJ line ends with a closing pipe after its last field.
    RegDirf01Tx = RegDirf01Tx & "|"

    If fGravaDirf(RegDirf01Tx) = -1 Then
        fGeraReg1 = -1
        Exit Function
    End If

    fGeraReg1 = 0
Exit Function

l_Erro:
   ' Uses the same handler answers as the dependent-deduction load, tagged with the branch CNPJ so
   ' the message shows which branch failed.
   i = oErr.CR_TrataErros(Err.Number, ErrorToString(), False, "Geração DIRF - Reg1 -" & filialCGCCompleto)
    Select Case i
        Case 4
            Resume
        Case 5
            Resume Next
    End Select
    fGeraReg1 = -1

End Function

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' FormChamador is set before Show, so the report form sees a value of 1 for its caller
        ' when it opens.
        f76DirfEspImp.FormChamador = 1
        f76DirfEspImp.Show(0, Nothing)
        Me.Refresh()

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    End Sub


    ''' <summary>
    ''' Walks the trimmed text one character at a time and swaps each listed punctuation mark for a
    ''' single space, keeping every other character, so the length is unchanged: "A.B-C" becomes "A
    ''' B C".
    ''' </summary>
    Public Function fElimEsp(ByRef ptexto As Object) As String
        'Elimina todos os caracteres especiais
        Dim i As Short = 1, sTextoAux As String = "", sElimEsp As String = ""
        Dim sRetorno As String = ""

        ' Trimming happens before the swap, so spaces created from punctuation at either end are
        ' kept.
        sTextoAux = Trim(ptexto)

        ' Mid returns an empty string once i passes the end of the text, which ends the loop;
        ' empty input returns an empty string.
        Do While Mid(sTextoAux, i, 1) <> ""
            sElimEsp = Mid(sTextoAux, i, 1)

            Select Case sElimEsp
                Case "," : sRetorno = sRetorno & " "
                Case "." : sRetorno = sRetorno & " "
                Case ";" : sRetorno = sRetorno & " "
                Case ":" : sRetorno = sRetorno & " "
                Case "?" : sRetorno = sRetorno & " "

                Case "<" : sRetorno = sRetorno & " "
                Case ">" : sRetorno = sRetorno & " "
                Case "/" : sRetorno = sRetorno & " "
                Case "|" : sRetorno = sRetorno & " "
                Case "\" : sRetorno = sRetorno & " "
                Case "!" : sRetorno = sRetorno & " "
                Case "@" : sRetorno = sRetorno & " "
                Case "#" : sRetorno = sRetorno & " "
                Case "$" : sRetorno = sRetorno & " "
                Case "%" : sRetorno = sRetorno & " "
                Case "&" : sRetorno = sRetorno & " "
                Case "*" : sRetorno = sRetorno & " "
                Case "(" : sRetorno = sRetorno & " "
                Case ")" : sRetorno = sRetorno & " "
                Case "-" : sRetorno = sRetorno & " "
                Case "_" : sRetorno = sRetorno & " "
                Case "+" : sRetorno = sRetorno & " "
                Case "=" : sRetorno = sRetorno & " "
                Case "§" : sRetorno = sRetorno & " "
                Case "[" : sRetorno = sRetorno & " "
                Case "]" : sRetorno = sRetorno & " "
                Case "{" : sRetorno = sRetorno & " "
                Case "}" : sRetorno = sRetorno & " "
                Case Else : sRetorno = sRetorno & sElimEsp
            End Select

            i = i + 1
        Loop

        Return sRetorno

    End Function

End Class
