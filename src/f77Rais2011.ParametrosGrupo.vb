' Loads one company's group parameters for a given GRPS code from PARAMETRO_GRPS into form-level
' string fields, checks whether a month appears among the current record's absence start and end
' dates, and keeps the chkGlobal and chkProcUnif checkboxes from both being checked. fPesqParGrp
' reads the company code from sCodEmp and leaves the SQL text in the shared Sql field. Every field
' it fills is first reset to an empty string, so callers read whatever the last call loaded.
Option Strict Off
Option Explicit On
Imports CRCalUnv80.CalendárioUniversalWs
Imports CRCalUnv80
Partial Friend Class f77Rais2011
    Inherits VBLibrary.VB6Form

    'Armazenar os Grupos utilizados para preenchimento das dados do Cabeçalho do Registro 10




    'Grupos para os dados de sindicatos (Registro 50)


    'Armazenar SQl de consulta

    Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short
        On Error GoTo Erro_fPesqParGrp

        ' Returns 0 unless the error path sets -1. Every field is cleared first, so a parameter
        ' row that is absent or NULL reads as an empty string instead of a value left over from an
        ' earlier company or GRPS code.
        fPesqParGrp = 0


        'Preparar as variáveis que armazenarão os dados do PARÂMETRO GRPS
        grpNatJurid = "" 'OK
        grpAtivEcon = "" 'OK
        grpNroProp = "" 'Ok
        grpMesDtBase = "" 'OK
        grpPag13Sal = "" 'OK
        grpPartPAT = "" ' OK
        grpVinc5SM = "" ' OK
        grpVincAc5SM = "" ' OK

        grpPorcServProp = "" ' OK
        grpPorcAdmCozinha = "" ' OK
        grpPorcRefConv = "" ' OK
        grpPorcRefTransp = "" ' OK
        grpPorcCestaAlim = "" ' OK
        grpPorcAlimConv = "" ' OK

        grpIndEncer = ""
        grpDtEncerr = ""

        'Contrib Assoc
        grpCNPJSindPatrContrAssoc = "" ' Numeric (14, 0),
        gprValorSindPatrContrAssoc = "" '  Numeric (15, 2),

        'Contrib sind
        gprCNPJSindPatrContrSind = ""
        gprValorSindPatrContrSind = ""

        'Contrib Assist
        gprCNPJSindPatrContrAssist = ""
        gprValorSindPatrContrAssist = ""

        'Contrib Confed
        gprCNPJSindPatrContrConfed = ""
        gprValorSindPatrContrConfed = ""

        'Grupo 68
        gprAtividade = ""

        ' The company code is bound as an ADO parameter at the ? placeholder. pCodGRPS is a Short,
        ' so its digits are placed straight into the SQL text.
        Sql = "SELECT * FROM PARAMETRO_GRPS WHERE"
        Sql = Sql & " parGrpCodEmpresa = ?"
        Sql = Sql & " AND parGrpCodGRPS = " & pCodGRPS
        ' Limits rows to sequence numbers 20 through 68 inclusive, which is the span the Select
        ' Case below handles.
        Sql = Sql & " AND (parGrpNroSequencial > 19 AND parGrpNroSequencial < 69)"

        Dim rtGuia As ADODB.Recordset
        Dim cmdGuia As New ADODB.Command
        cmdGuia.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmdGuia.CommandText = Sql
        ' Len of an empty or Nothing code is 0, so Math.Max keeps the declared parameter size at 1
        ' or more. A Nothing code is sent as an empty string.
        cmdGuia.Parameters.Append(cmdGuia.CreateParameter("parGrpCodEmpresa", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(sCodEmp)), If(sCodEmp, "")))
        rtGuia = cmdGuia.Execute()

        Do While Not rtGuia.EOF
            ' A sequence number inside the range with no case (25 to 28, 30 to 49) is read and
            ' ignored, and its field stays empty.
            Select Case rtGuia.Fields("parGrpNroSequencial").Value
                Case 20
                    ' Each case follows the same rule: a NULL value becomes an empty string, and
                    ' anything else is trimmed.
                    grpNatJurid = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))
                Case 21
                    grpAtivEcon = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))
                Case 22
                    grpNroProp = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))
                Case 23
                    grpMesDtBase = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))

                Case 24
                    ' Sequences 24 and 29 are also upper-cased, so later comparisons of these
                    ' flags don't depend on how the value was typed.
                    grpPag13Sal = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(rtGuia.Fields("parGrpConteudoParametro").Value)))

                Case 29
                    grpPartPAT = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(rtGuia.Fields("parGrpConteudoParametro").Value))) ''OK

                Case 50
                    grpVinc5SM = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))  ' OK
                Case 51
                    grpVincAc5SM = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))  ' OK

                Case 52
                    grpPorcServProp = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))  ' OK
                Case 53
                    grpPorcAdmCozinha = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))  ' OK
                Case 54
                    grpPorcRefConv = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))  ' OK
                Case 55
                    grpPorcRefTransp = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))
                Case 56
                    grpPorcCestaAlim = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))
                Case 57
                    grpPorcAlimConv = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))

                Case 58
                    grpIndEncer = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))

                Case 59                    'pGeRaisDtEncer
                    grpDtEncerr = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))
                    ' A closing date that is present but fails IsDate6 is blanked, so later code
                    ' sees either a valid date or an empty string.
                    If grpDtEncerr <> "" Then
                        If Not VBLibrary.VB6Methods.IsDate6(grpDtEncerr) Then
                            grpDtEncerr = ""
                        End If
                    End If

                Case 60
                    ' Sequences 60, 62, 64 and 66 keep at most the first 14 characters after
                    ' trimming. For example, " 123456780001999 " becomes "12345678000199".
                    grpCNPJSindPatrContrAssoc = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Strings.Left(Trim(rtGuia.Fields("parGrpConteudoParametro").Value), 14))  'ok
                Case 61
                    gprValorSindPatrContrAssoc = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))  ' Ok
                Case 62
                    gprCNPJSindPatrContrSind = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Strings.Left(Trim(rtGuia.Fields("parGrpConteudoParametro").Value), 14)) 'OK

                Case 63
                    gprValorSindPatrContrSind = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))  '' ok
                Case 64
                    gprCNPJSindPatrContrAssist = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Strings.Left(Trim(rtGuia.Fields("parGrpConteudoParametro").Value), 14)) ' Ok

                Case 65
                    gprValorSindPatrContrAssist = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))
                Case 66
                    gprCNPJSindPatrContrConfed = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Strings.Left(Trim(rtGuia.Fields("parGrpConteudoParametro").Value), 14)) ''OK
                Case 67
                    gprValorSindPatrContrConfed = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))

                Case 68
                    gprAtividade = If(IsDBNull(rtGuia.Fields("parGrpConteudoParametro").Value), "", Trim(rtGuia.Fields("parGrpConteudoParametro").Value))
            End Select
            rtGuia.MoveNext()
        Loop
' Both the normal and the error paths end here. The Nothing check covers a failure that happens
' before the recordset was assigned.
Sai_fPesqParGrp:
        If Not rtGuia Is Nothing Then rtGuia.Close()
        rtGuia = Nothing
        Exit Function
Erro_fPesqParGrp:
        ' A handler result of 4 retries the failing statement, and 5 skips it. Any other result
        ' makes the function return -1 and close the recordset.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração Rais: Parâm. Guia Previdência")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqParGrp = -1
        Resume Sai_fPesqParGrp
    End Function

    ''' <summary>
    ''' Returns True when the month in characters 3 and 4 of any of the six absence dates equals
    ''' pMes, checking the start dates and then the end dates. For "15032011", Mid gives "03", so
    ''' pMes 3 matches. An empty date gives Val 0, so it matches only when pMes is 0.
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

            Exit Function

        End If
    End Function

    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        ' Checking chkGlobal while chkProcUnif is already checked shows message 561 and unchecks
        ' chkGlobal. If resetting Value raises Click again, the condition is false by then, so the
        ' handler does not repeat.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            CR77Lib.oErr.CR_Msg(561, vbCritical, "Crítica")
            chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
            Exit Sub
        End If
    End Sub

    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        ' This mirrors chkGlobal_Click: the box the user just clicked is the one reverted, and the
        ' other keeps its state.
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            CR77Lib.oErr.CR_Msg(561, vbCritical, "Crítica")
            chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
            Exit Sub
        End If
    End Sub
End Class
