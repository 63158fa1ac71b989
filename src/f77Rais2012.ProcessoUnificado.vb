' Two helpers load RAIS settings into the form's shared fields. fMontaProcUnif reads company
' parameter 30 to find the unifying company code (sCodEmpUnif). It then collects every company
' whose parameter 30 holds that same code into tbEmpUnif, and reads branch parameter 39 for all of
' them into the parallel arrays tbEmp, tbFil and tbFilUni. fPesqGrp loads one GPRS row's address
' fields and splits its phone number. Both return 0 on success and -1 after showing a message, and
' both close their recordset at Fim.
Imports VBLibrary

Partial Friend Class f77Rais2012
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 only when every branch row with parameter 39 has a valid value. On -1 the arrays
    ''' may be left partly filled by earlier rows.
    ''' </summary>
    Private Function fMontaProcUnif() As Short
        '---------------------------------
        'VRS001
        Dim sSQL As String
        sSQL = ""
        Dim i, j, Resp As Short
        Dim wNomeEmp As String
        Dim wNomeFil As String
        Dim TabPEP As ADODB.Recordset
        wNomeEmp = ""
        wNomeFil = ""

        On Error GoTo TrataErro
        ' Single quotes are doubled so a company code containing an apostrophe stays inside the
        ' SQL literal.
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA " & "WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
        sSQL = sSQL & " AND parEmpNroSequencial = 30"
        sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"
        TabPEP = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        ' A missing row, a null value and a blank value all give the same message and -1.
        If Not TabPEP.EOF Then
            If Not IsDBNull(TabPEP.Fields("parEmpConteudoParam").Value) Then
                If Trim(TabPEP.Fields("parEmpConteudoParam").Value) <> "" Then
                    sCodEmpUnif = Trim(TabPEP.Fields("parEmpConteudoParam").Value)
                    ' An empty name from the lookup is taken to mean the referenced company does
                    ' not exist.
                    wNomeEmp = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(wNomeEmp) = "" Then
                        VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = -1
                        GoTo Fim
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = -1
                    GoTo Fim
                End If
            Else
                VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo Fim
            End If
        Else
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo Fim
        End If

        ' This matches every company pointing at the same unifying code, including the current
        ' company whose row was just read.
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSQL = sSQL & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
        TabPEP.Close()
        TabPEP = Nothing
        TabPEP = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        i = 0
        While Not TabPEP.EOF
            i = i + 1
            ' The array grows by one per row and index 0 is never used, so three matching
            ' companies give tbEmpUnif(1) to tbEmpUnif(3) with UBound 3.
            ReDim Preserve tbEmpUnif(i)
            tbEmpUnif(i) = TabPEP.Fields("parEmpCodEmpresa").Value
            TabPEP.MoveNext()
        End While

        If i = 0 Then
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
        Else
            ' The codes are joined with OR inside one parenthesis. For codes "01" and "05" this
            ' gives "WHERE (parFilCodEmpresa = '01' OR parFilCodEmpresa = '05') AND
            ' parFilNroSequencial = 39".
            sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            For j = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If j = 1 Then
                    sSQL = sSQL & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(j), "'", "''") & "'"
                Else
                    sSQL = sSQL & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(j), "'", "''") & "'"
                End If
            Next j
            sSQL = sSQL & ")"
            sSQL = sSQL & " AND parFilNroSequencial = 39"
            sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
            TabPEP.Close()
            TabPEP = Nothing
            TabPEP = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

            ' If none of the grouped companies has any branch row for parameter 39, the build
            ' fails.
            If Not TabPEP.EOF Then
                i = 0
                While Not TabPEP.EOF
                    ' A single branch with a null or blank parameter aborts the whole build, so
                    ' the arrays hold only the branches read before it.
                    If Not IsDBNull(TabPEP.Fields("parFilConteudoParam").Value) Then
                        If Trim(TabPEP.Fields("parFilConteudoParam").Value) <> "" Then

                            ' The current company is switched to the unifying code first, so the
                            ' parameter value is resolved as a branch of the unifying company, not
                            ' of the row's own company.
                            CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
                            wNomeFil = CR77Lib.oModObj.CR_fGetNomeFilial((TabPEP.Fields("parFilConteudoParam").Value))
                            If Trim(wNomeFil) = "" Then
                                VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & TabPEP.Fields("parFilCodEmpresa").Value & "'-" & TabPEP.Fields("parFilNroFilial").Value & ")")
                                fMontaProcUnif = -1
                                GoTo Fim
                            End If

                            ' The three arrays share index i, so tbEmp(i), tbFil(i) and
                            ' tbFilUni(i) together describe one source branch and the unified
                            ' branch it maps to.
                            i = i + 1
                            ReDim Preserve tbEmp(i)
                            ReDim Preserve tbFil(i)
                            ReDim Preserve tbFilUni(i)
                            tbEmp(i) = TabPEP.Fields("parFilCodEmpresa").Value
                            tbFil(i) = TabPEP.Fields("parFilNroFilial").Value
                            tbFilUni(i) = TabPEP.Fields("parFilConteudoParam").Value
                        Else
                            VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & TabPEP.Fields("parFilCodEmpresa").Value & "'-" & TabPEP.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo Fim
                        End If
                    Else
                        VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & TabPEP.Fields("parFilCodEmpresa").Value & "'-" & TabPEP.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo Fim
                    End If
                    TabPEP.MoveNext()
                End While
            Else
                VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo Fim
            End If
            fMontaProcUnif = 0
        End If
' Success and every failure path pass through here, so the recordset is closed once whichever way
' the function ends.
Fim:
        If Not TabPEP Is Nothing Then TabPEP.Close()
        TabPEP = Nothing
        sSQL = ""
        Exit Function

TrataErro:
        ' A response of 4 re-runs the failing statement and 5 skips to the next one. Any other
        ' response returns -1 through Fim.
        Resp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "MontaProcUnificado")
        If Resp = 4 Then
            Resume
        ElseIf Resp = 5 Then
            Resume Next
        End If
        fMontaProcUnif = -1
        Resume Fim

    End Function

    ''' <summary>
    ''' The GPRS lookup uses sCodEmp, not the unifying code. Its results are returned through form
    ''' fields rather than the return value, and pCodGRPS is only read.
    ''' </summary>
    Private Function fPesqGrp(ByRef pCodGRPS As Short) As Short
        '-----------------------------
        'VRS001
        Dim SQL As String
        SQL = ""
        Dim iPos, Resp As Short
        Dim wTefCEI As String
        Dim Tabgrps As ADODB.Recordset
        wTefCEI = ""

        'TABELA DE GRPS
        On Error GoTo TrataErro

        ' The fields are reset to blanks or "0" first, so a missing row does not leave values from
        ' the previous GPRS in place.
        rua = " "
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cdmunic = "0"
        cidade = " "
        estado = " "
        DDDTelefoneGrp = "0"
        NroTelefoneGrp = "0"

        SQL = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        SQL = SQL & " AND grpCodGrps = " & pCodGRPS
        Tabgrps = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
        If Tabgrps.EOF Then
            VB6Methods.MsgBox6("Guia da previdência inexistente! (" & pCodGRPS & ")", MsgBoxStyle.Information, "Crítica")
            fPesqGrp = -1
        Else
            ' Address fields are set before the phone is validated, so on a bad phone they keep
            ' the new values while DDDTelefoneGrp and NroTelefoneGrp stay "0".
            rua = Tabgrps.Fields("grpEndRuaCEI").Value
            numero = Tabgrps.Fields("grpEndNumeroCEI").Value
            complem = Tabgrps.Fields("grpEndComplemCEI").Value
            bairro = Tabgrps.Fields("grpEndBairroCEI").Value
            cep = Tabgrps.Fields("grpEndCEPCEI").Value
            cdmunic = Tabgrps.Fields("grpCodMunIBGE").Value
            cidade = Tabgrps.Fields("grpEndCidadeCEI").Value
            estado = Tabgrps.Fields("grpEndEstadoCEI").Value
            wTefCEI = Trim(Tabgrps.Fields("grpTelefoneCEI").Value)

            ' The phone must look like "DDD-number". For "11-32345678", iPos is 3, giving DDD "11"
            ' and number "32345678". With no hyphen or a non-numeric part, message 374 is shown
            ' and -1 returned.
            iPos = InStr(wTefCEI, "-")
            If iPos = 0 Then
                Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                fPesqGrp = -1
                GoTo Fim
            Else
                If Not VB6Methods.IsNumeric6(Mid(wTefCEI, 1, iPos - 1)) Then
                    Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                    fPesqGrp = -1
                    GoTo Fim
                Else
                    ' A length of the whole string passed to Mid simply takes everything after the
                    ' hyphen.
                    If Not VB6Methods.IsNumeric6(Mid(wTefCEI, iPos + 1, VB6Methods.Len6(wTefCEI))) Then
                        Resp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                        fPesqGrp = -1
                        GoTo Fim
                    Else
                        DDDTelefoneGrp = Mid(wTefCEI, 1, iPos - 1)
                        NroTelefoneGrp = Mid(wTefCEI, iPos + 1, VB6Methods.Len6(wTefCEI))
                        fPesqGrp = 0
                    End If
                End If
            End If
        End If

Fim:
        If Not Tabgrps Is Nothing Then Tabgrps.Close()
        Tabgrps = Nothing
        SQL = ""
        Exit Function

TrataErro:
        ' The GPRS code is added to the error context so the failing guide can be identified.
        ' Responses 4 and 5 behave as in fMontaProcUnif.
        Resp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "RAIS Grp: " & pCodGRPS)
        If Resp = 4 Then
            Resume
        ElseIf Resp = 5 Then
            Resume Next
        End If
        fPesqGrp = -1
        Resume Fim

    End Function

End Class
