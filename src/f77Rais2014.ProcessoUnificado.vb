' Builds the data that the RAIS form needs for a unified company and looks up a social-security
' guide. fMontaProcUnif reads company parameter 30 of the logged-in company to find the unifying
' company (sCodEmpUnif). It gathers every company whose parameter 30 names that same company into
' tbEmpUnif. It then reads branch parameter 39 of those companies into the parallel arrays tbEmp,
' tbFil and tbFilUni. fPesqGrp fills the form-level address and phone fields from a GPRS row of
' sCodEmp. Both functions return 0 on success and -1 (True converted to Short) after showing a
' message.
Imports VBLibrary

Partial Friend Class f77Rais2014
    Inherits VB6Form
    ''' <summary>
    ''' Returns 0 only when parameter 30 names an existing company and every branch found carries a
    ''' valid parameter 39; any failure aborts the whole build at the first bad row.
    ''' </summary>
    Private Function fMontaProcUnif() As Short
        Dim sSQL As String = ""
        Dim tb As ADODB.Recordset
        Dim i As Short
        Dim j As Short
        Dim k As Short
        'Variável local para o nome da filial
        Dim sNomeEmp As String = ""
        Dim sNomeFil As String = ""

        On Error GoTo TrataErro

        'Verificar o parâmetro de unificação de empresas
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
        sSQL = sSQL & " AND parEmpNroSequencial = 30"
        sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"
        tb = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        ' A missing row, a null content and a blank content all give the same message and the same
        ' -1 result.
        If Not tb.EOF Then
            If Not IsDBNull(tb.Fields("parEmpConteudoParam").Value) Then
                If Trim(tb.Fields("parEmpConteudoParam").Value) <> "" Then
                    ' Kept in the form-level field because the next query and the branch lookup
                    ' below both need it.
                    sCodEmpUnif = Trim(tb.Fields("parEmpConteudoParam").Value)
                    sNomeEmp = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sNomeEmp) = "" Then
                        VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        ' Jumping to Libera_Tabela closes the open recordset before leaving.
                        fMontaProcUnif = True : GoTo Libera_Tabela
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = True : GoTo Libera_Tabela
                End If
            Else
                VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = True : GoTo Libera_Tabela
            End If
        Else
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True : GoTo Libera_Tabela
        End If

        ' Matches on content rather than on company, so the logged-in company is among the
        ' results, since its own row holds this value.
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSQL = sSQL & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
        tb.Close()
        tb = Nothing
        tb = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)

        'Guardar as Empresas que serão impressas na matriz
        i = 0
        ' tbEmpUnif is filled from index 1 and index 0 is left unused; for example, three rows
        ' give tbEmpUnif(1) to tbEmpUnif(3), with the upper bound equal to the count.
        Do While Not tb.EOF
            i = i + 1
            ReDim Preserve tbEmpUnif(i)
            tbEmpUnif(i) = tb.Fields("parEmpCodEmpresa").Value
            tb.MoveNext()
        Loop

        ' The branch query below needs at least one company to build its WHERE group.
        If i = 0 Then
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True : GoTo Libera_Tabela
        End If

        'RETORNA AS FILIAIS QUE SERÃO IMPRESSAS
        sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"
        ' For companies 01 and 02 this yields " (parFilCodEmpresa = '01' OR parFilCodEmpresa =
        ' '02')"; the parentheses make the later AND apply to the whole group.
        For k = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            If k = 1 Then
                sSQL = sSQL & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(k), "'", "''") & "'"
            Else
                sSQL = sSQL & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(k), "'", "''") & "'"
            End If
        Next k
        sSQL = sSQL & ")"
        sSQL = sSQL & " AND parFilNroSequencial = 39"
        sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
        tb.Close()
        tb = Nothing
        tb = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        ' When a row fails, the arrays keep the rows already added before the abort.
        If Not tb.EOF Then
            i = 0
            Do While Not tb.EOF
                If Not IsDBNull(tb.Fields("parFilConteudoParam").Value) Then
                    If Trim(tb.Fields("parFilConteudoParam").Value) <> "" Then
                        ' The unified company, whose branch parameter 39 names.
                        oModObj.CR_CodEmpresa = sCodEmpUnif
                        sNomeFil = oModObj.CR_fGetNomeFilial(tb.Fields("parFilConteudoParam").Value)
                        If Trim(sNomeFil) = "" Then
                            VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, _
                                  "Crítica" & " ('" & tb.Fields("parFilCodEmpresa").Value & "'-" _
                                  & tb.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = True : GoTo Libera_Tabela
                        End If
                        i = i + 1
                        ' The three arrays share one index, so entry i maps company and branch to
                        ' the unified branch, in the company-then-branch order of the query.
                        ReDim Preserve tbEmp(i), tbFil(i), tbFilUni(i)
                        tbEmp(i) = tb.Fields("parFilCodEmpresa").Value
                        tbFil(i) = tb.Fields("parFilNroFilial").Value
                        tbFilUni(i) = tb.Fields("parFilConteudoParam").Value
                    Else
                        VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, _
                              "Crítica" & " ('" & tb.Fields("parFilCodEmpresa").Value & "'-" _
                              & tb.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = True : GoTo Libera_Tabela
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, _
                          "Crítica" & " ('" & tb.Fields("parFilCodEmpresa").Value & "'-" _
                          & tb.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = True : GoTo Libera_Tabela
                End If
                tb.MoveNext()
            Loop
        Else
            VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True : GoTo Libera_Tabela
        End If
        fMontaProcUnif = 0

Libera_Tabela:
        ' tb is checked because the error path can reach cleanup before any recordset was
        ' assigned.
        If Not tb Is Nothing Then
            tb.Close()
        End If
        tb = Nothing
        sSQL = ""
        Exit Function

TrataErro:
        ' A handler result of 4 retries the failing statement and 5 continues after it; any other
        ' value marks failure and goes to cleanup.
        j = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "MontaProcUnificado")
        Select Case j
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fMontaProcUnif = True
        Resume Libera_Tabela
    End Function

    ''' <summary>
    ''' Returns 0 when the guide exists and its phone splits into two numeric parts; otherwise it
    ''' returns -1.
    ''' </summary>
    Private Function fPesqGrp(ByRef pCodGRPS As Short) As Short
        'Pesquisa a guia CEI
        Dim sSQL As String = ""
        Dim tb As ADODB.Recordset
        Dim k As Short

        Dim sDadosTmp As String = ""
        Dim iPos As Short

        On Error GoTo TrataErro

        ' The defaults are reset first so that a failed lookup leaves placeholders instead of the
        ' previous guide's values.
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

        ' This uses sCodEmp, not the unified company, so the guide is searched under the current
        ' company.
        sSQL = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        sSQL = sSQL & " AND grpCodGrps = " & pCodGRPS
        tb = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)

        If tb.EOF Then
            VB6Methods.MsgBox6("Guia da previdência inexistente! (" & pCodGRPS & ")", MsgBoxStyle.Information, "Crítica")
            fPesqGrp = True
        Else
            rua = tb.Fields("grpEndRuaCEI").Value
            numero = tb.Fields("grpEndNumeroCEI").Value
            complem = tb.Fields("grpEndComplemCEI").Value
            bairro = tb.Fields("grpEndBairroCEI").Value
            cep = tb.Fields("grpEndCEPCEI").Value
            cdmunic = tb.Fields("grpCodMunIBGE").Value
            cidade = tb.Fields("grpEndCidadeCEI").Value
            estado = tb.Fields("grpEndEstadoCEI").Value

            ' The phone must look like "DDD-number"; for "11-55551234", iPos is 3, which gives DDD
            ' "11" and number "55551234", because Mid reads to the end.
            sDadosTmp = Trim(tb.Fields("grpTelefoneCEI").Value)
            iPos = InStr(sDadosTmp, "-")
            If iPos = 0 Then
                ' All three format failures show message 374 and leave the phone fields at "0",
                ' while the address fields are already filled.
                k = oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                fPesqGrp = True : GoTo Libera_Tabela
            End If

            If Not VB6Methods.IsNumeric6(Mid(sDadosTmp, 1, iPos - 1)) Then
                k = oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                fPesqGrp = True : GoTo Libera_Tabela
            ElseIf Not VB6Methods.IsNumeric6(Mid(sDadosTmp, iPos + 1, VB6Methods.Len6(sDadosTmp))) Then
                k = oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                fPesqGrp = True : GoTo Libera_Tabela
            Else
                DDDTelefoneGrp = Mid(sDadosTmp, 1, iPos - 1)
                NroTelefoneGrp = Mid(sDadosTmp, iPos + 1, VB6Methods.Len6(sDadosTmp))
            End If
            fPesqGrp = False
        End If

Libera_Tabela:
        If Not tb Is Nothing Then
            tb.Close()
        End If
        tb = Nothing
        sSQL = ""
        Exit Function

TrataErro:
        ' Same recovery as above: 4 retries, 5 continues, and anything else returns -1 after
        ' closing the recordset.
        k = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "RAIS Grp: " & pCodGRPS)
        Select Case k
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqGrp = True
        Resume Libera_Tabela
    End Function

End Class
