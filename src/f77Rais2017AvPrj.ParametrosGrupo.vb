' Loads group-level parameters for the current company and a given GRPS code from PARAMETRO_GRPS
' into string fields shared with the rest of the form, tests whether a month matches any absence
' start or end date of oRais, and keeps two checkboxes from being checked together. fPesqParGrp
' first clears every field and then fills only those whose sequence number has a row, so callers
' read the fields after it returns 0. fVerAfast depends only on the six date strings already held
' in oRais.
Option Strict Off
Option Explicit On

Imports CR77Lib.CR77Classes
Imports VB = Microsoft.VisualBasic
Imports CR77Env.CR77FuncoesEnv
Imports ADODB

Partial Class f77Rais2017AvPrj
    Inherits VBLibrary.VB6Form

#Region "Status & Tabela de Funcoes"

    '---------------------------------------------------------------------------------------
    ' Declaracao de Variaveis Locais
    '---------------------------------------------------------------------------------------

    Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short

        ' Any runtime error jumps to L1, where the central handler decides whether to retry, skip
        ' or abandon.
        On Error GoTo L1

        Dim Rst As ADODB.Recordset

        ' 0 means success and only the error path changes it to -1, so a query with no rows still
        ' returns 0 with every field empty. The resets below make a sequence number without a row
        ' yield an empty string instead of a value left over from an earlier call.
        fPesqParGrp = 0

        '-----------------------------------------
        ' Limpando as Variáveis
        '-----------------------------------------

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

        ' Apostrophes in the company code are doubled to keep the literal intact, while pCodGRPS
        ' is concatenated as a number. The strict bounds select sequence numbers 20 through 68
        ' inclusive.
        Sql = "SELECT * FROM PARAMETRO_GRPS WHERE"
        Sql = Sql & " parGrpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parGrpCodGRPS = " & pCodGRPS
        Sql = Sql & " AND (parGrpNroSequencial > 19 AND parGrpNroSequencial < 69)"

        Rst = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        While Not Rst.EOF

            ' The sequence number picks the target field. Rows numbered 25–28 and 30–49 are
            ' fetched but match no Case, so they are ignored. If two rows share a number, the one
            ' read last wins.
            Select Case Rst.Fields("parGrpNroSequencial").Value
                Case 20
                    ' In every branch a NULL content becomes an empty string and anything else is
                    ' trimmed.
                    grpNatJurid = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 21
                    grpAtivEcon = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 22
                    grpNroProp = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 23
                    grpMesDtBase = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 24
                    ' Sequence numbers 24 and 29 are the only ones that are also upper-cased.
                    grpPag13Sal = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(Rst.Fields("parGrpConteudoParametro").Value)))
                Case 29
                    grpPartPAT = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(Rst.Fields("parGrpConteudoParametro").Value)))
                Case 50
                    grpVinc5SM = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 51
                    grpVincAc5SM = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 52
                    grpPorcServProp = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 53
                    grpPorcAdmCozinha = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 54
                    grpPorcRefConv = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 55
                    grpPorcRefTransp = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 56
                    grpPorcCestaAlim = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 57
                    grpPorcAlimConv = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 58
                    grpIndEncer = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 59
                    grpDtEncerr = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                    ' A non-empty value that IsDate6 rejects is discarded. This field therefore
                    ' holds either an empty string or a string that IsDate6 accepts.
                    If grpDtEncerr <> "" Then
                        If (Not VBLibrary.VB6Methods.IsDate6(grpDtEncerr)) Then grpDtEncerr = ""
                    End If
                Case 60
                    ' The CNPJ fields (60, 62, 64, 66) keep at most the first 14 characters after
                    ' trimming. An 18-character value loses its last 4.
                    grpCNPJSindPatrContrAssoc = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(Rst.Fields("parGrpConteudoParametro").Value), 14))
                Case 61
                    gprValorSindPatrContrAssoc = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 62
                    gprCNPJSindPatrContrSind = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(Rst.Fields("parGrpConteudoParametro").Value), 14))
                Case 63
                    gprValorSindPatrContrSind = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 64
                    gprCNPJSindPatrContrAssist = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(Rst.Fields("parGrpConteudoParametro").Value), 14))
                Case 65
                    gprValorSindPatrContrAssist = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 66
                    gprCNPJSindPatrContrConfed = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(Rst.Fields("parGrpConteudoParametro").Value), 14))
                Case 67
                    gprValorSindPatrContrConfed = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
                Case 68
                    gprAtividade = If(IsDBNull(Rst.Fields("parGrpConteudoParametro").Value), "", Trim(Rst.Fields("parGrpConteudoParametro").Value))
            End Select

            ' Without this advance, EOF would never become true and the loop would not end.
            Rst.MoveNext()

        End While


L0:
        ' Both the normal exit and the error path pass through here, so the recordset is closed
        ' once. The Nothing check covers a failure in Execute, before Rst was assigned.
        If Not Rst Is Nothing Then Rst.Close()
        Rst = Nothing
        Exit Function

L1:
        ' A handler result of 4 re-executes the failing statement and 5 continues after it. Any
        ' other result marks the call as failed with -1 and goes to cleanup.
        Dim ErrLoc As Short = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração Rais: Parâm. Guia Previdência")

        Select ErrLoc
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fPesqParGrp = -1
        Resume L0

    End Function

    ''' <summary>
    ''' Returns True when pMes equals the month of any of the three start or three end dates in
    ''' oRais. Characters 3 and 4 are read as the month, so "15032017" gives Val("03") = 3 and
    ''' matches pMes 3. An empty date gives Val("") = 0, which matches no month 1–12 but would match
    ''' pMes 0.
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

#End Region
#Region "Propriedades - Controles"
#End Region
#Region "Controles"
    ''' <summary>
    ''' If the box has just been checked while chkProcUnif is checked, message 561 is shown and this
    ''' box is unchecked again. If clearing it raises Click again, the handler does nothing because
    ''' Value is then 0.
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
    ''' Mirror of chkGlobal_Click. Together the two handlers ensure that at most one of the two
    ''' boxes stays checked.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = 1 Then
            If chkGlobal.Value = 1 Then
                CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
                chkProcUnif.Value = 0
            End If
        End If
    End Sub

#End Region

End Class
