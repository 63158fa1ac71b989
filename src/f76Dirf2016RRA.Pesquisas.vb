' Form that prepares branch and company data for a DIRF run, with the "DIRF" tag used in audit,
' messages and report preview. Form_Load points four data objects and a report manager at the
' shared HSIS connection and increments I_ProcGeracaoAtivo, which Form_Unload decrements. The
' branch lookups query FILIAL by company code and branch number. When unified processing is
' checked, they retry with each company in tbEmpUnif in turn. They return their results through
' form-level fields such as tipoFilial, nomeFilial and the address and phone fields. The two
' formatting helpers strip leading zeros from fixed-width numeric strings.
Imports ADODB
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods

Partial Friend Class f76Dirf2016RRA
	Inherits VBLibrary.VB6Form

    Private Sub Form_Load() Handles MyBase.Load

        ' Context help is set up before anything else on the form.
        setaHelpContextID(Me)

        Me.Top = 45
        Me.Left = 45
        Me.Icon = FMDI.Icon

        'Configura Toolbar
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

        If oSegMgr.CR_Restricao = 0 Then
            Me.chkGlobal.Enabled = True
        Else
            Me.chkGlobal.Enabled = False
        End If
        Me.chkGlobal.Enabled = False

        ' The company code is captured once here and is the first company every branch lookup
        ' tries.
        sCodEmp = HSIS.CodEmpresa

        'Instancia Classe
        With oDrf
            ' All four data objects share the HSIS connection and database class, but two name the
            ' properties BD/TipoBanco and two name them BDConexao/BDClasse.
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        With oDrfOcor
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        With oDrfRRA
            .BDConexao = HSIS.BDConexao
            .BDClasse = HSIS.BDClasse
        End With

        With oDrfDet
            .BDConexao = HSIS.BDConexao
            .BDClasse = HSIS.BDClasse
        End With

        ' The exigibility-suspended option is shown only for the two custom IDs listed here and is
        ' hidden for every other installation.
        If HSIS.CustomID = "CST0037" Or HSIS.CustomID = "DMS0000" Then
            Me.chkExigSusp.Visible = True
        Else
            Me.chkExigSusp.Visible = False
        End If

        ' The report manager is created on each load and its preview size is set for the DIRF
        ' report.
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        CR_s77SetRPreviewDim(Report1, "DIRF")

        'Registra log
        oAudit.CR_Registra("DIRF")

        ' Counts this form as an active generation process; Form_Unload undoes it, so the two must
        ' stay paired.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        ' Errors are ignored so that a recordset that was never opened does not stop the rest of
        ' the cleanup or the counter decrement.
        On Error Resume Next

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' Switches back to the drive stored in HSIS.Drive.
        ChDrive(HSIS.Drive)

        Me.dsethea.Close()
        dsethea = Nothing
        Me.dsetdet.Close()
        dsetdet = Nothing
        Sql = ""
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1

    End Sub

    ''' <summary>
    ''' Returns the branch's tax number, "-1" on a missing branch or unrecoverable error. With
    ''' opTpProc(0) selected, sTpEmpresa "1" picks filCGCCompleto and anything else filCPFNumero.
    ''' Otherwise the row decides: a non-null, non-blank filCGCCompleto is returned with tipoFilial
    ''' "1", and in every other case filCPFNumero is returned with tipoFilial "2".
    ''' </summary>
    Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String
        Dim Sql As String = ""
        Dim I As Short
        Dim dseT As ADODB.Recordset
        Dim sEmp As String = ""
        Dim iResp As Short

        On Error GoTo L3

        fPesqCgcCompl = ""
        ' tipoFilial is cleared so that a failed lookup does not leave the previous branch's type
        ' behind.
        tipoFilial = ""
        sEmp = sCodEmp
        I = 0

' Retry point: jumping back here re-runs the query with the next company in sEmp.
L0:
10:     Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sEmp, "'", "''") & "' and  filNroFilial = " & CLng(PNroFilial)

20:     dseT = HSIS.BDConexao.Execute(Sql)

30:     If dseT.EOF = True Then

40:         If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
50:             MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
60:             fPesqCgcCompl = "-1"
70:             GoTo L2
            Else
80:             For I = (I + 1) To UBound6(tbEmpUnif, 1)
90:                 sEmp = tbEmpUnif(I)
                    dseT.Close()
                    dseT = Nothing
100:                GoTo L0
                Next I
110:            MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
120:            fPesqCgcCompl = "-1"
130:            GoTo L2
            End If

        Else

140:        If Me.opTpProc(0).Value = True Then
150:            If Trim(sTpEmpresa) = "1" Then
160:                fPesqCgcCompl = dseT.Fields.Item("filCGCCompleto").Value
                Else
170:                fPesqCgcCompl = dseT.Fields.Item("filCPFNumero").Value
                End If
            Else

180:            If IsDBNull(dseT.Fields.Item("filCGCCompleto").Value) = False Then
190:                If Trim(dseT.Fields.Item("filCGCCompleto").Value) <> "" Then
200:                    fPesqCgcCompl = dseT.Fields.Item("filCGCCompleto").Value
210:                    tipoFilial = "1"
                    Else
220:                    fPesqCgcCompl = dseT.Fields.Item("filCPFNumero").Value
230:                    tipoFilial = "2"
                    End If
                Else
240:                fPesqCgcCompl = dseT.Fields.Item("filCPFNumero").Value
250:                tipoFilial = "2"
                End If

            End If
        End If

' Common exit: the recordset is closed whether the branch was found, missing or the handler
' resumed here.
L2:
260:    If Not dseT Is Nothing Then dseT.Close()
270:    dseT = Nothing
280:    Sql = ""
290:    Exit Function

' The error handler's answer drives recovery: 4 retries the failing line, 5 skips it, and anything
' else returns "-1" through the cleanup at L2.
L3:
300:    iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
310:    Select Case iResp
            Case 4
320:            Resume
            Case 5
330:            Resume Next
        End Select

340:    fPesqCgcCompl = "-1"
350:    Resume L2
    End Function

    ''' <summary>
    ''' Loads the branch's name, responsible CPF, address, phone and fax into form-level fields;
    ''' returns 0 on success and -1 on failure. Uses the same company fallback over tbEmpUnif as
    ''' fPesqCgcCompl.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Object) As Short
        Dim Sql As String = ""
        ' X is reused: first as the tbEmpUnif index for the fallback, then as the position of the
        ' dash in the phone and fax strings.
        Dim I, X As Short
        Dim dseT As ADODB.Recordset
        Dim sFones As String = ""
        Dim sFax As String = ""
        Dim sEmp As String = ""

        On Error GoTo L3

        ' Placeholder defaults are set first, so any early exit leaves blanks and zeros instead of
        ' the previous branch's data.
        nomeFilial = " "
        cpfRespCNPJ = " "
        rua = " "
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cidade = " "
        estado = " "
        dddtelef = "0"
        Telefone = "0"
        Fax = "0"
        sEmp = Me.sCodEmp
        X = 0

L0:
10:     Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sEmp, "'", "''") & "'"
20:     Sql = Sql & " AND filNroFilial = " & CLng(PNroFilial)

30:     dseT = HSIS.BDConexao.Execute(Sql)

40:     If dseT.EOF = True Then

50:         If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
60:             MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
70:             fPesqFil = -1
80:             GoTo L2
            Else
90:             For X = (X + 1) To UBound6(tbEmpUnif, 1)
100:                sEmp = tbEmpUnif(X)
                    ' Closes the empty recordset before retrying at L0 with the next unified
                    ' company.
                    dseT.Close()
                    dseT = Nothing
110:                GoTo L0
                Next X
120:            MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
130:            fPesqFil = -1
140:            GoTo L2
            End If

        Else

150:        nomeFilial = Trim(dseT.Fields.Item("filNomeFilial").Value)
160:        cpfRespCNPJ = Trim(dseT.Fields.Item("filCPFNumero").Value)
170:        rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dseT.Fields.Item("filCodTipoLogradouro").Value, CShort(0))
180:        rua = rua & " " & dseT.Fields.Item("filEndRua").Value
190:        numero = dseT.Fields.Item("filEndNumero").Value
200:        complem = dseT.Fields.Item("filEndComplem").Value
210:        bairro = dseT.Fields.Item("filEndBairro").Value
220:        cep = dseT.Fields.Item("filEndCEP").Value
230:        cidade = dseT.Fields.Item("filEndCidade").Value
240:        estado = dseT.Fields.Item("filEndEstado").Value
250:        sFones = Trim(dseT.Fields.Item("filTelefone").Value)

260:        X = InStr(sFones, "-")
270:        If X = 0 Then
280:            I = oErr.CR_Msg(374, 16, "DIRF")
290:            fPesqFil = -1
300:            GoTo L2
            Else
310:            If IsNumeric6(Mid(sFones, 1, X - 1)) = False Then
320:                I = oErr.CR_Msg(374, 16, "DIRf")
330:                fPesqFil = -1
340:                GoTo L2
                Else
350:                If IsNumeric6(Mid(sFones, X + 1, Len6(sFones))) = False Then
360:                    I = oErr.CR_Msg(374, 16, "DIRF")
370:                    fPesqFil = -1
380:                    GoTo L2
                    Else
390:                    dddtelef = Mid(sFones, 1, X - 1)
400:                    Telefone = Mid(sFones, X + 1, Len6(sFones))
410:                    If IsDBNull(dseT.Fields.Item("filFax").Value) = False Then
420:                        sFax = Trim(dseT.Fields.Item("filFax").Value)
430:                        X = InStr(sFax, "-")
440:                        If X = 0 Then
450:                            I = oErr.CR_Msg(375, 16, "DIRF")
460:                            fPesqFil = -1
470:                            GoTo L2
                            Else
480:                            If IsNumeric6(Mid(sFax, 1, X - 1)) = False Then
490:                                I = oErr.CR_Msg(375, 16, "DIRf")
500:                                fPesqFil = -1
510:                                GoTo L2
                                Else
520:                                If IsNumeric6(Mid(sFax, X + 1, Len6(sFax))) = False Then
530:                                    I = oErr.CR_Msg(375, 16, "DIRF")
540:                                    fPesqFil = -1
550:                                    GoTo L2
                                    Else
560:                                    Fax = Mid(sFax, X + 1, Len6(sFax))
                                    End If
                                End If
                            End If
                        Else
570:                        Fax = "0"
                        End If

580:                    fPesqFil = 0
                    End If
                End If

            End If
        End If

' Cleanup shared by success, validation failures and the error handler.
L2:
590:    If Not dseT Is Nothing Then dseT.Close()
600:    dseT = Nothing
610:    Sql = ""
620:    Exit Function
' Phone must be "area-number" with both parts numeric. For example "11-1234" gives dddtelef "11"
' and Telefone "1234", while a missing dash or a non-numeric part raises message 374. Fax follows
' the same rule with message 375, but only its number part is kept. A null fax stays "0".
L3:
630:    I = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
640:    Select Case I
            ' 4 retries the line that failed.
            Case 4
650:            Resume
            ' 5 continues after it; any other answer returns -1.
            Case 5
660:            Resume Next
        End Select
670:    fPesqFil = -1
680:    Resume L2
    End Function

    ''' <summary>
    ''' Reads company parameter 25 into filial_resp and returns 0. Returns -1 with message 376 when
    ''' the parameter row is missing or blank.
    ''' </summary>
    Private Function fPesqPrDirfEmp() As Short
        Dim Sql As String = ""
        Dim I As Short
        Dim dseT As ADODB.Recordset
        On Error GoTo L1

        ' Cleared first so the blank check below also catches a missing parameter row.
        filial_resp = ""

10:     Sql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
20:     Sql = Sql & " AND parEmpNroSequencial = 25"

30:     dseT = HSIS.BDConexao.Execute(Sql)

40:     Do While dseT.EOF = False

50:         Select Case dseT.Fields.Item("parEmpNroSequencial").Value

                ' If several rows match, the last one read wins.
                Case 25
60:                 filial_resp = Trim(dseT.Fields.Item("parEmpConteudoParam").Value)

            End Select
80:         dseT.MoveNext()

        Loop

90:     If filial_resp = "" Then
100:        I = oErr.CR_Msg(376, 16, "DIRF")
110:        fPesqPrDirfEmp = -1
120:        GoTo L0
        End If

130:    fPesqPrDirfEmp = 0

' Closes the recordset on both the success and failure paths.
L0:
140:    If Not dseT Is Nothing Then dseT.Close()
150:    dseT = Nothing
160:    Sql = ""
170:    Exit Function
' Same recovery scheme as the other lookups: 4 retries, 5 continues, otherwise -1.
L1:
180:    I = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
190:    Select Case I
            Case 4
200:            Resume
            Case 5
210:            Resume Next
        End Select
220:    fPesqPrDirfEmp = -1
230:    Resume L0
    End Function

    ''' <summary>
    ''' Strips leading zeros from the first 10 characters of the value and appends its last 3. For
    ''' example "0000001234567" becomes "0000001234" plus "567", giving "1234567". It returns ""
    ''' when CR_fFormataValor gives 0 or when any of the first 10 characters is not a valid CDbl
    ''' input.
    ''' </summary>
    Private Function fFmtVlr13x2(ByVal pValor As Object) As String

10:     On Error GoTo L0
        Dim sValor13x2 As String = ""
        ' Stays True until the first non-zero digit, after which every remaining character is
        ' copied, including inner zeros.
        Dim bDesprezaVl0 As Boolean
        Dim I As Short
        Dim sDecimal, sReais As String

20:     sDecimal = ""
30:     sReais = ""
40:     I = 0

60:     If Not oLib.CR_fFormataValor(pValor) <> 0 Then
70:         fFmtVlr13x2 = ""
80:         Exit Function
        End If

90:     sDecimal = Strings.Right(CStr(pValor), 3)

100:    sReais = Strings.Left(CStr(pValor), 10)

110:    bDesprezaVl0 = True
120:    sValor13x2 = ""
130:    For I = 1 To 10

140:        If bDesprezaVl0 = True Then
150:            If CDbl(Mid(sReais, I, 1)) <> 0 Then
160:                sValor13x2 = sValor13x2 & Mid(sReais, I, 1)
170:                bDesprezaVl0 = False
                End If
            Else
180:            sValor13x2 = sValor13x2 & Mid(sReais, I, 1)
            End If

        Next I

190:    fFmtVlr13x2 = sValor13x2 & sDecimal
200:    Exit Function

' Any conversion error, such as a non-digit or a value shorter than 10 characters, yields an empty
' string.
L0:
210:    fFmtVlr13x2 = ""

    End Function

    ''' <summary>
    ''' Same zero-stripping as fFmtVlr13x2 but over 2 leading characters plus the last 2. For
    ''' example "0525" becomes "05" and "25", giving "525"; when both leading characters are zero
    ''' only the last 2 remain.
    ''' </summary>
    Private Function fFmtVlr3x1(ByVal pValor As Object) As String

10:     On Error GoTo L0
        Dim sValor13x2 As String = ""
        Dim bDesprezaVl0 As Boolean
        Dim I As Short
        Dim sDecimal, sReais As String

20:     sDecimal = ""
30:     sReais = ""
40:     I = 0

60:     If Not oLib.CR_fFormataValor(pValor) <> 0 Then
70:         fFmtVlr3x1 = ""
80:         Exit Function
        End If

90:     sDecimal = Strings.Right(CStr(pValor), 2)

100:    sReais = Strings.Left(CStr(pValor), 2)

110:    bDesprezaVl0 = True
120:    sValor13x2 = ""
130:    For I = 1 To 2

140:        If bDesprezaVl0 = True Then
150:            If CDbl(Mid(sReais, I, 1)) <> 0 Then
160:                sValor13x2 = sValor13x2 & Mid(sReais, I, 1)
170:                bDesprezaVl0 = False
                End If
            Else
180:            sValor13x2 = sValor13x2 & Mid(sReais, I, 1)
            End If

        Next I

190:    fFmtVlr3x1 = sValor13x2 & sDecimal
200:    Exit Function

' A conversion error returns an empty string instead of a partly built value.
L0:
210:    fFmtVlr3x1 = ""
    End Function

End Class
