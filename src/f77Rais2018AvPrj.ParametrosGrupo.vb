' Part of a form class that loads one GRPS's parameter rows for the current company into shared
' fields, tells whether a month appears in any absence date of the current oRais record, and keeps
' two checkboxes from being checked together. fPesqParGrp clears every grp/gpr field before
' querying, so callers must run it before reading those fields, and a parameter with no row comes
' back as "". It relies on the class-level sCodEmp, Sql and oRais and on the shared database
' connection. The two click handlers undo whichever box was just checked if the other is already
' checked.
Partial Friend Class f77Rais2018AvPrj
	Inherits VBLibrary.VB6Form

    'Variáveis flexíveis para recuperar parâmetros reativando variáveis globais

    Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short

        ' Any runtime error jumps to Trata_Erro, which decides whether to retry, skip the line or
        ' give up.
        On Error GoTo Trata_Erro

        'DESCRICAO: Recuperar parâmetros da GRPS
        '
        Dim rsParGrp As ADODB.Recordset

        ' A return value of 0 means success; only the error path sets -1.
        fPesqParGrp = 0
        'Zera variável de retorno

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

        ' The query string goes into the shared Sql field, so it overwrites whatever Sql held
        ' before the call.
        Sql = "SELECT * FROM PARAMETRO_GRPS WHERE"
        ' Apostrophes in the company code are doubled so they stay inside the quoted literal; the
        ' GRPS code is numeric and is added without quotes.
        Sql = Sql & " parGrpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parGrpCodGRPS = " & pCodGRPS
        ' Both bounds are exclusive, so sequences 20 to 68 are fetched; those with no Case below
        ' (25–28 and 30–49) are read and then ignored.
        Sql = Sql & " AND (parGrpNroSequencial > 19 AND parGrpNroSequencial < 69)"
        rsParGrp = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        ' When several rows share a sequence number, the last one read overwrites the earlier
        ' ones.
        Do While Not rsParGrp.EOF
            Select Case rsParGrp.Fields("parGrpNroSequencial").Value
                Case 20
                    ' Each Case follows the same pattern: a database null becomes "", and any
                    ' other value is trimmed.
                    grpNatJurid = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 21
                    grpAtivEcon = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 22
                    grpNroProp = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 23
                    grpMesDtBase = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 24
                    ' Sequences 24 and 29 are also upper-cased, so later comparisons don't depend
                    ' on how the value was typed.
                    grpPag13Sal = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(rsParGrp.Fields("parGrpConteudoParametro").Value)))
                Case 29
                    grpPartPAT = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(rsParGrp.Fields("parGrpConteudoParametro").Value)))
                Case 50
                    grpVinc5SM = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 51
                    grpVincAc5SM = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 52
                    grpPorcServProp = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 53
                    grpPorcAdmCozinha = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 54
                    grpPorcRefConv = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 55
                    grpPorcRefTransp = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 56
                    grpPorcCestaAlim = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 57
                    grpPorcAlimConv = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 58
                    grpIndEncer = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 59
                    grpDtEncerr = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                    ' A non-empty closing date is kept only when IsDate6 accepts it; anything else
                    ' is cleared to "".
                    If Not grpDtEncerr = "" Then
                        If Not VBLibrary.VB6Methods.IsDate6(grpDtEncerr) Then
                            grpDtEncerr = ""
                        End If
                    End If
                Case 60
                    ' CNPJ values (sequences 60, 62, 64 and 66) are cut to the first 14 characters
                    ' after trimming, so a 16-character entry keeps only its first 14.
                    grpCNPJSindPatrContrAssoc = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Strings.Left(Trim(rsParGrp.Fields("parGrpConteudoParametro").Value), 14))
                Case 61
                    gprValorSindPatrContrAssoc = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 62
                    gprCNPJSindPatrContrSind = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Strings.Left(Trim(rsParGrp.Fields("parGrpConteudoParametro").Value), 14))
                Case 63
                    gprValorSindPatrContrSind = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 64
                    gprCNPJSindPatrContrAssist = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Strings.Left(Trim(rsParGrp.Fields("parGrpConteudoParametro").Value), 14))
                Case 65
                    gprValorSindPatrContrAssist = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 66
                    gprCNPJSindPatrContrConfed = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Strings.Left(Trim(rsParGrp.Fields("parGrpConteudoParametro").Value), 14))
                Case 67
                    gprValorSindPatrContrConfed = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
                Case 68
                    gprAtividade = If(IsDBNull(rsParGrp.Fields("parGrpConteudoParametro").Value), "", Trim(rsParGrp.Fields("parGrpConteudoParametro").Value))
            End Select

            ' Without this step the loop would keep reading the same row forever.
            rsParGrp.MoveNext()
        Loop

' Reached by falling through after a normal loop and by Resume from the error path; the recordset
' is closed only if it was ever assigned.
Trata_Saida:
        If (rsParGrp Is Nothing) = False Then rsParGrp.Close()
        rsParGrp = Nothing

        Exit Function

Trata_Erro:
        ' If the handler returns 4, the failing statement runs again; 5 continues with the next
        ' statement; any other result makes the function return -1 and leave through the cleanup.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Guia Previdência")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqParGrp = -1
        Resume Trata_Saida

    End Function

    'fVerAfast
    Private Function fVerAfast(ByVal pMes As Short) As Boolean
        ' Takes characters 3–4 of each of the six start and end dates as the month, for example
        ' "15032018" gives 3, which matches pMes = 3; an empty date gives Val 0, so it matches
        ' only pMes = 0.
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
    End Function

    ''' <summary>
    ''' Stops both processing options being on at once: if the other box is already checked, message
    ''' 561 is shown and the box just checked is cleared again.
    ''' </summary>
    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If Me.chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
                chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of chkGlobal_Click, so the check applies whichever box the user checks second.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            If Me.chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
                chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
                Exit Sub
            End If
        End If
    End Sub
End Class
