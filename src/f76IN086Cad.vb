' Builds a fixed-width employee register file from payroll header records in a chosen period, and
' also stores selected records in the INSTRNRCAD table. The generate button runs two passes over
' one ordered recordset. The first pass counts the records to emit. The second pass formats each
' record and writes it to the file. The first and last thirty records, plus a trailer row, are
' also inserted into INSTRNRCAD. A stack of return codes lets the insert block and the
' volume-change block run as shared subroutines. Output can be split into several numbered files
' or diskettes of 9000 lines each.
Option Explicit On

Imports ADODB
Imports VBLibrary
Partial Friend Class f76IN086Cad
    Inherits VB6Form

    ''' <summary>
    ''' Save dialog reused on every run. Because CancelError is set, pressing Cancel raises error
    ''' 32755, which the handler in cmdGeraAMCad_Click treats as a silent exit.
    ''' </summary>
    Private oCmDialog As New VB6CommonDialog

    Private vtTpFol() As Object
    ''' <summary>
    ''' Holds the DELETE, then the shared FROM/WHERE clause, then the INSERT built at L9. The
    ''' FROM/WHERE text can be overwritten because the detail query has already run by then.
    ''' </summary>
    Private Sql As String = ""
    ''' <summary>
    ''' Sequence number of each emitted record across the whole run. It is not reset on a volume
    ''' change. It decides A/B classification and is stored in the trailer row.
    ''' </summary>
    Private vrNrSeq As Integer
    ''' <summary>
    ''' Number of lines written to the current output file. It is reset when a new volume is opened,
    ''' and reaching 9000 triggers the switch.
    ''' </summary>
    Private vrRegDisq As Integer
    ''' <summary>
    ''' File number of the open output file, taken from FreeFile6 each time a file is opened.
    ''' </summary>
    Private ArqMagto As Short

    ''-- Definindo os registros para a instrução normativa
    Dim RegINCd As TD_InNorCd = New TD_InNorCd(True)
    ''' <summary>
    ''' The full output line, built by concatenating the RegINCd fields in file order.
    ''' </summary>
    Dim RegINCdx As String = ""

    ''' <summary>
    ''' Validates the period, asks for a target file, clears the company's INSTRNRCAD rows, then
    ''' makes two passes over the same recordset. Control moves through labels. L9 inserts a row,
    ''' L17 changes volume, and L19 returns to the label whose code was pushed on vrpilha.
    ''' </summary>
    Private Sub cmdGeraAMCad_Click() Handles cmdGeraAMCad.Click
        Dim vrDepIR As Short
        ' Emulates GoSub/Return. Each code pushed before jumping to L9 or L17 tells L19 where to
        ' continue: 1 goes to L3, 2 to L5, 3 to L6 and 4 to L11.
        Dim vrpilha As New Stack(Of Integer)
        On Error GoTo L16

        Dim oRs As ADODB.Recordset
        Dim CR_Erro As Short
        Dim Letra As String = ""
        Dim WrkNom As String = ""
        Dim sql2 As String = ""
        Dim ordenacao As String = ""
        Dim vrProcesso As Short
        Dim vrNrMaxReg As Integer
        Dim vrPerCent As Double
        Dim vrNrLimite As Integer
        Dim vrCancela As Short
        Dim vrNrDisco As Short
        Dim vrNrPessoa As Integer
        Dim vrNrTrocas As Short
        Dim vrCodCargoAux As String = ""
        Dim vrCodCargo As String = ""
        Dim vrTotReg As Integer
        Dim vrDepIRAux As Short
        Dim vrContaLida As Integer
        ' Fixed 151-character buffer for each line, matching the record length used when the file
        ' is opened. 151 is the sum of the field widths set in sInicializaCampos.
        Dim vrLinha As New VB6FixedString(151)
        ' vrDtRec and vrDataRescisao are Object because each holds either "" (no termination) or a
        ' date value from the recordset. For the same reason they are compared through ToString.
        Dim vrDtRec As Object = Nothing
        Dim vrDataRescisao As Object = Nothing

        ''-------------------------- Verifica campos obrigatórios
        If Not VB6Methods.IsDate6(txeDataInicio.Text) Then
            CR_Erro = oErr.CR_Msg(22, vbInformation, "Crítica")
            txeDataInicio.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsDate6(txeDataFinal.Text) Then
            CR_Erro = oErr.CR_Msg(22, vbInformation, "Crítica")
            txeDataFinal.SetFocus()
            Exit Sub
        End If

        ' A negative day difference means the final date is before the start date.
        If VB6VariantMethods.DateDiff6("d", txeDataInicio.Text, txeDataFinal.Text, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
            CR_Erro = oErr.CR_Msg(238, vbCritical, "Crítica")
            txeDataInicio.SetFocus()
            Exit Sub
        End If

' Re-entry point used by the error handler when the first file cannot be opened, so the user can
' pick another location.
L1:
        vrProcesso = 0
        oCmDialog.DialogTitle = "Salva arquivo Cadastro de Colaboradores como"
        oCmDialog.Filter = "CADCOLAB"
        oCmDialog.FileName = "CADCOLAB"
        oCmDialog.InitDir = ""
        oCmDialog.CancelError = True

        ' Action 2 shows the Save As dialog.
        oCmDialog.Action = 2
        VB6Methods.DoEvents6()
        Me.Refresh()
        WrkNom = oCmDialog.FileName
        Letra = Strings.Left(WrkNom, 1)
        ' Options 0 and 1 must not target drive A or B, while option 2 (diskette) must. The check
        ' uses only the first character of the chosen path.
        If opMgDest(0).Value Or opMgDest(1).Value Then
            If Letra = "A" Or Letra = "B" Then
                CR_Erro = oErr.CR_Msg(279, vbInformation, "Crítica")
                Exit Sub
            End If
        End If
        If opMgDest(2).Value Then
            If Letra <> "A" And Letra <> "B" Then
                CR_Erro = oErr.CR_Msg(279, vbInformation, "Crítica")
                Exit Sub
            End If
        End If

        If WrkNom = "" Then
            Exit Sub
        End If
        ' Multi-file mode starts with extension .001. L17 replaces the last three characters with
        ' the next volume number.
        If opMgDest(1).Value Then
            WrkNom = WrkNom & ".001"
        End If

        vrNrDisco = 1
        ArqMagto = VB6FileMethods.FreeFile6(0)

        VB6FileMethods.FileOpen6(ArqMagto, WrkNom, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 151)
        ' vrProcesso marks an open output file, so L11 and L17 close it only when it is set.
        vrProcesso = True

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Removes the previous run's rows for this company, so INSTRNRCAD holds only the records
        ' from this generation.
        Sql = "DELETE FROM INSTRNRCAD WHERE incCodEmpresa = $[" & HSIS.CodEmpresa & "]"
        With oSQL
            If .CR_Traduz(Sql, False) Then
                HSIS.BDConexao.Execute(.CR_SQLGerado)
            Else
                CR_Erro = oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Instr. Normativa SRF 086/2001", 0)
                GoTo L11
            End If
        End With

        vrNrMaxReg = 0

        ' One FROM/WHERE clause feeds both the count query and the detail query. The $[, %, @
        ' markers are left for oSQL.CR_Traduz to turn into the final SQL.
        Sql = " FROM (((((FICHAFINANC_HEADER FH INNER JOIN  PESSOA_PESS PES ON FH.fihCodPessoa = PES.pesCodPessoa)"
        Sql = Sql & " LEFT  JOIN  PESSOA_FIS_FUNC  PFF ON PES.pesCodPessoa = PFF.pffCodPessoa@)"
        Sql = Sql & " LEFT  JOIN  PESSOA_FISICA PFI ON PES.pesCodPessoa  = PFI.pfiCodPessoa@)"
        Sql = Sql & " LEFT  JOIN  PESSOA_FUNC PFU ON PES.pesCodPessoa  = PFU.pfuCodPessoa@)"
        Sql = Sql & " LEFT  JOIN  CES_CARGO ON FH.fihCodCargo = CES_CARGO.CodCargo@)"
        Sql = Sql & " WHERE FH.fihCodEmpresa =$[" & HSIS.CodEmpresa & "]"

        If opAbrang(1).Value Then
            Sql = Sql & " AND FH.fihNroFilial =%" + cbFilial.Text
        End If
        'Filtro do período
        If opCrIdent(0).Value Then
            Sql = Sql + " AND  FH.fihDtInicVigencia BETWEEN @" & txeDataInicio.Text
            Sql = Sql + " AND @" & txeDataFinal.Text
        Else
            Sql = Sql + " AND  FH.fihDataPagto BETWEEN @" & txeDataInicio.Text
            Sql = Sql + " AND @" & txeDataFinal.Text
        End If

        ''--------------------------------------------------------- Busca nr. de colaboradores a
        ''serem tratados.
        sql2 = "SELECT COUNT(*) AS C " & Sql

        With oSQL
            If .CR_Traduz(sql2, False) Then
                oRs = HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)
            Else
                CR_Erro = oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Instr. Normativa SRF 086/2001", 0)
                GoTo L11
            End If
        End With
        vrNrMaxReg = oRs.Fields("c").Value
        ' With no matching rows, the file stays empty and is closed at L11.
        If vrNrMaxReg = 0 Then
            CR_Erro = oErr.CR_Msg(289, vbCritical, "Crítica")
            GoTo L11
        End If
        ''----------------------------------------------- Define o valor percentual
        vrPerCent = 100 / vrNrMaxReg
        vrContaLida = 0

        sql2 = "SELECT"
        sql2 = sql2 & " FH.*,"
        sql2 = sql2 & " PES.*,"
        sql2 = sql2 & " PFI.pfiDataNascim,"
        sql2 = sql2 & " PFI.pfiSexo,"
        sql2 = sql2 & " PFI.pfiNacionalidade,"
        sql2 = sql2 & " PFI.pfiCPFNUmeroDigito,"
        sql2 = sql2 & " PFU.pfuDtInicioContrato,"
        sql2 = sql2 & " PFF.pffDtRescisao,"
        sql2 = sql2 & " CES_CARGO.CodEmpresa,"
        sql2 = sql2 & " CES_CARGO.Denominacao "

        ' This ordering keeps each person's rows adjacent and in date order. The change detection
        ' below compares every row with the previous one of the same person, so it depends on it.
        ordenacao = " ORDER BY FH.fihCodPessoa ASC, FH.fihDtInicVigencia ASC, FH.fihDataPagto ASC"
        With oSQL
            If .CR_Traduz(sql2 & Sql & ordenacao, False) Then
                oRs = HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)
            Else
                CR_Erro = oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Instr. Normativa SRF 086/2001", 0)
                GoTo L11
            End If
        End With

        CR_Erro = CR_fSetProgresso("Instr. Normativa SRF 086/2001...", 2, "Inicializando... ", "", 0)
        vrTotReg = 0
        vrNrPessoa = 0
        ' Phase 1 only counts the records that phase 2 will emit, so that phase 2's progress bar
        ' and the first/last-30 limit can be computed.
        Do While oRs.EOF = False
            ' Skips rows whose job belongs to another company. A null CodEmpresa, where the LEFT
            ' JOIN found no job, is kept.
            If IsDBNull(oRs.Fields("CodEmpresa").Value) = False Then
                If oRs.Fields("CodEmpresa").Value <> P_EmpCargo Then
                    GoTo L1S
                End If
            End If
            ' The first row of each person is always counted. vrNrPessoa starts at 0, so the very
            ' first row enters this branch.
            If oRs.Fields("fihCodPessoa").Value <> vrNrPessoa Then
                ' A termination date counts only if it is on or before this row's validity start.
                ' Both dates are compared as yyyy/mm/dd strings, so text order equals date order.
                ' Example: termination 2001/05/10 with validity 2001/03/01 is treated as blank.
                If IsDBNull(oRs.Fields("pffDtRescisao").Value) Then
                    vrDataRescisao = ""
                ElseIf VB6Methods.Format6(oRs.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(oRs.Fields("fihDtInicVigencia").Value, "yyyy/mm/dd", 0, 0) Then
                    vrDataRescisao = ""
                Else
                    vrDataRescisao = oRs.Fields("pffDtRescisao").Value
                End If
                vrDtRec = vrDataRescisao
                vrCodCargo = If(IsDBNull(oRs.Fields("fihCodCargo").Value), "", oRs.Fields("fihCodCargo").Value)
                vrDepIR = If(IsDBNull(oRs.Fields("fihDepIRRF").Value), 0, oRs.Fields("fihDepIRRF").Value)

                vrCodCargoAux = vrCodCargo
                vrDepIRAux = vrDepIR

                vrNrPessoa = oRs.Fields("fihCodPessoa").Value
                vrTotReg = vrTotReg + 1
            Else
                ' Later rows of the same person are counted only if the effective termination
                ' date, job code or IR dependent count differs from the previous counted state.
                vrNrTrocas = 0
                If IsDBNull(oRs.Fields("pffDtRescisao").Value) Then
                    vrDtRec = ""
                ElseIf VB6Methods.Format6(oRs.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(oRs.Fields("fihDtInicVigencia").Value, "yyyy/mm/dd", 0, 0) Then
                    vrDtRec = ""
                Else
                    vrDtRec = oRs.Fields("pffDtRescisao").Value
                End If

                If vrDtRec.ToString() <> vrDataRescisao.ToString() Then
                    vrNrTrocas = 1
                    vrDataRescisao = vrDtRec
                End If
                vrCodCargoAux = If(IsDBNull(oRs.Fields("fihCodCargo").Value), "", oRs.Fields("fihCodCargo").Value)
                If vrCodCargoAux <> vrCodCargo Then
                    vrNrTrocas = 1
                    vrCodCargo = vrCodCargoAux
                End If
                vrDepIRAux = If(IsDBNull(oRs.Fields("fihDepIRRF").Value), 0, oRs.Fields("fihDepIRRF").Value)
                If vrDepIRAux <> vrDepIR Then
                    vrNrTrocas = 1
                    vrDepIR = vrDepIRAux
                End If
                ' No change means this row duplicates the last emitted state and is skipped.
                If vrNrTrocas = 0 Then
                    GoTo L1S
                End If

                vrTotReg = vrTotReg + 1
            End If
L1S:

            ' Every row read advances the count, including skipped ones, so the bar reaches 100%
            ' after vrNrMaxReg rows.
            vrContaLida = vrContaLida + 1
            CR_Erro = CR_fSetProgresso("Instr. Normativa SRF 086/2001...", 1, "Processando...", "Fase 1/2", vrContaLida * vrPerCent)
            oRs.MoveNext()
            VB6Methods.DoEvents6()
        Loop

        ' Phase 2 progress is rescaled to the emitted records only.
        vrPerCent = 100 / vrTotReg
        vrContaLida = 0
        CR_Erro = CR_fSetProgresso("Instr. Normativa SRF 086/2001...", 2, "Inicializando... ", "", 0)

        '-------------------------------------------- Seleciona as fichas

        If vrTotReg < 30 Then
            vrNrLimite = 0
        Else
            vrNrLimite = vrTotReg - 30
        End If

        vrNrSeq = 0
        vrRegDisq = 0
        vrCancela = 0
        vrNrPessoa = 0
        ' Phase 2 re-reads the same recordset and repeats phase 1's selection exactly, so vrNrSeq
        ' ends equal to vrTotReg.
        oRs.MoveFirst()
        Do While oRs.EOF = False

            If IsDBNull(oRs.Fields("CodEmpresa").Value) = False Then
                If oRs.Fields("CodEmpresa").Value <> P_EmpCargo Then
                    GoTo L2
                End If
            End If
            If oRs.Fields("fihCodPessoa").Value <> vrNrPessoa Then
                If IsDBNull(oRs.Fields("pffDtRescisao").Value) Then
                    vrDataRescisao = ""
                ElseIf VB6Methods.Format6(oRs.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(oRs.Fields("fihDtInicVigencia").Value, "yyyy/mm/dd", 0, 0) Then
                    vrDataRescisao = ""
                Else
                    vrDataRescisao = oRs.Fields("pffDtRescisao").Value
                End If
                vrDtRec = vrDataRescisao
                vrCodCargo = If(IsDBNull(oRs.Fields("fihCodCargo").Value), "", oRs.Fields("fihCodCargo").Value)
                vrDepIR = If(IsDBNull(oRs.Fields("fihDepIRRF").Value), 0, oRs.Fields("fihDepIRRF").Value)

                vrCodCargoAux = vrCodCargo
                vrDepIRAux = vrDepIR

                vrNrPessoa = oRs.Fields("fihCodPessoa").Value

            Else
                vrNrTrocas = 0
                If IsDBNull(oRs.Fields("pffDtRescisao").Value) Then
                    vrDtRec = ""
                ElseIf VB6Methods.Format6(oRs.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(oRs.Fields("fihDtInicVigencia").Value, "yyyy/mm/dd", 0, 0) Then
                    vrDtRec = ""
                Else
                    vrDtRec = oRs.Fields("pffDtRescisao").Value
                End If

                If vrDtRec.ToString <> vrDataRescisao.ToString Then
                    vrNrTrocas = 1
                    vrDataRescisao = vrDtRec
                End If
                vrCodCargoAux = If(IsDBNull(oRs.Fields("fihCodCargo").Value), "", oRs.Fields("fihCodCargo").Value)
                If vrCodCargoAux <> vrCodCargo Then
                    vrNrTrocas = 1
                    vrCodCargo = vrCodCargoAux
                End If
                vrDepIRAux = If(IsDBNull(oRs.Fields("fihDepIRRF").Value), 0, oRs.Fields("fihDepIRRF").Value)
                If vrDepIRAux <> vrDepIR Then
                    vrNrTrocas = 1
                    vrDepIR = vrDepIRAux
                End If
                If vrNrTrocas = 0 Then
                    GoTo L2
                End If
            End If

            vrNrSeq += 1

            '-- Inicializa registro Instrução Normativa
            sInicializaCampos()

            ' Dates are written as DDMMYYYY, for example 5 March 2001 becomes 05032001. The year
            ' is formatted with "0#", which keeps all four digits.
            RegINCd.InNorCdDtAtualiz.Value = VB6Methods.Format6(Day(oRs.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Month(oRs.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Year(oRs.Fields("fihDtInicVigencia").Value), "0#", 0, 0)

            ' The person identifier is either the internal person code or the external
            ' registration number, as chosen on the form.
            If opRegEmp(0).Value Then
                RegINCd.InNorCdCodPessoa.Value = oRs.Fields("fihCodPessoa").Value
            Else
                RegINCd.InNorCdCodPessoa.Value = oRs.Fields("fihNroMatrExterno").Value
            End If

            ' CPF field is three spaces followed by the 11-digit number padded with leading zeros.
            RegINCd.InNorCdCPF.Value = Space(3) & VB6Methods.Format6(oRs.Fields("pfiCPFNumeroDigito").Value, "00000000000", 0, 0)

            RegINCd.InNorCdNome.Value = oLib.CR_fEliminaAcentos(oRs.Fields("pesNomeExtenso").Value, False)

            RegINCd.InNorCdDtNasc.Value = VB6Methods.Format6(Day(oRs.Fields("pfiDataNascim").Value), "0#", 0, 0) & VB6Methods.Format6(Month(oRs.Fields("pfiDataNascim").Value), "0#", 0, 0) & VB6Methods.Format6(Year(oRs.Fields("pfiDataNascim").Value), "0#", 0, 0)
            RegINCd.InNorCdDtAdmissao.Value = VB6Methods.Format6(Day(oRs.Fields("pfuDtInicioContrato").Value), "0#", 0, 0) & VB6Methods.Format6(Month(oRs.Fields("pfuDtInicioContrato").Value), "0#", 0, 0) & VB6Methods.Format6(Year(oRs.Fields("pfuDtInicioContrato").Value), "0#", 0, 0)
            ' When no termination applies, the field keeps the zeros set by sInicializaCampos.
            If vrDtRec.ToString() <> "" Then
                RegINCd.InNorCdDtDemissao.Value = VB6Methods.Format6(Day(VB6Methods.Format6(vrDtRec, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & VB6Methods.Format6(Month(VB6Methods.Format6(vrDtRec, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & VB6Methods.Format6(Year(VB6Methods.Format6(vrDtRec, "dd/mm/yyyy", 0, 0)), "0#", 0, 0)
            End If

            If IsDBNull(oRs.Fields("Denominacao").Value) = False Then
                RegINCd.InNorCdFuncao.Value = oLib.CR_fEliminaAcentos(oRs.Fields("Denominacao").Value, True)
            End If

            RegINCd.InNorCdNroDepIR.Value = VB6Methods.Format6(vrDepIRAux, "000", 0, 0)

            ' Field order here defines the line layout: update date, person, CPF, name, birth
            ' date, admission date, termination date, function, dependents.
            RegINCdx = RegINCd.InNorCdDtAtualiz.Value & RegINCd.InNorCdCodPessoa.Value
            RegINCdx = RegINCdx & RegINCd.InNorCdCPF.Value & RegINCd.InNorCdNome.Value
            RegINCdx = RegINCdx & RegINCd.InNorCdDtNasc.Value
            RegINCdx = RegINCdx & RegINCd.InNorCdDtAdmissao.Value & RegINCd.InNorCdDtDemissao.Value
            RegINCdx = RegINCdx & RegINCd.InNorCdFuncao.Value & RegINCd.InNorCdNroDepIR.Value

            ' Every destination except option 0 is split into volumes of 9000 lines. Code 1 makes
            ' L17 return to L3 after the new file is opened.
            If opMgDest(0).Value = False Then
                If vrRegDisq = 9000 Then
                    vrpilha.Push(1)
                    GoTo L17
                End If
            End If
            GoTo L4

' L3 is reached only through return code 1, after a volume change.
L3:
            ' vrCancela is -1 only when the user cancelled the diskette swap. Generation then stops
            ' without writing the trailer row.
            If vrCancela = -1 Then
                GoTo L14
            End If

L4:
            ' The first 30 records are stored as type A. The line is split into 100-character
            ' slices for the four text columns.
            If vrNrSeq <= 30 Then
                With IN68CAD
                    .CodEmpresa = HSIS.CodEmpresa
                    .Tipo = "A"  'TIPO
                    .NroReg = vrNrSeq
                    .Texto1 = Strings.Left(RegINCdx, 100)
                    .Texto2 = Mid(RegINCdx, 101, 100)
                    .Texto3 = Mid(RegINCdx, 201, 100)
                    .Texto4 = Mid(RegINCdx, 301, 101)
                End With

                ' Code 2 resumes at L5 after the insert, so the same record can also qualify as
                ' type B.
                vrpilha.Push(2)
                GoTo L9

            End If
L5:

            ' The last 30 records (sequence above vrNrLimite) are stored as type B.
            If vrNrSeq > vrNrLimite Then
                With IN68CAD
                    .CodEmpresa = HSIS.CodEmpresa
                    .Tipo = "B"  'TIPO
                    .NroReg = vrNrSeq
                    .Texto1 = Strings.Left(RegINCdx, 100)
                    .Texto2 = Mid(RegINCdx, 101, 100)
                    .Texto3 = Mid(RegINCdx, 201, 100)
                    .Texto4 = Mid(RegINCdx, 301, 101)
                End With

                vrpilha.Push(3)
                GoTo L9

            End If
L6:

            ' Every emitted record is written to the file, whether or not it was stored in the
            ' table.
            vrLinha.Value = RegINCdx
            VB6FileMethods.FilePrintLine6(ArqMagto, vrLinha.Value)

            vrRegDisq = vrRegDisq + 1
            vrContaLida = vrContaLida + 1
            CR_Erro = CR_fSetProgresso("Instr. Normativa SRF 086/2001...", 1, "Processando...", "Fase 2/2", vrContaLida * vrPerCent)
' Target for skipped rows: only the recordset advances.
L2:
            oRs.MoveNext()
            VB6Methods.DoEvents6()
        Loop

        ' Trailer row C holds the last sequence number and, in Texto1, the number of volumes used.
        With IN68CAD
            .CodEmpresa = HSIS.CodEmpresa
            .Tipo = "C"  'TIPO
            .NroReg = vrNrSeq
            .Texto1 = CStr(vrNrDisco)
            .Texto2 = ""
            .Texto3 = ""
            .Texto4 = ""
        End With

        ' Code 4 sends control from the insert to L11, which closes the file and ends the run.
        vrpilha.Push(4)
        GoTo L9


L11:
        If vrProcesso = True Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If
' Common exit point. It skips the file close, which is used when the file is already closed or was
' never opened.
L14:

        CR_sResetProgresso()
        oRs = Nothing
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

' Error handler for the whole generation.
L16:
        ' 32755 is the dialog cancel raised because CancelError is set.
        If Err.Number = 32755 Then
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If
        ' After a volume change, drive-not-ready (71) and path-not-found (76) end the run. On the
        ' first volume they return to L1 so the user can choose another target.
        If vrNrDisco > 1 Then
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Instr. Normativa SRF 086/2001")
                Resume L14
            End If
            If Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Instr. Normativa SRF 086/2001")
                Resume L14
            End If
        Else
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Instr. Normativa SRF 086/2001")
                Resume L1
            End If
            If Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Instr. Normativa SRF 086/2001")
                Resume L1
            End If
        End If
        CR_Erro = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Instr. Normativa SRF 086/2001", 0)

        ' The displayed error's result decides the next step: 4 retries the failing statement, 5
        ' skips it, and anything else closes the file and exits.
        Select Case CR_Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        Resume L11
' Volume-change subroutine, entered with code 1 already on vrpilha.
L17:

        If vrProcesso = True Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If
        ' Only the diskette destination prompts. Cancel (result 2) sets vrCancela to -1 and still
        ' returns through L19, so L3 can stop the run.
        If opMgDest(2).Value = True Then
            ' OK continues on the next diskette. Cancel returns 2, which sets vrCancela to -1 and
            ' ends the run once control is back at L3.
            CR_Erro = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
            If CR_Erro = 2 Then
                vrCancela = -1
                GoTo L19
            Else
                vrCancela = 0
            End If
        Else
            vrCancela = 0
        End If

        vrNrDisco = vrNrDisco + 1

        vrProcesso = 0 'False
        ' Example: CADCOLAB.001 becomes CADCOLAB. after the last three characters are cut, then
        ' CADCOLAB.002 for the second volume.
        If opMgDest(1).Value Then
            WrkNom = Mid(WrkNom, 1, VB6Methods.Len6(WrkNom) - 3)
            WrkNom = WrkNom & VB6Methods.Format6(vrNrDisco, "000", 0, 0)
        End If
        ArqMagto = VB6FileMethods.FreeFile6(0)
        ' The next volume is opened under the same name unless multi-file mode renamed it above.
        VB6FileMethods.FileOpen6(ArqMagto, WrkNom, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 72)

        vrProcesso = True
        ' Line count restarts for the new volume, so the next switch happens after another 9000
        ' lines.
        vrRegDisq = 0

        GoTo L19

' Insert subroutine. It writes the row prepared in IN68CAD, then falls through to L19 to return.
L9:
        Sql = "INSERT INTO INSTRNRCAD("
        Sql = Sql & " incCodEmpresa,"
        Sql = Sql & " incTipo,"
        Sql = Sql & " incNroReg,"
        Sql = Sql & " incTexto1,"
        Sql = Sql & " incTexto2,"
        Sql = Sql & " incTexto3,"
        Sql = Sql & "incTexto4)"

        Sql = Sql & " VALUES ("
        Sql = Sql & "$[" & IN68CAD.CodEmpresa
        Sql = Sql & "],$[" & IN68CAD.Tipo
        Sql = Sql & "],%" & IN68CAD.NroReg
        ' Each text slice passes through CR_fCheckTexto before being placed in the SQL.
        Sql = Sql & ",$[" & oLib.CR_fCheckTexto(IN68CAD.Texto1)
        Sql = Sql & "],$[" & oLib.CR_fCheckTexto(IN68CAD.Texto2)
        Sql = Sql & "],$[" & oLib.CR_fCheckTexto(IN68CAD.Texto3)
        Sql = Sql & "],$[" & oLib.CR_fCheckTexto(IN68CAD.Texto4) & "])"

        With oSQL
            If .CR_Traduz(Sql, False) Then
                HSIS.BDConexao.Execute(.CR_SQLGerado)
            Else
                CR_Erro = oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Instr. Normativa SRF 086/2001", 0)
                GoTo L11
            End If
        End With
' Return dispatcher. An empty stack means a return without a matching call, so error 3 is raised.
L19:

        If vrpilha.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case vrpilha.Pop()
            Case 1
                GoTo L3
            Case 2
                GoTo L5
            Case 3
                GoTo L6
            Case 4
                GoTo L11
        End Select
    End Sub

    Private Sub cmdOK_Click()

        VB6Methods.Unload6(Me)
    End Sub

    ''' <summary>
    ''' Only the "SAI" toolbar key is handled, and it closes the form.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        Dim CR_Erro As Short
        On Error GoTo L0

        Select Case button.Key
            Case "SAI"
                VB6Methods.Unload6(Me)
        End Select
        Exit Sub
L0:
        CR_Erro = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub

    ''' <summary>
    ''' Positions the form, sets up the toolbar and fills the branch list used by the branch filter.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load

        Call setaHelpContextID(Me)
        Me.Icon = FMDI.Icon
        Me.Top = 45
        Me.Left = 45
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

        oModObj.CR_sCarregaFiliais(cbFilial, 0)
        ' Incremented here and decremented in Form_Unload, so the shared counter tracks open
        ' instances of this form.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        On Error Resume Next
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Switches the current drive to HSIS.Drive as the form closes. Errors are ignored so
        ' unloading always completes.
        ChDrive(HSIS.Drive)
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1

    End Sub
    ''' <summary>
    ''' Resets every field to its empty default before each record. Widths are 8, 12, 14, 70, 8, 8,
    ''' 8, 20 and 3, totalling 151. Fields not filled later, such as termination date or function,
    ''' keep these defaults.
    ''' </summary>
    Private Sub sInicializaCampos()
        RegINCd.InNorCdDtAtualiz.Value = VB6Methods.String6(8, "0")
        RegINCd.InNorCdCodPessoa.Value = VB6Methods.String6(12, "0")
        RegINCd.InNorCdCPF.Value = Space(3) & VB6Methods.String6(11, "0")
        RegINCd.InNorCdNome.Value = Space(70)
        RegINCd.InNorCdDtNasc.Value = VB6Methods.String6(8, "0")
        RegINCd.InNorCdDtAdmissao.Value = VB6Methods.String6(8, "0")
        RegINCd.InNorCdDtDemissao.Value = VB6Methods.String6(8, "0")
        RegINCd.InNorCdFuncao.Value = Space(20)
        RegINCd.InNorCdNroDepIR.Value = VB6Methods.String6(3, "0")

    End Sub

    ''' <summary>
    ''' The date mask is applied when the field gains focus.
    ''' </summary>
    Private Sub txeDataFinal_GotFocus() Handles txeDataFinal.GotFocus
        txeDataFinal.Mask = "##/##/####"

    End Sub

    ''' <summary>
    ''' Same mask as the final date.
    ''' </summary>
    Private Sub txeDataInicio_GotFocus() Handles txeDataInicio.GotFocus
        txeDataInicio.Mask = "##/##/####"

    End Sub
End Class
