' Builds the company and branch mapping used for unified processing, and loads the address and
' phone fields of one GPRS row. fMontaProcUnif reads company parameter 30 to find the unified
' company code, collects every company whose parameter 30 points to that code, then reads branch
' parameter 39 for those companies into three parallel arrays. fPesqGrp fills the shared address
' and phone variables from one GPRS row of sCodEmp. Both return 0 on success and -1 after showing
' a message, and both pass runtime errors to CR_TrataErros.
Imports VBLibrary

Partial Friend Class f77Rais2018AvPrj
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when sCodEmpUnif, tbEmpUnif, tbEmp, tbFil and tbFilUni are filled. Every failure
    ''' path shows a message and returns -1 through SaiFuncao, so callers must check the result
    ''' before using the arrays.
    ''' </summary>
    Private Function fMontaProcUnif() As Short

        Dim sSql As String = ""
        Dim i As Short
        Dim iCont As Short
        Dim sNomeEmp As String = ""
        Dim sNomeFil As String = ""

        On Error GoTo TrataErro

        ' Company parameter 30 of the logged-in company holds the unified company code. Quotes are
        ' doubled so the value stays inside the SQL literal.
        sSql = "SELECT * FROM PARAMETRO_EMPRESA" & " WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND parEmpNroSequencial = 30"
        sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"
        Dim Rst As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        ' A missing row, a null value and a blank value all give the same message and -1.
        If Not Rst.EOF Then
            If Not IsDBNull(Rst.Fields("parEmpConteudoParam").Value) Then
                If Trim(Rst.Fields("parEmpConteudoParam").Value) <> "" Then
                    sCodEmpUnif = Trim(Rst.Fields("parEmpConteudoParam").Value)
                    ' An empty name from CR_fBuscaEmpNome is taken to mean the code names no
                    ' existing company.
                    sNomeEmp = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sNomeEmp) = "" Then
                        VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = -1
                        GoTo SaiFuncao
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Empresa " & "30" & " inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = -1
                    GoTo SaiFuncao
                End If
            Else
                VB6Methods.MsgBox6("Parâmentro de Empresa " & "30" & " inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo SaiFuncao
            End If
        Else
            VB6Methods.MsgBox6("Parâmentro de Empresa " & "30" & " inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo SaiFuncao
        End If

        ' Reverse lookup: every company whose parameter 30 equals the unified code joins the
        ' group.
        sSql = "SELECT * FROM PARAMETRO_EMPRESA" & " WHERE parEmpNroSequencial = 30"
        sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
        Rst.Close()
        Rst = Nothing
        Rst = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        ' Arrays are filled from index 1 and element 0 stays unused, so three matching rows give
        ' tbEmpUnif(1) to tbEmpUnif(3).
        iCont = 0
        While Not Rst.EOF
            iCont = iCont + 1
            ReDim Preserve tbEmpUnif(iCont)
            tbEmpUnif(iCont) = Rst.Fields("parEmpCodEmpresa").Value
            Rst.MoveNext()
        End While

        If iCont = 0 Then
            VB6Methods.MsgBox6("Parâmentro de Empresa " & "30" & " inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo SaiFuncao
        End If

        ' Builds one OR group of the collected companies. For example, codes A and B give WHERE
        ' (parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B') AND parFilNroSequencial = 39. The
        ' closing parenthesis is added after the loop, and iCont is above zero here, so the group
        ' always has a first term.
        sSql = "SELECT * FROM PARAMETRO_FILIAL" & " WHERE"
        For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            If i = 1 Then
                sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
            Else
                sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
            End If
        Next
        sSql = sSql & ")"
        sSql = sSql & " AND parFilNroSequencial = 39"
        sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
        Rst.Close()
        Rst = Nothing
        Rst = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        ' Each branch row must carry a non-blank parameter 39. The first bad row aborts the whole
        ' build, and the message caption names its company and branch.
        If Not Rst.EOF Then
            iCont = 0
            While Not Rst.EOF
                If Not IsDBNull(Rst.Fields("parFilConteudoParam").Value) Then
                    If Trim(Rst.Fields("parFilConteudoParam").Value) <> "" Then

                        ' CR_CodEmpresa is set to sCodEmpUnif before each name lookup of the
                        ' parameter 39 value.
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
                        sNomeFil = CR77Lib.oModObj.CR_fGetNomeFilial(Rst.Fields("parFilConteudoParam").Value)
                        If Trim(sNomeFil) = "" Then
                            VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial " & "39" & " inexistente!", MsgBoxStyle.Critical, "Crítica ('" & Rst.Fields("parFilCodEmpresa").Value & "'-" & Rst.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo SaiFuncao
                        End If

                        ' tbEmp, tbFil and tbFilUni stay parallel: index k pairs a company and
                        ' branch with the branch code from its parameter 39, in ORDER BY order.
                        iCont = iCont + 1
                        ReDim Preserve tbEmp(iCont)
                        ReDim Preserve tbFil(iCont)
                        ReDim Preserve tbFilUni(iCont)
                        tbEmp(iCont) = Rst.Fields("parFilCodEmpresa").Value
                        tbFil(iCont) = Rst.Fields("parFilNroFilial").Value
                        tbFilUni(iCont) = Rst.Fields("parFilConteudoParam").Value
                    Else
                        VB6Methods.MsgBox6("Parâmentro de Filial " & "39" & " inexistente!", MsgBoxStyle.Critical, "Crítica ('" & Rst.Fields("parFilCodEmpresa").Value & "'-" & Rst.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo SaiFuncao
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Filial " & "39" & " inexistente!", MsgBoxStyle.Critical, "Crítica ('" & Rst.Fields("parFilCodEmpresa").Value & "'-" & Rst.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = -1
                    GoTo SaiFuncao
                End If
                Rst.MoveNext()
            End While
        Else
            VB6Methods.MsgBox6("Parâmentro de Filial " & "39" & " inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo SaiFuncao
        End If
        ' Reached only after all branch rows pass.
        fMontaProcUnif = 0

SaiFuncao:

        ' Rst can be Nothing when an Execute fails after the previous recordset was released, so
        ' the close is guarded.
        If Not Rst Is Nothing Then
            Rst.Close()
        End If
        Rst = Nothing
        sSql = ""
        Exit Function

TrataErro:
        Dim iRetorno As Short
        ' CR_TrataErros decides the recovery: 4 retries the failing statement, 5 continues after
        ' it, and any other value returns -1 through the cleanup.
        iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fMontaProcUnif = -1
        Resume SaiFuncao

    End Function

    ''' <summary>
    ''' Returns 0 when the address and phone globals hold the GPRS row of sCodEmp with code
    ''' pCodGRPS, otherwise -1.
    ''' </summary>
    Private Function fPesqGrp(ByRef pCodGRPS As Short) As Short
        Dim sSql As String
        Dim iRc As Short
        Dim Rst As ADODB.Recordset
        Dim ContBarra As Short
        Dim sTelefone As String

        'Preenchimento variáveis globais
        sSql = ""
        ' Defaults are set before the query, so after a missing row the globals hold blanks and
        ' zeros rather than values from an earlier call.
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

        On Error GoTo TrataErro

        sSql = "SELECT * FROM GPRS WHERE grpCodEmpresa = " & "'" & Replace(sCodEmp, "'", "''") & "'"
        sSql = sSql & " AND grpCodGrps = " & pCodGRPS
        Rst = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        If Rst.EOF = True Then
            VB6Methods.MsgBox6("Guia da previdência inexistente! (" & pCodGRPS & ")", MsgBoxStyle.Information, "Crítica")
            fPesqGrp = -1
            GoTo SaiFuncao
        End If

        ' Address fields are copied before the phone check, so they stay filled even when the
        ' phone is rejected.
        rua = Rst.Fields("grpEndRuaCEI").Value
        numero = Rst.Fields("grpEndNumeroCEI").Value
        complem = Rst.Fields("grpEndComplemCEI").Value
        bairro = Rst.Fields("grpEndBairroCEI").Value
        cep = Rst.Fields("grpEndCEPCEI").Value
        cdmunic = Rst.Fields("grpCodMunIBGE").Value
        cidade = Rst.Fields("grpEndCidadeCEI").Value
        estado = Rst.Fields("grpEndEstadoCEI").Value

        sTelefone = Trim(Rst.Fields("grpTelefoneCEI").Value)
        ' The phone must read DDD-number, with numeric text on both sides of the first dash.
        ' Otherwise message 374 is shown and -1 returned, while DDDTelefoneGrp and NroTelefoneGrp
        ' keep "0".
        ContBarra = InStr(sTelefone, "-")

        If ContBarra = 0 Then
            iRc = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
            fPesqGrp = -1
        ElseIf Not VB6Methods.IsNumeric6(Mid(sTelefone, 1, ContBarra - 1)) Then
            iRc = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
            fPesqGrp = -1
        ElseIf Not VB6Methods.IsNumeric6(Mid(sTelefone, ContBarra + 1, VB6Methods.Len6(sTelefone))) Then
            iRc = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
            fPesqGrp = -1
        Else
            ' For "11-32145678" the dash is at 3, so the DDD is Mid(1, 2) = "11" and the number
            ' starts at 4, giving "32145678". The Len6 length reaches past the end and simply
            ' takes the rest.
            DDDTelefoneGrp = Mid(sTelefone, 1, ContBarra - 1)
            NroTelefoneGrp = Mid(sTelefone, ContBarra + 1, VB6Methods.Len6(sTelefone))

            fPesqGrp = 0
        End If

SaiFuncao:

        If Not Rst Is Nothing Then
            Rst.Close()
        End If
        Rst = Nothing
        sSql = ""
        Exit Function

TrataErro:
        ' The error caption carries the guide code. Results 4 and 5 retry or skip as in
        ' fMontaProcUnif, and anything else returns -1.
        iRc = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Grp: " & pCodGRPS)
        Select Case iRc
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqGrp = -1
        Resume SaiFuncao

    End Function
End Class
