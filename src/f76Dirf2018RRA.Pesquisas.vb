' Sets up a DIRF RRA generation form and reads branch and company parameter data from the database
' into form-level fields, with two helpers that strip leading zeros from numeric strings.
' Form_Load points four data objects at the shared HSIS connection, prepares the report manager
' and audit entry, and increments the shared counter of active generation processes; Form_Unload
' closes the two datasets and decrements that counter. The branch lookups query FILIAL and, when
' unified processing is checked, retry the query with each code in tbEmpUnif in turn. Each lookup
' signals failure with "-1" or -1 and fills shared fields on success, so callers must check the
' return before reading those fields.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = VBLibrary
Imports VBR = VBLibrary.VBRUN
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods

Partial Friend Class f76Dirf2018RRA
    Inherits VB6.VB6Form

    'variáveis Campos da Filial responsável pela Geração das Informações

    Private Sub Form_Load() Handles MyBase.Load

        CR77Lib.setaHelpContextID(Me)

        Me.Top = 45
        Me.Left = 45
        Me.Icon = CR77LibView.FMDI.Icon

        CRTBAR1.CR_MostraTitulo((HSIS.MostraTituloTBar))
        CRTBAR1.CR_SetBarra(("0000000"))

        If oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        ' Whatever the restriction check above decided, chkGlobal ends up disabled after this
        ' line.
        chkGlobal.Enabled = False

        sCodEmp = HSIS.CodEmpresa

        With oDrf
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

        ' The exigibility-suspension checkbox is shown only for these two custom installation IDs
        ' and hidden for every other.
        If HSIS.CustomID = "CST0037" Or HSIS.CustomID = "DMS0000" Then
            chkExigSusp.Visible = True
        Else
            chkExigSusp.Visible = False
        End If

        Report1 = New CRRelMgr80.CRGerenciadorRelatorios

        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        oAudit.CR_Registra(("DIRF"))

        ' Paired with the decrement in Form_Unload, so the shared counter tracks how many of these
        ' forms are open.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

        ' Errors are ignored so that a failing Close does not stop the remaining cleanup or leave
        ' the counter incremented.
        On Error Resume Next

        MousePointer = VBR.MousePointerConstants.vbHourglass

        ChDrive(HSIS.Drive)

        If IsNothing(dsethea) = False Then
            dsethea.Close()
            dsethea = Nothing
        End If

        If IsNothing(dsetdet) = False Then
            dsetdet.Close()
            dsetdet = Nothing
        End If

        Sql = ""

        Me.Dispose()

        MousePointer = VBR.MousePointerConstants.vbDefault

        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1

    End Sub

    ''' <summary>
    ''' Returns the branch's CNPJ (filCGCCompleto) or CPF (filCPFNumero) as a string, or "-1" when
    ''' the branch is not found or an error is not resumed; in the second processing mode it also
    ''' sets tipoFilial to "1" for CNPJ or "2" for CPF.
    ''' </summary>
    Private Function fPesqCgcCompl(ByRef PNroFilial) As String
        Dim tbSql As String
        Dim rdoTmp As ADODB.Recordset
        Dim vl_retorno As String
        Dim Erro As Short
        Dim i As Short
        Dim sCodEmp_unif As String

        On Error GoTo TrataErro

        vl_retorno = ""
        tipoFilial = ""

        sCodEmp_unif = sCodEmp

        i = 0
Re_pesq:
        ' PNroFilial is appended unquoted, so it must be numeric; the company code has its quotes
        ' doubled before being embedded.
        tbSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmp_unif, "'", "''") & "' and  filNroFilial = " & PNroFilial

        rdoTmp = HSIS.BDConexao.Execute(tbSql, , 0)

        If rdoTmp.EOF Then
            If chkProcUnif.Value = VBR.CheckBoxConstants.vbUnchecked Then
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmp_unif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                vl_retorno = "-1"
            Else
                ' The body runs at most once per visit because it jumps back to Re_pesq, and i
                ' keeps its value, so each retry advances one index. With an upper bound of 2: i=1
                ' tries tbEmpUnif(1), i=2 tries tbEmpUnif(2), then i becomes 3, the loop is
                ' skipped and the check below reports the failure. Index 0 is never tried here.
                For i = i + 1 To UBound6(tbEmpUnif, 1)
                    sCodEmp_unif = tbEmpUnif(i)
                    rdoTmp.Close()
                    rdoTmp = Nothing
                    GoTo Re_pesq
                Next i

                If i > UBound6(tbEmpUnif, 1) Then
                    MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmp_unif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                    vl_retorno = "-1"
                End If
            End If
        Else
            ' With the first option, the company type sTpEmpresa picks the field; otherwise the
            ' branch's own data decides, using the CNPJ when it is non-null and not blank and
            ' falling back to the CPF.
            If (opTpProc(0).Value) = True Then
                If Trim(sTpEmpresa) = "1" Then
                    vl_retorno = rdoTmp.Fields("filCGCCompleto").Value
                Else
                    vl_retorno = rdoTmp.Fields("filCPFNumero").Value
                End If
            Else
                If Not IsDBNull(rdoTmp.Fields("filCGCCompleto").Value) Then
                    If Trim(rdoTmp.Fields("filCGCCompleto").Value) <> "" Then
                        vl_retorno = rdoTmp.Fields("filCGCCompleto").Value
                        tipoFilial = "1"
                    Else
                        vl_retorno = rdoTmp.Fields("filCPFNumero").Value
                        tipoFilial = "2"
                    End If
                Else
                    vl_retorno = rdoTmp.Fields("filCPFNumero").Value
                    tipoFilial = "2"
                End If
            End If
        End If


Exit_PesquisaCgcFilial:
        If Not rdoTmp Is Nothing Then
            rdoTmp.Close()
        End If
        rdoTmp = Nothing
        tbSql = ""
        fPesqCgcCompl = vl_retorno
        Exit Function

TrataErro:
        ' A handler result of 4 retries the failing statement and 5 skips it; any other result
        ' makes the function return "-1" through the cleanup block.
        Erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
        Select Case Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        vl_retorno = "-1"
        Resume Exit_PesquisaCgcFilial

    End Function

    ''' <summary>
    ''' Loads the branch name, CPF, address, phone and fax into form-level fields; returns 0 on
    ''' success and -1 when the branch is missing, the phone or fax is malformed, or an unresumed
    ''' error occurs.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial) As Short
        Dim tbSql As String
        Dim rdoTmp As ADODB.Recordset
        Dim vl_retorno As Short
        Dim Erro As Short
        Dim i As Short
        Dim sCodEmp_unif As String
        Dim telefonefil As String
        Dim faxfil As String

        On Error GoTo TrataErro

        ' Placeholder defaults are set first so the fields hold known values even when the lookup
        ' fails part way.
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

        sCodEmp_unif = sCodEmp

        i = 0
Re_pesq:
        tbSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmp_unif, "'", "''") & "'"
        tbSql = tbSql & " AND filNroFilial = " & PNroFilial

        rdoTmp = HSIS.BDConexao.Execute(tbSql, , 0)

        If rdoTmp.EOF Then
            If chkProcUnif.Value = VBR.CheckBoxConstants.vbUnchecked Then
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmp_unif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                vl_retorno = -1
            Else
                For i = i + 1 To UBound6(tbEmpUnif, 1)
                    sCodEmp_unif = tbEmpUnif(i)
                    rdoTmp.Close()
                    rdoTmp = Nothing
                    GoTo Re_pesq
                Next i

                If i > UBound6(tbEmpUnif, 1) Then
                    MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmp_unif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                    vl_retorno = -1
                End If
            End If
        Else

            nomeFilial = Trim("" & rdoTmp.Fields("filNomeFilial").Value)
            cpfRespCNPJ = Trim("" & rdoTmp.Fields("filCPFNumero").Value)

            ' The street is built as the description of the street-type code followed by
            ' filEndRua.
            rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rdoTmp.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & rdoTmp.Fields("filEndRua").Value
            numero = "" & rdoTmp.Fields("filEndNumero").Value
            complem = "" & rdoTmp.Fields("filEndComplem").Value
            bairro = "" & rdoTmp.Fields("filEndBairro").Value
            cep = "" & rdoTmp.Fields("filEndCEP").Value
            cidade = "" & rdoTmp.Fields("filEndCidade").Value
            estado = "" & rdoTmp.Fields("filEndEstado").Value

            ' The phone must be stored as area code, dash, number: "11-5555" gives dddtelef "11"
            ' and Telefone "5555"; a missing dash or a non-numeric side shows message 374 and
            ' fails.
            telefonefil = Trim("" & rdoTmp.Fields("filTelefone").Value)
            ' From here i holds the dash position, no longer the retry index.
            i = InStr(telefonefil, "-")

            If i = 0 Then
                Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
                vl_retorno = -1
                GoTo Exit_PesquisaFilial
            End If

            If Not IsNumeric6(Mid(telefonefil, 1, i - 1)) Then
                Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRf")
                vl_retorno = -1
                GoTo Exit_PesquisaFilial
            End If

            If Not IsNumeric6(Mid(telefonefil, i + 1, Len6(telefonefil))) Then
                Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
                vl_retorno = -1
                GoTo Exit_PesquisaFilial
            End If

            dddtelef = Mid(telefonefil, 1, i - 1)
            Telefone = Mid(telefonefil, i + 1, Len6(telefonefil))

            ' A fax is optional; when present it must follow the same dash format (message 375
            ' otherwise), but only the part after the dash is kept, and a null fax becomes "0".
            If Not IsDBNull(rdoTmp.Fields("filFax").Value) Then
                faxfil = Trim("" & rdoTmp.Fields("filFax").Value)
                i = InStr(faxfil, "-")

                If i = 0 Then
                    Erro = CR77Lib.oErr.CR_Msg(375, 16, "DIRF")
                    vl_retorno = -1
                    GoTo Exit_PesquisaFilial
                End If

                If Not IsNumeric6(Mid(faxfil, 1, i - 1)) Then
                    Erro = CR77Lib.oErr.CR_Msg(375, 16, "DIRf")
                    vl_retorno = -1
                    GoTo Exit_PesquisaFilial
                End If

                If Not IsNumeric6(Mid(faxfil, i + 1, Len6(faxfil))) Then
                    Erro = CR77Lib.oErr.CR_Msg(375, 16, "DIRF")
                    vl_retorno = -1
                    GoTo Exit_PesquisaFilial
                End If

                Fax = Mid(faxfil, i + 1, Len6(faxfil))

            Else

                Fax = "0"

            End If

            ' Reached only after every phone and fax check has passed.
            vl_retorno = 0
        End If


Exit_PesquisaFilial:
        If Not rdoTmp Is Nothing Then
            rdoTmp.Close()
        End If
        rdoTmp = Nothing
        tbSql = ""
        fPesqFil = vl_retorno
        Exit Function

TrataErro:
        Erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
        Select Case Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        vl_retorno = -1
        Resume Exit_PesquisaFilial

    End Function

    ''' <summary>
    ''' Reads company parameter 25 into filial_resp; returns 0 when a non-blank value was found,
    ''' otherwise shows message 376 and returns -1.
    ''' </summary>
    Private Function fPesqPrDirfEmp() As Short
        Dim tbSql As String
        Dim vl_retorno As Short
        Dim rdoTmp As ADODB.Recordset
        Dim Erro As Short

        On Error GoTo TrataErro

        filial_resp = ""

        tbSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"

        tbSql = tbSql & " AND parEmpNroSequencial = 25"

        rdoTmp = HSIS.BDConexao.Execute(tbSql, , 0)

        ' If several rows match, the value from the last row read is kept.
        While Not rdoTmp.EOF
            Select Case rdoTmp.Fields("parEmpNroSequencial").Value
                Case 25
                    filial_resp = Trim(rdoTmp.Fields("parEmpConteudoParam").Value)
            End Select
            rdoTmp.MoveNext()
        End While

        If filial_resp = "" Then
            Erro = CR77Lib.oErr.CR_Msg(376, 16, "DIRF")
            vl_retorno = -1
            GoTo Exit_pesquisaParamEmpresa
        End If

        vl_retorno = 0

Exit_pesquisaParamEmpresa:
        If Not rdoTmp Is Nothing Then
            rdoTmp.Close()
        End If
        rdoTmp = Nothing
        tbSql = ""
        fPesqPrDirfEmp = vl_retorno
        Exit Function

TrataErro:
        Erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
        Select Case Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        vl_retorno = -1
        Resume Exit_pesquisaParamEmpresa

    End Function

    ''' <summary>
    ''' Drops leading zeros from the first ten characters and appends the last three unchanged:
    ''' "0000012345678" gives "12345" &amp; "678" = "12345678". If all ten are zeros, only the last
    ''' three characters are returned.
    ''' </summary>
    Private Function fFmtVlr13x2(ByVal pValor) As String
        Dim vTmp As String
        Dim i As Short
        Dim fAchouZero As Boolean
        Dim sDecimais As String
        Dim sEsquerda As String

        On Error GoTo TrataErro

        ' When the library check returns 0 the function exits without assigning a result, so the
        ' caller gets an empty value.
        If oLib.CR_fFormataValor(pValor) = 0 Then Exit Function

        sDecimais = VB.Right(pValor, 3)
        sEsquerda = VB.Left(pValor, 10)

        fAchouZero = True
        vTmp = ""

        For i = 1 To 10
            If fAchouZero Then
                ' The string character is compared with the number 0 under Option Strict Off, so
                ' it is converted to a number; a character that cannot be converted raises an
                ' error and ends the function through TrataErro.
                If Mid(sEsquerda, i, 1) <> 0 Then
                    vTmp = vTmp & Mid(sEsquerda, i, 1)
                    fAchouZero = False
                End If
            Else
                vTmp = vTmp & Mid(sEsquerda, i, 1)
            End If
        Next i
        fFmtVlr13x2 = vTmp & sDecimais

        Exit Function

' Any error ends the function with no result assigned.
TrataErro:

    End Function

    ''' <summary>
    ''' Same zero stripping on a short value: the first two characters lose leading zeros and the
    ''' last two are appended, so "0512" gives "5" &amp; "12" = "512".
    ''' </summary>
    Private Function fFmtVlr3x1(ByVal pValor) As String
        Dim vTmp As String
        Dim i As Short
        Dim fAchouZero As Boolean
        Dim sDecimais As String
        Dim sEsquerda As String

        On Error GoTo TrataErro

        If oLib.CR_fFormataValor(pValor) = 0 Then Exit Function

        sDecimais = VB.Right(pValor, 2)
        sEsquerda = VB.Left(pValor, 2)

        fAchouZero = True
        vTmp = ""

        For i = 1 To 2
            If fAchouZero Then
                If Mid(sEsquerda, i, 1) <> 0 Then
                    vTmp = vTmp & Mid(sEsquerda, i, 1)
                    fAchouZero = False
                End If
            Else
                vTmp = vTmp & Mid(sEsquerda, i, 1)
            End If
        Next i
        fFmtVlr3x1 = vTmp & sDecimais

        Exit Function

' Any error ends the function with no result assigned.
TrataErro:

    End Function

End Class
