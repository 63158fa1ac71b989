' Partial form code that sets up and tears down the DIRF screen and looks up branch and company
' data for it. On load, the shared database connection and database class are handed to oDrf,
' oDrfOcor and oDrfDet, and a report manager is created; on unload, open recordsets are closed and
' the active-process counter is lowered again. The branch lookups query FILIAL by company and
' branch number and fill form-level fields or return a CNPJ/CPF. When chkProcUnif is checked, they
' retry with each company code in tbEmpUnif. fPesqPrDirfEmp loads the responsible branch into
' filial_resp, and fFmtVlr13x2 strips leading zeros from a fixed-width value.
Partial Class f76Dirf2018ES
    Inherits VBLibrary.VB6Form

    'Filial responsavel

    Private Sub Form_Load() Handles MyBase.Load
        CR77Lib.setaHelpContextID(Me)
        Me.Top = 45
        Me.Left = 45
        Me.Icon = CR77LibView.FMDI.Icon
        CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

        ' Restricao de Empresa
        If CR77Lib.oSegMgr.CR_Restricao = 0 Then
            Me.chkGlobal.Enabled = True
        Else
            Me.chkGlobal.Enabled = False
        End If
        Me.chkGlobal.Enabled = False
        sCodEmp = CR77LibLogin.HSIS.CodEmpresa

        ' All three data objects must share the login session's connection and database class
        ' before any query runs. oDrfDet exposes the same settings under different property names.
        With oDrf
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With

        With oDrfOcor
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With

        With oDrfDet
            .BDConexao = CR77LibLogin.HSIS.BDConexao
            .BDClasse = CR77LibLogin.HSIS.BDClasse
        End With

        ' Only these two custom IDs show the chkExigSusp option. Every other installation hides
        ' it.
        If CR77LibLogin.HSIS.CustomID = "CST0037" Or _
           CR77LibLogin.HSIS.CustomID = "DMS0000" Then
            Me.chkExigSusp.Visible = True
        Else
            Me.chkExigSusp.Visible = False
        End If

        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        CR77Lib.oAudit.CR_Registra("DIRF")

        ' Counts this screen as an active generation process. Form_Unload decrements the counter,
        ' so the two must stay paired.
        CR77Lib.I_ProcGeracaoAtivo += 1
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        ' With Resume Next, a failure while closing a recordset or disposing still lets the
        ' pointer reset and the counter decrement run.
        On Error Resume Next
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' Retonar para o Drive Original
        ChDrive(CR77LibLogin.HSIS.Drive)

        ' dsethea and dsetdet may never have been opened, so each one is closed only if it exists.
        If Not IsNothing(dsethea) Then
            dsethea.Close()
            dsethea = Nothing
        End If
        If Not IsNothing(dsetdet) Then
            dsetdet.Close()
            dsetdet = Nothing
        End If
        Sql = ""

        Me.Dispose()

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        CR77Lib.I_ProcGeracaoAtivo -= 1
    End Sub

    'Rotina generica para qualquer empresa
    Private Function fPesqCgcCompl(ByRef PNroFilial) As String
        On Error GoTo TrataErro
        Dim sSql As String
        Dim Retorno As Short
        Dim rdoPesqCgcCompl As ADODB.Recordset
        Dim iNumRegLinha As Short
        Dim empresaUnif As String

        ' tipoFilial is cleared up front so a failed lookup never leaves the previous branch's
        ' type behind.
        fPesqCgcCompl = ""
        tipoFilial = ""
        empresaUnif = sCodEmp
        iNumRegLinha = 0
Proxima:
        ' The branch number is appended without quotes, so it must be numeric. Only the company
        ' code is escaped.
        sSql = "SELECT * " & _
               "FROM FILIAL " & _
               "WHERE filCodEmpresa = '" & Replace(empresaUnif, "'", "''") & "' and  " & _
                     "filNroFilial = " & PNroFilial

        rdoPesqCgcCompl = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If rdoPesqCgcCompl.EOF Then
            If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & empresaUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            Else
                ' The fallback starts at index 1 of tbEmpUnif and stops past its upper bound. For
                ' example, with an upper bound of 2, the codes tried are sCodEmp, then
                ' tbEmpUnif(1), then tbEmpUnif(2), and only then is the "not found" message shown.
                iNumRegLinha = iNumRegLinha + 1

                If Not (iNumRegLinha > VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)) Then
                    empresaUnif = tbEmpUnif(iNumRegLinha)
                    rdoPesqCgcCompl.Close()
                    rdoPesqCgcCompl = Nothing
                    GoTo Proxima
                End If
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & empresaUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            End If
        Else
            ' With opTpProc(0) selected, sTpEmpresa decides the document: "1" takes filCGCCompleto
            ' and any other value takes filCPFNumero. With any other option, the document is
            ' chosen per branch and recorded in tipoFilial.
            If opTpProc(0).Value = True Then
                If Trim(sTpEmpresa) = "1" Then
                    fPesqCgcCompl = rdoPesqCgcCompl.Fields("filCGCCompleto").Value
                Else
                    fPesqCgcCompl = rdoPesqCgcCompl.Fields("filCPFNumero").Value
                End If
            Else
                ' filCGCCompleto is used only when it is neither null nor blank. Otherwise the CPF
                ' is returned and tipoFilial becomes "2".
                If Not IsDBNull(rdoPesqCgcCompl.Fields("filCGCCompleto").Value) _
                    AndAlso Trim(rdoPesqCgcCompl.Fields("filCGCCompleto").Value) <> "" Then
                    fPesqCgcCompl = rdoPesqCgcCompl.Fields("filCGCCompleto").Value
                    tipoFilial = "1"
                Else
                    fPesqCgcCompl = rdoPesqCgcCompl.Fields("filCPFNumero").Value
                    tipoFilial = "2"
                End If
            End If
        End If

PesqCgcComplEnd:
        If Not rdoPesqCgcCompl Is Nothing Then rdoPesqCgcCompl.Close()
        rdoPesqCgcCompl = Nothing
        sSql = ""
        Exit Function

TrataErro:
        ' A handler result of 4 retries the failing statement and 5 skips it. Any other result
        ' returns "-1" and goes through the normal cleanup.
        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
        Select Case Retorno
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqCgcCompl = "-1"
        Resume PesqCgcComplEnd
    End Function

    Private Function fPesqFil(ByRef PNroFilial) As Short
        On Error GoTo TrataErro
        Dim sSql As String
        Dim Retorno As Short
        Dim rdoPesqFil As ADODB.Recordset
        Dim filTelefone As String
        Dim foneAux As String
        Dim empresaUnif As String
        Dim iNumRegLinha As Short

        ' Defaults are a single space for text and "0" for numbers, so a caller never sees an
        ' empty field even when the lookup fails.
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

        empresaUnif = sCodEmp

        iNumRegLinha = 0
Proxima:
        sSql = "SELECT * " & _
               "FROM FILIAL " & _
               "WHERE filCodEmpresa = '" & Replace(empresaUnif, "'", "''") & "'"
        sSql = sSql & " AND filNroFilial = " & PNroFilial

        rdoPesqFil = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If rdoPesqFil.EOF Then
            If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & empresaUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            Else
                iNumRegLinha = iNumRegLinha + 1

                If Not (iNumRegLinha > VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)) Then
                    empresaUnif = tbEmpUnif(iNumRegLinha)
                    rdoPesqFil.Close()
                    rdoPesqFil = Nothing
                    GoTo Proxima
                End If
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & empresaUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            End If
        Else
            nomeFilial = Trim("" & rdoPesqFil.Fields("filNomeFilial").Value)
            cpfRespCNPJ = Trim("" & rdoPesqFil.Fields("filCPFNumero").Value)

            ' rua is built from the text that CR_fGetCodPteCarac returns for the branch's
            ' filCodTipoLogradouro code under "TPLOGRAD", followed by a space and filEndRua.
            rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rdoPesqFil.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & rdoPesqFil.Fields("filEndRua").Value
            numero = "" & rdoPesqFil.Fields("filEndNumero").Value
            complem = "" & rdoPesqFil.Fields("filEndComplem").Value
            bairro = "" & rdoPesqFil.Fields("filEndBairro").Value
            cep = "" & rdoPesqFil.Fields("filEndCEP").Value
            cidade = "" & rdoPesqFil.Fields("filEndCidade").Value
            estado = "" & rdoPesqFil.Fields("filEndEstado").Value
            filTelefone = Trim("" & rdoPesqFil.Fields("filTelefone").Value)
            ' The phone must look like "area-number" with both parts numeric. For example,
            ' "11-55551234" gives a hyphen position of 3, so dddtelef is "11" and Telefone is
            ' "55551234".
            Retorno = InStr(filTelefone, "-")
            If Retorno = 0 Then
                Retorno = CR77Lib.oErr.CR_Msg(374, 16, "DIRF") ' EsquemaConteudoFone
                ' A bad phone sets -1 but leaves the address fields already filled. Only a fully
                ' valid phone and fax reach the 0 result.
                fPesqFil = -1
            ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(filTelefone, 1, Retorno - 1)) Then
                Retorno = CR77Lib.oErr.CR_Msg(374, 16, "DIRf") ' EsquemaConteudoFone
                fPesqFil = -1
            ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(filTelefone, Retorno + 1, VBLibrary.VB6Methods.Len6(filTelefone))) Then
                Retorno = CR77Lib.oErr.CR_Msg(374, 16, "DIRF") ' EsquemaConteudoFone
                fPesqFil = -1
            Else
                dddtelef = Mid(filTelefone, 1, Retorno - 1)
                Telefone = Mid(filTelefone, Retorno + 1, VBLibrary.VB6Methods.Len6(filTelefone))
                ' A null fax keeps "0". A present fax must pass the same "area-number" check, but
                ' only the part after the hyphen is kept.
                If Not IsDBNull(rdoPesqFil.Fields("filFax").Value) Then
                    foneAux = Trim("" & rdoPesqFil.Fields("filFax").Value)
                    Retorno = InStr(foneAux, "-")
                    If Retorno = 0 Then
                        Retorno = CR77Lib.oErr.CR_Msg(375, 16, "DIRF") ' EsquemaDDDFone
                        fPesqFil = -1
                        GoTo PesqFilEnd
                    ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(foneAux, 1, Retorno - 1)) Then
                        Retorno = CR77Lib.oErr.CR_Msg(375, 16, "DIRf") ' EsquemaDDDFone
                        fPesqFil = -1
                        GoTo PesqFilEnd
                    ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(foneAux, Retorno + 1, VBLibrary.VB6Methods.Len6(foneAux))) Then
                        Retorno = CR77Lib.oErr.CR_Msg(375, 16, "DIRF") ' EsquemaDDDFone
                        fPesqFil = -1
                        GoTo PesqFilEnd
                    Else
                        Fax = Mid(foneAux, Retorno + 1, VBLibrary.VB6Methods.Len6(foneAux))
                    End If
                Else
                    Fax = "0"
                End If
                fPesqFil = 0
            End If
        End If

PesqFilEnd:
        If Not rdoPesqFil Is Nothing Then rdoPesqFil.Close()
        rdoPesqFil = Nothing
        sSql = ""
        Exit Function

TrataErro:
        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
        Select Case Retorno
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqFil = -1
        Resume PesqFilEnd
    End Function

    Private Function fPesqPrDirfEmp() As Short
        On Error GoTo TrataErro
        Dim sSql As String
        Dim Retorno As Short

        Dim rdoPesqPrDirfEmp As ADODB.Recordset
        filial_resp = ""
        sSql = "SELECT * " & _
               "FROM PARAMETRO_EMPRESA " & _
               "WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        ' The query already restricts to sequence 25. If several rows come back, the loop leaves
        ' filial_resp holding the last one.
        sSql = sSql & " AND parEmpNroSequencial = 25"
        rdoPesqPrDirfEmp = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        Do While Not rdoPesqPrDirfEmp.EOF
            Select Case rdoPesqPrDirfEmp.Fields("parEmpNroSequencial").Value
                Case 25
                    filial_resp = Trim(rdoPesqPrDirfEmp.Fields("parEmpConteudoParam").Value)
            End Select
            rdoPesqPrDirfEmp.MoveNext()
        Loop

        ' A missing or blank parameter shows message 376 and returns -1, so callers must stop
        ' before using filial_resp.
        If filial_resp = "" Then
            Retorno = CR77Lib.oErr.CR_Msg(376, 16, "DIRF") ' ParamDefFilResponDirf
            fPesqPrDirfEmp = -1
            GoTo PesqPrDirfEmpEnd
        End If
        fPesqPrDirfEmp = 0
PesqPrDirfEmpEnd:
        If Not rdoPesqPrDirfEmp Is Nothing Then rdoPesqPrDirfEmp.Close()
        rdoPesqPrDirfEmp = Nothing
        sSql = ""
        Exit Function

TrataErro:
        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
        Select Case Retorno
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqPrDirfEmp = -1
        Resume PesqPrDirfEmpEnd
    End Function

    Private Function fFmtVlr13x2(ByVal pValor) As String
        Dim iCont As Short
        Dim Resultado As String
        Dim ParteInt As String
        Dim ParteDec As String
        Dim bZero As Boolean

        On Error GoTo TrataErro

        ' Returns an empty string whenever CR_fFormataValor reports 0 for the input.
        If CR77Lib.oLib.CR_fFormataValor(pValor) = 0 Then fFmtVlr13x2 = "" : Exit Function
        ' The last three characters are kept as they are, and the first ten are scanned for
        ' leading zeros. For example, "0000001234056" gives "0000001234" and "056", which produce
        ' "1234056".
        ParteDec = Strings.Right(pValor, 3)
        ParteInt = Strings.Left(pValor, 10)
        bZero = True
        Resultado = ""
        For iCont = 1 To 10
            ' Characters are copied only from the first nonzero one onward. If all ten are zero,
            ' the result is just the three trailing characters.
            If bZero Then
                If Mid(ParteInt, iCont, 1) <> 0 Then
                    Resultado = Resultado & Mid(ParteInt, iCont, 1)
                    bZero = False
                End If
            Else
                Resultado = Resultado & Mid(ParteInt, iCont, 1)
            End If
        Next
        fFmtVlr13x2 = Resultado & ParteDec
        Exit Function
TrataErro:
        ' Any conversion error, such as a non-digit in the first ten characters, yields an empty
        ' string.
        fFmtVlr13x2 = ""
    End Function
End Class
