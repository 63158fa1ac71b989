' Loads a company's group parameters from the PARAMETRO_GRPS table into form-level string fields,
' tests whether a month appears in any absence date held by oRais, and keeps two checkboxes from
' being checked together. fPesqParGrp first blanks every field it can fill, then reads rows for
' the current company (sCodEmp) and the given code and routes each row's content to a field by its
' sequence number. A field whose row is missing or null stays empty, so callers can test for ""
' after the call. fVerAfast reads oRais directly, so oRais must already hold the current record's
' dates.
Imports VBLibrary
Imports VB = Microsoft.VisualBasic

Partial Class f77Rais2015
    Inherits VBLibrary.VB6Form

#Region "Variaveis Privadas"

#End Region

    ''' <summary>
    ''' Returns 0 on success and -1 when the error handler ends without resuming; pCodGRPS is passed
    ''' ByRef but never changed here.
    ''' </summary>
    Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short
        On Error GoTo trata_erro

        Dim RegPF As ADODB.Recordset

        ' Every field is reset before the query so that a value from an earlier call cannot
        ' survive when its row is absent for this company or code.
        fPesqParGrp = 0

        grpNatJurid = ""
        grpAtivEcon = ""
        grpNroProp = ""
        grpMesDtBase = ""
        grpPag13Sal = ""
        grpPartPAT = ""
        grpVinc5SM = ""
        grpVincAc5SM = ""
        grpPorcServProp = ""
        grpPorcAdmCozinha = ""
        grpPorcRefConv = ""
        grpPorcRefTransp = ""
        grpPorcCestaAlim = ""
        grpPorcAlimConv = ""
        grpIndEncer = ""
        grpDtEncerr = ""
        grpCNPJSindPatrContrAssoc = ""
        gprValorSindPatrContrAssoc = ""
        gprCNPJSindPatrContrSind = ""
        gprValorSindPatrContrSind = ""
        gprCNPJSindPatrContrAssist = ""
        gprValorSindPatrContrAssist = ""
        gprCNPJSindPatrContrConfed = ""
        gprValorSindPatrContrConfed = ""
        gprAtividade = ""

        Sql = "SELECT * FROM PARAMETRO_GRPS WHERE"
        ' Single quotes in the company code are doubled so the string literal stays intact;
        ' pCodGRPS is numeric and is concatenated without quotes.
        Sql = Sql & " parGrpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parGrpCodGRPS = " & pCodGRPS
        ' Both bounds are exclusive, so sequences 20 through 68 are read; 25 to 28 and 30 to 49
        ' fall in that range but match no Case below and are skipped.
        Sql = Sql & " AND (parGrpNroSequencial > 19 AND parGrpNroSequencial < 69)"

        RegPF = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        Do While Not RegPF.EOF
            ' Each branch turns a null content into "" and trims it; sequences 24 and 29 are also
            ' upper-cased. If two rows share a sequence, the one read last wins.
            Select Case RegPF.Fields("parGrpNroSequencial").Value
                Case 20
                    grpNatJurid = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 21
                    grpAtivEcon = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 22
                    grpNroProp = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 23
                    grpMesDtBase = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 24
                    grpPag13Sal = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(RegPF.Fields("parGrpConteudoParametro").Value)))
                Case 29
                    grpPartPAT = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(RegPF.Fields("parGrpConteudoParametro").Value)))
                Case 50
                    grpVinc5SM = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 51
                    grpVincAc5SM = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 52
                    grpPorcServProp = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 53
                    grpPorcAdmCozinha = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 54
                    grpPorcRefConv = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 55
                    grpPorcRefTransp = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 56
                    grpPorcCestaAlim = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 57
                    grpPorcAlimConv = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 58
                    grpIndEncer = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 59
                    grpDtEncerr = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                    ' A non-empty closing date that IsDate6 rejects is cleared, so the field holds
                    ' either "" or a value that IsDate6 accepts.
                    If grpDtEncerr <> "" Then
                        If Not (VB6Methods.IsDate6(grpDtEncerr)) Then
                            grpDtEncerr = ""
                        End If
                    End If
                Case 60
                    ' Each CNPJ field keeps at most the first 14 characters of the trimmed
                    ' content, e.g. " 12345678000195X" becomes "12345678000195".
                    grpCNPJSindPatrContrAssoc = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(RegPF.Fields("parGrpConteudoParametro").Value), 14))
                Case 61
                    gprValorSindPatrContrAssoc = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 62
                    gprCNPJSindPatrContrSind = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(RegPF.Fields("parGrpConteudoParametro").Value), 14))
                Case 63
                    gprValorSindPatrContrSind = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 64
                    gprCNPJSindPatrContrAssist = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(RegPF.Fields("parGrpConteudoParametro").Value), 14))
                Case 65
                    gprValorSindPatrContrAssist = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 66
                    gprCNPJSindPatrContrConfed = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(RegPF.Fields("parGrpConteudoParametro").Value), 14))
                Case 67
                    gprValorSindPatrContrConfed = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
                Case 68
                    gprAtividade = If(IsDBNull(RegPF.Fields("parGrpConteudoParametro").Value), "", Trim(RegPF.Fields("parGrpConteudoParametro").Value))
            End Select
            RegPF.MoveNext()
        Loop

Sai_Funcao:
        ' Errors are ignored during cleanup so that closing a recordset that was never opened
        ' cannot re-enter the handler.
        On Error Resume Next


        RegPF.Close()
        RegPF = Nothing

        Exit Function

trata_erro:
        ' A result of 4 retries the failing statement and 5 continues with the next one; any other
        ' result marks the call as failed and goes to cleanup.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração Rais: Parâm. Guia Previdência")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqParGrp = -1
        Resume Sai_Funcao

    End Function

    ''' <summary>
    ''' Takes characters 3 and 4 of each date string as the month: for "15032015", Mid gives "03"
    ''' and Val gives 3, so pMes 3 returns True. Start dates 1 to 3 are checked before end dates 1
    ''' to 3, and the first match ends the search. An empty date gives Val("") = 0, so pMes 0
    ''' matches any blank date.
    ''' </summary>
    Private Function fVerAfast(ByVal pMes As Short) As Boolean
        fVerAfast = False

        If Val(Mid(oRais.DtIniAf1, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid(oRais.DtIniAf2, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid(oRais.DtIniAf3, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid(oRais.DtFimAf1, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid(oRais.DtFimAf2, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid(oRais.DtFimAf3, 3, 2)) = pMes Then
            fVerAfast = True
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Checking Global while Unif is already checked shows message 561 and unchecks Global again;
    ''' unchecking Global is never blocked.
    ''' </summary>
    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = 1 Then 'Global
            If chkProcUnif.Value = 1 Then 'Unif
                CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
                chkGlobal.Value = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors chkGlobal_Click, so whichever box is checked second is the one that gets reverted.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = 1 Then 'Unif
            If chkGlobal.Value = 1 Then 'Global
                CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
                chkProcUnif.Value = 0
            End If
        End If
    End Sub
End Class
