' Loads group-level parameters for one company and GRPS code from PARAMETRO_GRPS into form-level
' strings. It also tests whether any of the current record's three absence start or end dates
' falls in a given month, and it stops chkGlobal and chkProcUnif from being checked together.
' fPesqParGrp uses the form-level sCodEmp and builds its query in the shared Sql variable. Its
' results are left in the grp/gpr fields rather than returned, so callers must run it before
' reading those fields.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Class f77Rais2015AvPrj
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when the loop finishes and -1 when the error handler neither retries nor ignores.
    ''' pCodGRPS is declared ByRef but is only read.
    ''' </summary>
    Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short
        On Error GoTo Trata_Erro

        Dim oRs As ADODB.Recordset
        Dim iCols As Short
        Dim sConteudo As String

        ' Every target field is cleared first. A sequence number with no row therefore leaves its
        ' field empty instead of keeping the value from an earlier call.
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

        ' Single quotes in the company code are doubled so it stays inside the SQL literal; the
        ' Short GRPS code is appended as a bare number. The range keeps sequence numbers 20
        ' through 68. Numbers 25-28 and 30-49 pass the filter but have no Case below, so those
        ' rows are read and ignored.
        Sql = "SELECT * FROM PARAMETRO_GRPS WHERE"
        Sql = Sql & " parGrpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parGrpCodGRPS = " & pCodGRPS
        Sql = Sql & " AND (parGrpNroSequencial > 19 AND parGrpNroSequencial < 69)"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        ' Each row fills the one field chosen by its sequence number. If a number appears on more
        ' than one row, the row read last wins.
        Do While Not oRs.EOF

            iCols = oRs("parGrpNroSequencial").Value
            Select Case iCols
                Case 20
                    ' A NULL content becomes an empty string; any other value is trimmed of
                    ' surrounding spaces.
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpNatJurid = sConteudo
                Case 21
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpAtivEcon = sConteudo
                Case 22
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpNroProp = sConteudo
                Case 23
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpMesDtBase = sConteudo
                Case 24
                    ' Only sequences 24 and 29 are upper-cased, so a stored " s " is kept as "S".
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", UCase(Trim(oRs("parGrpConteudoParametro").Value)))
                    grpPag13Sal = sConteudo
                Case 29
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", UCase(Trim(oRs("parGrpConteudoParametro").Value)))
                    grpPartPAT = sConteudo

                Case 50
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpVinc5SM = sConteudo
                Case 51
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpVincAc5SM = sConteudo
                Case 52
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpPorcServProp = sConteudo
                Case 53
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpPorcAdmCozinha = sConteudo
                Case 54
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpPorcRefConv = sConteudo
                Case 55
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpPorcRefTransp = sConteudo
                Case 56
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpPorcCestaAlim = sConteudo
                Case 57
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpPorcAlimConv = sConteudo

                Case 58
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpIndEncer = sConteudo
                Case 59
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    grpDtEncerr = sConteudo
                    ' A non-empty end date that IsDate6 does not accept is discarded. Text such as
                    ' "abc" leaves grpDtEncerr empty, as if no date were stored.
                    If grpDtEncerr <> "" Then
                        If Not VB6Methods.IsDate6(grpDtEncerr) Then
                            grpDtEncerr = ""
                        End If
                    End If

                Case 60
                    ' The even numbers 60, 62, 64 and 66 keep at most 14 characters after
                    ' trimming, so "12345678000199XY" becomes "12345678000199". The odd numbers
                    ' 61-67 are stored at full trimmed length.
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", VB.Left(Trim(oRs("parGrpConteudoParametro").Value), 14))
                    grpCNPJSindPatrContrAssoc = sConteudo
                Case 61
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    gprValorSindPatrContrAssoc = sConteudo
                Case 62
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", VB.Left(Trim(oRs("parGrpConteudoParametro").Value), 14))
                    gprCNPJSindPatrContrSind = sConteudo
                Case 63
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    gprValorSindPatrContrSind = sConteudo
                Case 64
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", VB.Left(Trim(oRs("parGrpConteudoParametro").Value), 14))
                    gprCNPJSindPatrContrAssist = sConteudo
                Case 65
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    gprValorSindPatrContrAssist = sConteudo
                Case 66
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", VB.Left(Trim(oRs("parGrpConteudoParametro").Value), 14))
                    gprCNPJSindPatrContrConfed = sConteudo
                Case 67
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    gprValorSindPatrContrConfed = sConteudo
                Case 68
                    sConteudo = If(IsDBNull(oRs("parGrpConteudoParametro").Value), "", Trim(oRs("parGrpConteudoParametro").Value))
                    gprAtividade = sConteudo
            End Select

            oRs.MoveNext()

        Loop

1:
        ' Label 1 is the shared exit for both the normal path and the error path. oRs can still be
        ' Nothing there if Execute failed, hence the check before Close.
        If Not oRs Is Nothing Then
            oRs.Close()
        End If
        oRs = Nothing
        Exit Function

Trata_Erro:
        ' Any answer other than 4 or 5 sets the result to -1. It then resumes at label 1, so an
        ' open recordset is still closed.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Guia Previdência")
            Case 4 'Retry
                Resume
            Case 5 'Ignore
                Resume Next
        End Select
        fPesqParGrp = -1
        Resume 1
    End Function

    ''' <summary>
    ''' Returns True when the month part of any of the six absence dates (DtIniAf1-3, DtFimAf1-3)
    ''' equals pMes. The month is taken from characters 3-4, so "15032015" yields 3. Val of an empty
    ''' or non-numeric slice is 0, so a blank date never matches months 1-12 but would match pMes =
    ''' 0.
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
    End Function
    ''' <summary>
    ''' Checking chkGlobal while chkProcUnif is checked shows message 561 and unchecks chkGlobal
    ''' again. If that reset raises Click once more, the box is now unchecked, so the condition
    ''' fails and no second message appears.
    ''' </summary>
    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked AndAlso chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            oErr.CR_Msg(561, 16, "Crítica")
            chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub
    ''' <summary>
    ''' Mirror of chkGlobal_Click: the box being checked is the one reset, so whichever was checked
    ''' first stays checked.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked AndAlso chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            oErr.CR_Msg(561, 16, "Crítica")
            chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub
End Class
