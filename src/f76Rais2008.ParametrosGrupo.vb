' Reads the group parameters that RAIS generation needs, checks leave dates against a month, and
' stops two form options from being selected together. fPesqParGrp blanks a set of grp and gpr
' form-level fields. It then fills them from PARAMETRO_GRPS rows for the current company (sCodEmp)
' and a given GRPS code, so callers must invoke it before reading those fields and should check
' for a -1 result. fVerAfast compares the month part of the six leave start and end dates held in
' oRais with a month number. The two Click handlers make chkGlobal and chkProcUnif mutually
' exclusive by showing message 561 and unticking the box just ticked.
Partial Class f76Rais2008
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when the lookup completes, because the Short result is never assigned on that
    ''' path, and -1 when the error handler gives up; pCodGRPS is only read, so ByRef has no effect
    ''' here.
    ''' </summary>
    Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short
        On Error GoTo L1
        ' Every field is cleared first, so a parameter with no row leaves an empty string rather
        ' than a value left over from an earlier group.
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
        ' Single quotes in the company code are doubled so the value stays inside the SQL string
        ' literal; the GRPS code is numeric and is concatenated directly.
        Sql = Sql & " parGrpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parGrpCodGRPS = " & pCodGRPS
        ' Only sequence numbers 20 to 68 are fetched; numbers in that range without a Case below
        ' (25 to 28 and 30 to 49) are read and skipped.
        Sql = Sql & " AND (parGrpNroSequencial > 19 AND parGrpNroSequencial < 69)"
        Dim RecPGrp As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        Do While RecPGrp.EOF = False
            ' Each row carries one parameter, identified by its sequence number; null content
            ' becomes an empty string and other content is trimmed.
            Select Case RecPGrp.Fields.Item("parGrpNroSequencial").Value
                Case 20
                    grpNatJurid = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 21
                    grpAtivEcon = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 22
                    grpNroProp = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 23
                    grpMesDtBase = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 24 'Pagamento da 13a Parcela do Salário
                    ' This flag and the PAT one are also upper-cased, so later comparisons do not
                    ' depend on the case the value was stored in.
                    grpPag13Sal = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", UCase$(Trim$("" & RecPGrp.Fields.Item("parGrpConteudoParametro").Value)))
                Case 29 'Participação no Programa de Alimentação do Trabalhador - PAT
                    grpPartPAT = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", UCase$(Trim$("" & RecPGrp.Fields.Item("parGrpConteudoParametro").Value)))
                Case 50 'Vínculo Celetistas no Mês Anterior ao da Declaração >= 5 Salários Mínimos
                    grpVinc5SM = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 51 'Vínculo Aut./Cooper./Coop. Traba. no Mês Anterior ao da Declaração >= 5 Salários Mínimos
                    grpVincAc5SM = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 52 'Porcentagem do Pessoal Total Público Alvo do Serviço Prop. Natureza - Entidades sem fins lucrativos/Patrões Autônomos
                    grpPorcServProp = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 53 'Porcentagem do Pessoal Total Empregado na Administração, Cozinha ou Cantina
                    grpPorcAdmCozinha = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 54 'Porcentagem do Valor das Refeições Convênio
                    grpPorcRefConv = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 55 'Porcentagem do Valor das Refeições Transportadas
                    grpPorcRefTransp = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 56 'Porcentagem do Valor das Cestas Básicas Fornecidas
                    grpPorcCestaAlim = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 57 'Porcentagem do Valor das Alimentações Convênio
                    grpPorcAlimConv = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 58 'Indicador de Encerramento de Vinculo
                    grpIndEncer = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 59 'Data de Encerramento de Vinculo
                    grpDtEncerr = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                    ' A non-empty value that IsDate6 rejects is discarded, so grpDtEncerr ends up
                    ' either empty or a value accepted as a date.
                    If (grpDtEncerr = "") = False Then
                        If VBLibrary.VB6Methods.IsDate6(grpDtEncerr) = False Then grpDtEncerr = ""
                    End If
                Case 60 'Ind.Patrocinio Contribuicao Assoc.dos Empregados
                    ' The CNPJ fields keep at most the first 14 characters of the trimmed content;
                    ' for example, a 16-character entry loses its last two characters.
                    grpCNPJSindPatrContrAssoc = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Strings.Left(Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), 14))
                Case 61 'Valor da Contribuição de Sindicalização/Associstência/Confederativa
                    gprValorSindPatrContrAssoc = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 62 'Ind.Patrocinio Contribuicao Sindicalização dos Empregados
                    gprCNPJSindPatrContrSind = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Strings.Left(Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), 14))
                Case 63 'Valor da Contribuição de Sindicalização
                    gprValorSindPatrContrSind = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 64 'Ind.Patrocinio Contribuicao Assistencial dos Empregados
                    gprCNPJSindPatrContrAssist = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Strings.Left(Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), 14))
                Case 65 'Valor da Contribuição Assistencial
                    gprValorSindPatrContrAssist = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 66 'Ind.Patrocinio Contribuicao Confederativa dos Empregados
                    gprCNPJSindPatrContrConfed = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Strings.Left(Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), 14))
                Case 67 'Valor da Contribuição Confederativa
                    gprValorSindPatrContrConfed = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
                Case 68
                    gprAtividade = If(IsDBNull(RecPGrp.Fields.Item("parGrpConteudoParametro").Value), "", Trim$(RecPGrp.Fields.Item("parGrpConteudoParametro").Value))
            End Select
            RecPGrp.MoveNext()
        Loop
L0:
        ' If Execute itself failed, RecPGrp is still Nothing when the handler resumes here, so it
        ' is checked before Close is called.
        If Not RecPGrp Is Nothing Then
            RecPGrp.Close()
        End If
        RecPGrp = Nothing
        Exit Function

L1:
        ' The shared handler decides the outcome: 4 retries the failing statement and 5 continues
        ' with the next one. Any other answer sets the result to -1 and jumps to the cleanup at
        ' L0, which closes the recordset.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração Rais: Parâm. Guia Previdência")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqParGrp = -1
        Resume L0
    End Function

    ''' <summary>
    ''' Returns True when the month in any of the three leave start dates or three leave end dates
    ''' equals pMes. The month is taken from characters 3 and 4, so a date stored as 15032008 yields
    ''' 3 and matches pMes 3. An empty date gives Val 0, so a call with pMes 0 returns True whenever
    ''' any of these dates is empty.
    ''' </summary>
    Private Function fVerAfast(ByVal pMes As Short) As Boolean
        fVerAfast = False
        If Val(Mid$(oRais.DtIniAf1, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid$(oRais.DtIniAf2, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid$(oRais.DtIniAf3, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid$(oRais.DtFimAf1, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid$(oRais.DtFimAf2, 3, 2)) = pMes Then
            fVerAfast = True
        ElseIf Val(Mid$(oRais.DtFimAf3, 3, 2)) = pMes Then
            fVerAfast = True
        End If
    End Function

    ''' <summary>
    ''' Ticking this box while chkProcUnif is ticked shows message 561 and unticks it again. If the
    ''' reset raises Click once more, the Value = 1 test makes that second call do nothing.
    ''' </summary>
    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = 1 Then
            If chkProcUnif.Value = 1 Then
                CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
                chkGlobal.Value = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors chkGlobal_Click, so whichever of the two boxes is ticked second is the one refused.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = 1 Then
            If chkGlobal.Value = 1 Then
                CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
                chkProcUnif.Value = 0
            End If
        End If
    End Sub
End Class
