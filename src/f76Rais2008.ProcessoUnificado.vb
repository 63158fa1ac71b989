' Builds the company and branch tables used for a unified-company setup, and loads one
' social-security guide's address and phone. fMontaProcUnif reads company parameter 30 of
' HSIS.CodEmpresa to get the unified company code (sCodEmpUnif). It then collects every company
' whose parameter 30 names that code into tbEmpUnif. Last, it reads branch parameter 39 of those
' companies into the parallel arrays tbEmp, tbFil and tbFilUni. fPesqGrp fills address and phone
' variables from one GPRS row of sCodEmp. Both functions return True (-1 as Short) on failure
' after showing a message, and False (0) on success.
Option Strict Off
Option Explicit On
Partial Friend Class f76Rais2008
    Inherits VBLibrary.VB6Form



    ''' <summary>
    ''' Returns True as soon as any check fails, after a critical message; False is set only after
    ''' all three queries have passed.
    ''' </summary>
    Private Function fMontaProcUnif() As Short

        Const cProcName As String = "MontaProcUnificado"
        Dim sSQL As String
        Dim vErro As Short
        Dim i As Short
        Dim y As Short
        Dim sEndFil1 As String
        Dim sEndFilUni1 As String
        Dim rs As ADODB.Recordset
        On Error GoTo TrataErro
        sSQL = ""

        ' Doubling single quotes keeps the company code inside the SQL string literal.
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
        sSQL = sSQL & " AND parEmpNroSequencial = 30"

        sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"
        rs = HSIS.BDConexao.Execute(sSQL)

        ' Four failure cases share one outcome: no row, a null value, a blank value, or a code
        ' that does not resolve to a company name.
        If (Not rs.EOF) Then
            If Not IsDBNull(rs.Fields("parEmpConteudoParam").Value) Then
                If Trim(rs.Fields("parEmpConteudoParam").Value) <> "" Then

                    sCodEmpUnif = Trim(rs.Fields("parEmpConteudoParam").Value)
                    ' CR_fBuscaEmpNome returning a blank name is taken to mean the unified company
                    ' does not exist.
                    sEndFilUni1 = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sEndFilUni1) = "" Then
                        VBLibrary.VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = True
                        GoTo TrataSaida
                    End If
                Else
                    VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = True
                    GoTo TrataSaida
                End If
            Else
                VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = True
                GoTo TrataSaida
            End If
        Else
            VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo TrataSaida
        End If

        ' This is the reverse lookup: every company whose parameter 30 holds the same unified
        ' code, so all of them share its branches.
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSQL = sSQL & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"

        rs.Close()
        rs = Nothing
        rs = HSIS.BDConexao.Execute(sSQL)
        i = 0
        Do While Not rs.EOF
            i = i + 1
            ' ReDim Preserve grows the array by one slot per row, leaving index 0 unused; three
            ' matching companies give indices 1 to 3 and UBound 3.
            ReDim Preserve tbEmpUnif(i)
            tbEmpUnif(i) = rs.Fields("parEmpCodEmpresa").Value
            rs.MoveNext()
        Loop
        If i = 0 Then
            VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo TrataSaida
        End If
        ' The opening parenthesis is added only at y = 1 and closed after the loop. With companies
        ' A and B this gives "(parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B') AND
        ' parFilNroSequencial = 39", so the sequence filter applies to all of them.
        sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"
        For y = 1 To UBound(tbEmpUnif)  'Nro de empresas
            If y = 1 Then
                sSQL = sSQL & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(y), "'", "''") & "'"
            Else
                sSQL = sSQL & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(y), "'", "''") & "'"
            End If
        Next
        sSQL = sSQL & ")"
        sSQL = sSQL & " AND parFilNroSequencial = 39"

        sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
        rs.Close()
        rs = Nothing
        rs = HSIS.BDConexao.Execute(sSQL)
        ' Every returned branch row must hold a non-blank parameter 39 that names an existing
        ' branch. The first bad row stops the build, and the arrays keep only the rows added
        ' before it.
        If Not rs.EOF Then
            y = 0
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
                    If Trim(rs.Fields("parFilConteudoParam").Value) <> "" Then

                        ' The unified company, whose branch parameter 39 names, is set before the
                        ' branch lookup.
                        oModObj.CR_CodEmpresa = sCodEmpUnif
                        ' A blank name from CR_fGetNomeFilial means the branch is not found under
                        ' the unified company.
                        sEndFil1 = oModObj.CR_fGetNomeFilial(rs.Fields("parFilConteudoParam").Value)
                        If Trim(sEndFil1) = "" Then
                            VBLibrary.VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = True
                            GoTo TrataSaida
                        End If

                        ' tbEmp, tbFil and tbFilUni share index y, so each index holds one source
                        ' company, its branch number and the unified branch it maps to. Rows
                        ' arrive ordered by company, then branch.
                        y = y + 1
                        ReDim Preserve tbEmp(y)
                        ReDim Preserve tbFil(y)
                        ReDim Preserve tbFilUni(y)
                        tbEmp(y) = rs.Fields("parFilCodEmpresa").Value
                        tbFil(y) = rs.Fields("parFilNroFilial").Value
                        tbFilUni(y) = rs.Fields("parFilConteudoParam").Value

                    Else
                        VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = True
                        GoTo TrataSaida
                    End If
                Else
                    VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = True
                    GoTo TrataSaida
                End If
                rs.MoveNext()
            Loop
        Else
            VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo TrataSaida
        End If

        fMontaProcUnif = False

TrataSaida:
        ' Both the success and failure paths exit through this label. rs can still be Nothing if
        ' an error happened before the first Execute.
        If rs IsNot Nothing Then rs.Close()
        rs = Nothing
        sSQL = ""
        Exit Function

TrataErro:
        ' A result of 4 from CR_TrataErros retries the failing statement and 5 skips it. Any other
        ' value marks failure and leaves through the cleanup.
        vErro = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, cProcName)
        Select Case vErro
            Case 4 : Resume 'Tenta novamente
            Case 5 : Resume Next 'Continua
        End Select
        fMontaProcUnif = True
        Resume TrataSaida
    End Function

    ''' <summary>
    ''' Returns True when guide pCodGRPS is missing for sCodEmp or its phone is malformed. Otherwise
    ''' it returns False with DDDTelefoneGrp and NroTelefoneGrp set.
    ''' </summary>
    Private Function fPesqGrp(ByRef pCodGRPS As Short) As Short
        Dim sSQL As String
        Dim vErro As Short
        Dim sTelefoneGRP As String
        Dim pTelefoneGRP As Short
        Dim rs As ADODB.Recordset
        On Error GoTo TrataErro
        ' The shared fields are reset first to a space or "0", so a missing guide leaves these
        ' defaults instead of the previous guide's values.
        rua = Space(1)
        numero = CStr(0)
        complem = Space(1)
        bairro = Space(1)
        cep = CStr(0)
        cdmunic = CStr(0)
        cidade = Space(1)
        estado = Space(1)
        DDDTelefoneGrp = CStr(0)
        NroTelefoneGrp = CStr(0)
        sSQL = ""
        sSQL = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        sSQL = sSQL & " AND grpCodGrps = " & pCodGRPS
        rs = HSIS.BDConexao.Execute(sSQL)
        If rs.EOF Then
            VBLibrary.VB6Methods.MsgBox6("Guia da previdência inexistente! (" & CStr(pCodGRPS) & ")", MsgBoxStyle.Information, "Crítica")
            fPesqGrp = True
            GoTo TrataSaida
        Else
            rua = CStr(rs.Fields("grpEndRuaCEI").Value)
            numero = CStr(rs.Fields("grpEndNumeroCEI").Value)
            complem = CStr(rs.Fields("grpEndComplemCEI").Value)
            bairro = CStr(rs.Fields("grpEndBairroCEI").Value)
            cep = CStr(rs.Fields("grpEndCEPCEI").Value)
            cdmunic = CStr(rs.Fields("grpCodMunIBGE").Value)
            cidade = CStr(rs.Fields("grpEndCidadeCEI").Value)
            estado = CStr(rs.Fields("grpEndEstadoCEI").Value)
            sTelefoneGRP = Trim(rs.Fields("grpTelefoneCEI").Value)
            ' The phone must look like "DDD-number" with numeric text on both sides of the first
            ' hyphen. With no hyphen, or a non-numeric side, the function shows message 374 and
            ' returns True, while the address fields already read stay filled.
            pTelefoneGRP = InStr(sTelefoneGRP, "-")
            If pTelefoneGRP = 0 Then
                vErro = oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
                fPesqGrp = True
            ElseIf Not IsNumeric6(Mid(sTelefoneGRP, 1, pTelefoneGRP - 1)) Then
                vErro = oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
                fPesqGrp = True
            ElseIf Not IsNumeric6(Mid(sTelefoneGRP, pTelefoneGRP + 1, Len6(sTelefoneGRP))) Then
                vErro = oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
                fPesqGrp = True
            Else
                ' Example: "11-34567890" has its hyphen at position 3, giving DDD "11" and number
                ' "34567890". Passing Len6 as the length takes the rest of the string, because Mid
                ' stops at the end.
                DDDTelefoneGrp = Mid(sTelefoneGRP, 1, pTelefoneGRP - 1)
                NroTelefoneGrp = Mid(sTelefoneGRP, pTelefoneGRP + 1, Len6(sTelefoneGRP))
                fPesqGrp = False
            End If
        End If
TrataSaida:
        If rs IsNot Nothing Then rs.Close()
        rs = Nothing
        sSQL = ""
        Exit Function

TrataErro:
        ' The guide code is passed to the error handler so the message identifies which guide
        ' failed.
        vErro = oErr.CR_TrataErros(Err.Number, ErrorToString, , "RAIS Grp: " & CStr(pCodGRPS))
        Select Case vErro
            Case 4 : Resume 'Tenta novamente
            Case 5 : Resume Next 'Continua
        End Select
        fPesqGrp = True
        Resume TrataSaida
    End Function
End Class
