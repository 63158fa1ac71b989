' Answers staff-record questions about leave, absence, termination, department heads and pay items
' by building SQL text with literal values and running it on the shared HSIS.BDConexao connection.
' One method instead rewrites a user-defined numeric field for a filtered set of people. Most
' checks test only whether a first row exists or read a count, then close the recordset in a
' common State_Exit block. Errors map to a fixed result that differs by method: False, True, 2 or
' -1. Dates become SQL literals through oLib.CR_FormatData, formatted for either mvarTipoBanco or
' HSIS.BDClasse. The only call between this file's own methods is from CR_fReajCampoUsu to
' CR_fListaValoresIn.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Imports VB = Microsoft.VisualBasic

Imports ADODB
Imports CR77Tp

Imports CR77Util

Imports VBLibrary
Imports VB6 = VBLibrary.VB6Classes

Partial Friend Class o77CRLib

    ''' <summary>
    ''' Returns True when the person is on holiday in the period (pTpBusca = 1). For any other
    ''' pTpBusca it returns True when the person already has a termination date or appears in
    ''' SELECAO_RESCISAO.
    ''' </summary>
    Public Function CR_fPessoaComFeriasRescisao(ByVal pCPess As Integer, ByVal pTpBusca As Short, ByVal pDataInicio As String, ByVal pDataTermino As String) As Boolean
        Dim whsSql As String = ""
        Dim rstFrP As ADODB.Recordset

        On Error GoTo State_Err

        ' Overlap test: holidays from the 10th to the 20th and a period from the 15th to the 30th
        ' match, because 10 <= 30 and 20 >= 15.
        If pTpBusca = 1 Then
            whsSql = "SELECT prfCodPessoa FROM PROGRAMACAO_FERIAS WHERE "
            whsSql = whsSql & " prfCodPessoa=" & pCPess
            whsSql = whsSql & " AND prfInicUsofruicao <=" & oLib.CR_FormatData(pDataTermino, mvarTipoBanco)
            whsSql = whsSql & " AND prfFimUsofruicao >=" & oLib.CR_FormatData(pDataInicio, mvarTipoBanco)
            rstFrP = HSIS.BDConexao.Execute(whsSql, , 0)

            If rstFrP.EOF Then
                CR_fPessoaComFeriasRescisao = False
            Else
                CR_fPessoaComFeriasRescisao = True
            End If
        Else
            ' The termination branch runs two lookups in order and stops at the first one that
            ' finds something.
            whsSql = "SELECT pffCodPessoa, pffDtRescisao FROM PESSOA_FIS_FUNC WHERE "
            whsSql = whsSql & " pffCodPessoa=" & pCPess

            rstFrP = HSIS.BDConexao.Execute(whsSql, , 0)

            ' If the person has no PESSOA_FIS_FUNC row, or the termination date is null, the code
            ' goes on to the selection-table lookup.
            If Not rstFrP.EOF Then
                If Not VB.IsDBNull(rstFrP.Fields("pffDtRescisao").Value) Then
                    CR_fPessoaComFeriasRescisao = True
                    ' Skips the second query; State_Exit closes this recordset.
                    GoTo State_Exit
                Else
                    CR_fPessoaComFeriasRescisao = False
                End If
            End If
            ' Closes the first recordset before the variable is reused, so only the second one is
            ' left for State_Exit to close.
            rstFrP.Close()
            rstFrP = Nothing
            whsSql = "SELECT rscCodPessoa FROM SELECAO_RESCISAO WHERE"
            whsSql = whsSql & " rscCodPessoa=" & pCPess

            rstFrP = HSIS.BDConexao.Execute(whsSql, , 0)

            If rstFrP.EOF Then
                CR_fPessoaComFeriasRescisao = False
            Else
                CR_fPessoaComFeriasRescisao = True
            End If
        End If

State_Exit:
        If Not rstFrP Is Nothing Then
            rstFrP.Close()
        End If
        rstFrP = Nothing
        Exit Function

State_Err:
        ' Any failure, including a missing table or a bad date, reports that the person has
        ' neither holidays nor termination.
        CR_fPessoaComFeriasRescisao = False
        Resume State_Exit
    End Function

    ''' <summary>
    ''' Returns 0 when no conflict is found. It returns 2 when another premium-leave schedule ends
    ''' within 30 days before the start of use, and 1 when the same competence already has a
    ''' schedule. The query stays the same in either case; only the first row is inspected.
    ''' </summary>
    Public Function CR_fLicPremioInferior30Dias(ByVal pModoEdicao As Short, ByVal pCPess As Integer, ByVal pCompet As Integer, ByVal pDataIniAqs As String, ByVal pDataIniUsu As String, pNroSeq As Short) As Short
        Dim whsSql, whsRestr As String
        Dim rstFrP As ADODB.Recordset
        Dim whsAqs() As String
        Dim I As Short

        whsSql = "" : whsRestr = ""
        On Error GoTo State_Err
        ' A comma-separated pDataIniAqs is split into several acquisition start dates, which are
        ' excluded one by one further down.
        If VB.InStr(pDataIniAqs, ",") > 0 Then whsAqs = VB6Methods.Split6(pDataIniAqs, ",", -1, CompareMethod.Binary)
        ' With no valid start of use and no competence there is nothing to compare, so 0 is
        ' returned without a query.
        If Not VB6Methods.IsDate6(pDataIniUsu) And pCompet = 0 Then
            CR_fLicPremioInferior30Dias = 0
        Else
            ' whsRestr becomes the start of use minus 30 days. For example, a start on 31/03 gives
            ' 01/03, so any schedule ending on or after 01/03 is picked up.
            If VB6Methods.IsDate6(pDataIniUsu) Then whsRestr = VB6VariantMethods.DateAdd6("d", -30, VB6Methods.CDate6(pDataIniUsu)) & ""
            whsSql = "SELECT plpCodPessoa, plpTipoLicenca FROM PROGRAMACAO_LIC_PREMIO WHERE "
            whsSql = whsSql & " plpCodPessoa=" & pCPess
            ' With a start date, the query looks for other competences, or the same competence
            ' with a different sequence number. Without one, it looks only for the given
            ' competence.
            If Trim(whsRestr) <> "" Then
                whsSql = whsSql & " AND plpFimUsofruicao >= " & oLib.CR_FormatData(VB6Methods.CDate6(whsRestr), mvarTipoBanco)
                whsSql = whsSql & " AND (plpCompetLP <> " & pCompet & " OR (plpCompetLP = " & pCompet
                whsSql = whsSql & " AND plpNroSeq <> " & pNroSeq & "))"
            Else
                whsSql = whsSql & " AND plpCompetLP = " & pCompet
            End If
            ' In mode 0 the acquisition period or periods being edited are excluded, so a schedule
            ' is not found as its own conflict.
            If pModoEdicao = 0 Then
                If Trim(pDataIniAqs) <> "" And VB.InStr(pDataIniAqs, ",") <= 0 Then
                    whsSql = whsSql & " AND plpInicPerAquisitivo <> " & oLib.CR_FormatData(VB6Methods.CDate6(pDataIniAqs), mvarTipoBanco)
                End If
                ' Because the split only happens when a comma is present, the array has at least
                ' two items whenever this loop runs.
                If VB6ArrayMethods.UBound6(whsAqs, 1) > 0 Then
                    For I = 0 To VB6ArrayMethods.UBound6(whsAqs, 1)
                        whsSql = whsSql & " AND plpInicPerAquisitivo <> " & oLib.CR_FormatData(VB6Methods.CDate6(whsAqs(I)), mvarTipoBanco)
                    Next I
                End If
            End If
            rstFrP = HSIS.BDConexao.Execute(whsSql, , 0)
            CR_fLicPremioInferior30Dias = 0
            If Not rstFrP.EOF Then
                ' A first row of licence type 11 leaves the result at 0, even if later rows have
                ' other types.
                If rstFrP.Fields("plpTipoLicenca").Value <> 11 Then
                    If Trim(whsRestr) <> "" Then
                        CR_fLicPremioInferior30Dias = 2
                    Else
                        CR_fLicPremioInferior30Dias = 1
                    End If
                End If
            End If
        End If

State_Exit:
        If Not rstFrP Is Nothing Then
            rstFrP.Close()
        End If
        rstFrP = Nothing
        Exit Function

State_Err:
        ' Errors are reported as code 2, the same as a conflict within 30 days.
        CR_fLicPremioInferior30Dias = 2

        Resume State_Exit
    End Function


    '***************************************************************
    '* Procedure: CR_fPessoaComLicPremio                           *
    '*                                                             *
    '* Purpose:   Verificar se pessoa já teve usofruto da licença  *
    '*            prêmio                                           *
    '* Inputs:                                                     *
    '* Outputs:   Nenhum                                           *
    '* Calls:                                                      *
    '* Called by: CR_Rotinas_Anuais_W52                            *
    '* Created:                                                    *
    '***************************************************************
    Public Function CR_fPessoaComLicPremio(ByVal pModoEdicao As Short, ByVal pCPess As Integer, ByVal pDataIniAqs As String, ByVal pDataIniUsu As String, ByVal pDataFimUsu As String) As Boolean
        Dim whsSql As String = ""
        Dim rstFrP As ADODB.Recordset

        On Error GoTo State_Err
        ' Defaults to False, so in mode 0 the result is False even when a matching history row
        ' exists.
        CR_fPessoaComLicPremio = False

        whsSql = "SELECT hlgCodPessoa FROM HIST_LIC_PREMIO_GOZO WHERE "
        whsSql = whsSql & " hlgCodPessoa=" & pCPess
        whsSql = whsSql & " AND hlgInicPerAquisitivo = " & oLib.CR_FormatData(pDataIniAqs, mvarTipoBanco)

        rstFrP = HSIS.BDConexao.Execute(whsSql, , 0)

        If Not rstFrP.EOF Then
            ' Only in a non-zero mode does an existing use for this acquisition start date count.
            If pModoEdicao <> 0 Then
                CR_fPessoaComLicPremio = True
            End If
        End If

State_Exit:
        If Not rstFrP Is Nothing Then
            rstFrP.Close()
        End If
        rstFrP = Nothing
        Exit Function

State_Err:
        ' On error the person is treated as having already used the leave.
        CR_fPessoaComLicPremio = True
        Resume State_Exit
    End Function
    '***************************************************************
    '* Procedure: CR_fLimitePessoasComLPOuAfast                    *
    '*                                                             *
    '* Purpose: Verificar se a filial está próxima de atingir o    *
    '*          limite de 20% de pessoas com Licença Prêmio OU     *
    '*          afastamento simultaneamente.                       *
    '* Inputs:                                                     *
    '* Outputs:   Nenhum                                           *
    '* Calls:                                                      *
    '* Called by:                                                  *
    '* Created:                                                    *
    '***************************************************************
    Public Function CR_fLimitePessoasComLPOuAfast(ByVal pCPess As Integer, ByVal pCodEmpresa As String, ByVal pNroFilial As Short, ByVal pDataIniAqs As String, ByVal pDataIniUsu As String, ByVal pDataFimUsu As String) As Boolean
        Dim whsSql As String = ""
        Dim rstRegs As ADODB.Recordset
        Dim pTotLPAfast, pRegs As Short

        On Error GoTo State_Err
        ' Compares people on leave or absent with the number of active staff in the branch, and
        ' returns True at or above 20 percent after rounding up.
        CR_fLimitePessoasComLPOuAfast = False

        ' Counts the branch's staff, leaving out those whose latest status is '3'.
        whsSql = "SELECT COUNT(mteCodPessoa) AS TotReg "
        whsSql = whsSql & " FROM MATRICULA_EXTERNA "
        whsSql = whsSql & " WHERE "
        whsSql = whsSql & " mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        whsSql = whsSql & " AND mteNroFilial = " & pNroFilial
        whsSql = whsSql & " AND mteUltSituacao <> '3'" 'Não admitido

        rstRegs = HSIS.BDConexao.Execute(whsSql, , 0)
        ' The "0" prefix is concatenated in front of the count before it is converted to a Short,
        ' so a count of 12 becomes "012" and then 12.
        pRegs = 0 & rstRegs.Fields("TotReg").Value
        rstRegs.Close()
        rstRegs = Nothing


        ' Counts absences in the branch that overlap the period; an absence with a null return
        ' date counts as still running.
        whsSql = "SELECT COUNT(hafCodPessoa) as TotReg "
        whsSql = whsSql & " FROM HIST_AFASTAMENTO WHERE "
        whsSql = whsSql & " hafCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        whsSql = whsSql & " AND hafNroFilial = " & pNroFilial
        whsSql = whsSql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDataFimUsu, HSIS.BDClasse)
        whsSql = whsSql & " AND (hafDataRetorno >=" & oLib.CR_FormatData(pDataIniUsu, HSIS.BDClasse)
        whsSql = whsSql & " OR hafDataRetorno is Null)"

        rstRegs = HSIS.BDConexao.Execute(whsSql, , 0)
        pTotLPAfast = 0 & rstRegs.Fields("TotReg").Value
        rstRegs.Close()
        rstRegs = Nothing

        ' This counts the branch's scheduled leave overlapping the period, and leaves out this
        ' person's acquisition period being scheduled.
        whsSql = "SELECT COUNT(plpCodPessoa) as TotReg "
        whsSql = whsSql & " FROM PROGRAMACAO_LIC_PREMIO WHERE "
        whsSql = whsSql & " (plpCodPessoa<>" & pCPess & " OR plpInicPerAquisitivo <> " & oLib.CR_FormatData(pDataIniAqs, mvarTipoBanco) & ")"
        whsSql = whsSql & " AND plpInicUsofruicao <= " & oLib.CR_FormatData(pDataFimUsu, mvarTipoBanco)
        whsSql = whsSql & " AND plpFimUsofruicao >= " & oLib.CR_FormatData(pDataIniUsu, mvarTipoBanco)
        whsSql = whsSql & " AND plpCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        whsSql = whsSql & " AND plpNroFilial = " & pNroFilial

        rstRegs = HSIS.BDConexao.Execute(whsSql, , 0)

        ' The absence count and the count of scheduled premium leave are added together, so a
        ' person present in both tables is counted twice.
        pTotLPAfast = pTotLPAfast + rstRegs.Fields("TotReg").Value

        pTotLPAfast = CInt(pTotLPAfast)

        ' Example: 9 of 50 staff gives 18, which is False; 10 of 50 gives 20, which is True.
        If RoundUp(CDbl(pTotLPAfast * 100) / pRegs) >= 20 Then
            CR_fLimitePessoasComLPOuAfast = True
        Else
            CR_fLimitePessoasComLPOuAfast = False
        End If

State_Exit:
        If Not rstRegs Is Nothing Then
            rstRegs.Close()
        End If
        rstRegs = Nothing
        Exit Function

State_Err:
        ' Errors report the limit as reached.
        CR_fLimitePessoasComLPOuAfast = True
        Resume State_Exit
    End Function


    '***************************************************************
    '* Procedure: CR_fReajCampoUsu                                 *
    '* Purpose:                                                    *
    '* Inputs:                                                     *
    '* Outputs:                                                    *
    '* Calls:                                                      *
    '* Called by: CR_Rotinas_Anuais_W52                            *
    '* Created:                                                    *
    '***************************************************************
    Private Function CR_fListaValoresIn(ByVal pLista As String) As String
        ' Turns a comma-separated list into SQL IN values. Numbers are emitted without quotes, and
        ' everything else becomes a quoted literal with embedded quotes doubled.
        Dim wItens() As String = pLista.Split(","c)
        Dim wNum As Long
        For I As Integer = 0 To wItens.Length - 1
            Dim wItem As String = Trim(wItens(I))
            ' Numeric items are rewritten in canonical form, so " 007" becomes 7.
            If Long.TryParse(wItem, wNum) Then
                wItem = CStr(wNum)
            Else
                ' An item that is already quoted is unwrapped, and its doubled quotes are reduced,
                ' so re-quoting does not double them again.
                If wItem.Length >= 2 AndAlso wItem.StartsWith("'") AndAlso wItem.EndsWith("'") Then
                    wItem = Replace(wItem.Substring(1, wItem.Length - 2), "''", "'")
                End If
                wItem = "'" & Replace(wItem, "'", "''") & "'"
            End If
            wItens(I) = wItem
        Next
        ' Example: "12, 'A''B', C" becomes "12,'A''B','C'". An empty input yields a single empty
        ' literal ''.
        Return String.Join(",", wItens)
    End Function

    Public Function CR_fReajCampoUsu(ByVal pCodFilial As String, ByVal pCodcargo As String, ByVal pCodTipoSAl As String, ByVal pTpPess As String, ByVal pCodSind As String, ByVal pBooReajFaixa As Boolean, ByVal pCodEmpresa As String, ByVal pValorPerc As Double, ByVal pValorAgregar As Double, ByVal pNroSeq As Single) As Boolean
        Dim whsSql As String = ""
        Dim wrsRegs As ADODB.Recordset
        Dim whsFields As String = ""
        Dim whsTabs As String = ""
        Dim whsWhere As String = ""
        Dim pValor As Double

        On Error GoTo State_Err

        ' Selects the user-field values with sequence pNroSeq for non-'3' staff of the company.
        ' Other tables are joined only when their filter is used.
        whsFields = "SELECT cusCodPessoa, cusValorDbl"
        whsTabs = " FROM MATRICULA_EXTERNA, CAMPO_USUARIO "
        whsWhere = " WHERE "
        whsWhere = whsWhere & " mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        whsWhere = whsWhere & " AND mteCodPessoa = cusCodPessoa"
        whsWhere = whsWhere & " AND cusUsuNroSeql = " & pNroSeq
        whsWhere = whsWhere & " AND mteUltSituacao <> '3'" 'Não admitido
        ' PESSOA_FIS_FUNC is joined once and serves both the job filter and the union filter.
        If Trim(pCodcargo) <> "" Or Trim(pCodSind) <> "" Then
            whsTabs = whsTabs & ", PESSOA_FIS_FUNC "
            whsWhere = whsWhere & " AND pffCodPessoa = cusCodPessoa"
            If Trim(pCodcargo) <> "" Then
                whsWhere = whsWhere & " AND pffCodCargo = '" & Replace(pCodcargo, "'", "''") & "'"
            End If
            If Trim(pCodSind) <> "" Then
                ' The union filter can hold several codes, which CR_fListaValoresIn turns into an
                ' IN list.
                whsWhere = whsWhere & " AND pffCodSindicato IN (" & CR_fListaValoresIn(pCodSind) & ")"
            End If
        End If
        If Trim(pCodTipoSAl) <> "" Then
            whsTabs = whsTabs & ", PESSOA_FUNC "
            whsWhere = whsWhere & " AND pfuCodPessoa = cusCodPessoa"
            whsWhere = whsWhere & " AND pfuTipoSalario = '" & Replace(pCodTipoSAl, "'", "''") & "'"
        End If
        ' "TODAS" means all branches; any other text goes through Val, so a non-numeric code
        ' filters on branch 0.
        If Trim(pCodFilial) <> "TODAS" Then
            whsWhere = whsWhere & " AND mteNroFilial = " & Val(pCodFilial)
        End If
        If Trim(pTpPess) <> "TODOS" Then
            whsTabs = whsTabs & ", PESSOA_PESS "
            whsWhere = whsWhere & " AND pesCodPessoa = cusCodPessoa"
            whsWhere = whsWhere & " AND pesTipoPessoa = '" & Replace(pTpPess, "'", "''") & "'"
        End If

        whsSql = whsFields & whsTabs & whsWhere

        wrsRegs = HSIS.BDConexao.Execute(whsSql, , 0)

        ' No matching people returns False and updates nothing.
        If wrsRegs.EOF Then
            CR_fReajCampoUsu = False
            GoTo State_Exit
        End If

        Do While Not wrsRegs.EOF

            ' In band mode the new value comes from oFAD's band table for I_dDtVigTbFaixas and
            ' I_sCodTbFaixas. A band that cannot be resolved shows the error and stops, leaving
            ' the result False.
            If pBooReajFaixa = True Then
                With oFAD
                    ' The current value is passed as both bounds, so the band lookup is made for
                    ' that single amount.
                    If Not .CR_fEnquadraValor("0" & oLib.CR_fFormataValor(wrsRegs.Fields("cusValorDbl").Value), "0" & oLib.CR_fFormataValor(wrsRegs.Fields("cusValorDbl").Value), 0, I_dDtVigTbFaixas, I_sCodTbFaixas, pValor) Then
                        Call oErr.CR_ExibeErros(.CR_CodErro, .CR_MsgErro, 16, .CR_OndeOcorreu, .CR_TipoErro)
                        GoTo State_Exit
                    End If
                End With
            Else
                ' pValorPerc is used as a plain multiplier: 1000 with a factor of 1.05 and 20
                ' added gives 1070.
                pValor = ("0" & oLib.CR_fFormataValor(wrsRegs.Fields("cusValorDbl").Value)) * pValorPerc + pValorAgregar
            End If

            whsSql = "UPDATE CAMPO_USUARIO SET"
            ' The value is rounded to two decimals through the "#0.00" format before being
            ' converted back for SQL.
            whsSql = whsSql & " cusValorDbl =" & oLib.CR_DesformatVlr(VB6Methods.Format6(pValor, "#0.00", 0, 0))
            whsSql = whsSql & " WHERE cusCodPessoa=" & wrsRegs.Fields("cusCodPessoa").Value & " AND cusUsuNroSeql=" & pNroSeq

            ' Each person is updated on their own; rows already updated stay changed if a later
            ' row fails.
            HSIS.BDConexao.Execute(whsSql)

            wrsRegs.MoveNext()

        Loop

        CR_fReajCampoUsu = True

State_Exit:
        If Not wrsRegs Is Nothing Then
            wrsRegs.Close()
        End If
        wrsRegs = Nothing
        ' The mouse pointer is reset on every exit path, including after errors.
        VisualBasic6_Support.Screen6.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Function

State_Err:
        ' The error is shown to the user and the function returns its default, False.
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "ReajCampoUsu", 0)
        Resume State_Exit
    End Function
    '***************************************************************
    '* Procedure: CR_fRubFixa                                      *
    '* Purpose:                                                    *
    '* Inputs:                                                     *
    '* Outputs:                                                    *
    '* Calls:                                                      *
    '* Called by: CR_Rotinas_Anuais_W52                            *
    '* Created:                                                    *
    '***************************************************************
    Public Function CR_fRubFixa(ByVal pCodRub As Short) As Short
        Dim whsSql As String = ""
        Dim wrsRubrica As ADODB.Recordset

        ' Errors do not jump to a handler; execution carries on with the next statement.
        On Error Resume Next

        whsSql = "SELECT rubCodigoRubrica, rubComposicao "
        whsSql = whsSql & " FROM RUBRICA "
        ' The company comes from the class field mvarCodEmpTab, not from a parameter.
        whsSql = whsSql & " WHERE rubCodEmpresa ='" & Replace(mvarCodEmpTab, "'", "''") & "' "

        whsSql = whsSql & " AND rubCodigoRubrica = " & pCodRub
        ' Only rows whose rubHabilitada is 0 or null are considered.
        whsSql = whsSql & " AND (rubHabilitada=0 OR rubHabilitada is NULL)"

        wrsRubrica = HSIS.BDConexao.Execute(whsSql, , 0)

        ' Returns 2 when no such row is found, 1 when the composition is not "F", and 0 when it is
        ' "F".
        If wrsRubrica.EOF Then
            CR_fRubFixa = 2
        ElseIf wrsRubrica.Fields("rubComposicao").Value <> "F" Then
            CR_fRubFixa = 1
        Else
            CR_fRubFixa = 0
        End If

        wrsRubrica.Close()

        wrsRubrica = Nothing

        whsSql = ""

    End Function

    '***************************************************************
    '* Procedure: CR_fSePessChefe                                  *
    '* Purpose:                                                    *
    '* Inputs:                                                     *
    '* Outputs:                                                    *
    '* Calls:                                                      *
    '* Called by: CR_Rotinas_Anuais_W52                            *
    '* Created:                                                    *
    '***************************************************************
    Public Function CR_fSePessChefe(ByVal pCodPessoa As Integer) As Short
        Dim whsSql As String = ""
        Dim wrsChefe As ADODB.Recordset
        Dim pRet As Short = 0
        On Error GoTo State_Err

        whsSql = "SELECT ltrCodPessoa FROM LOTACAO_RESPONSAVEL "
        whsSql = whsSql & " WHERE ltrCodPessoa = " & pCodPessoa
        wrsChefe = HSIS.BDConexao.Execute(whsSql, , 0)

        ' Returns 1 when the person has a row in LOTACAO_RESPONSAVEL and 0 otherwise. The exact
        ' match on the person code means duplicate rows give the same answer.
        If Not wrsChefe.EOF Then
            pRet = 1
        End If

        CR_fSePessChefe = pRet

State_Exit:
        If Not wrsChefe Is Nothing Then
            wrsChefe.Close()
        End If
        wrsChefe = Nothing
        whsSql = ""
        Exit Function

State_Err:
        Call oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Verifica Chefia")
        ' -1 separates a failed lookup from a plain "no", after the error is passed to oErr.
        CR_fSePessChefe = -1
        Resume State_Exit
    End Function
    '***************************************************************
    '* Procedure: CR_fSePessDeficFisico                            *
    '* Purpose:                                                    *
    '* Inputs:                                                     *
    '* Outputs:                                                    *
    '* Calls:                                                      *
    '* Called by: CR_Rotinas_Anuais_W52                            *
    '* Created:                                                    *
    '***************************************************************
    Public Function CR_fSePessDeficFisico(ByVal pCodPessoa As Integer) As Short
        Dim whsSql As String = ""
        Dim wrsDef As ADODB.Recordset
        Dim pRet As Short = 0
        On Error GoTo State_Err

        whsSql = "SELECT pfiDeficFisico FROM PESSOA_FISICA "
        whsSql = whsSql & " WHERE pfiCodPessoa = " & pCodPessoa
        ' Only a stored value of 1 counts; any other value or null gives 0.
        whsSql = whsSql & " AND pfiDeficFisico =1 "
        wrsDef = HSIS.BDConexao.Execute(whsSql, , 0)

        If Not wrsDef.EOF Then
            pRet = 1
        End If

        CR_fSePessDeficFisico = pRet

State_Exit:
        If Not wrsDef Is Nothing Then
            wrsDef.Close()
        End If
        wrsDef = Nothing
        whsSql = ""
        Exit Function

State_Err:
        Call oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Verifica DeficFisico")
        CR_fSePessDeficFisico = -1
        Resume State_Exit
    End Function
    '***************************************************************
    '* Procedure: CR_fSePessTemAfast                               *
    '* Purpose:  Verificar se teve afastamento no mês.             *
    '* Inputs:                                                     *
    '* Outputs:                                                    *
    '* Calls:                                                      *
    '* Called by: CR_Rotinas_Anuais_W52                            *
    '* Created:                                                    *
    '***************************************************************
    Public Function CR_fSePessTemAfast(ByVal pCodPessoa As Integer, ByVal pDataI As String, ByVal pDataF As String) As Short
        Dim whsSql As String = ""
        Dim wrsAfast As ADODB.Recordset
        Dim pRet As Short = 0

        On Error GoTo State_Err

        ' Any absence that starts by pDataF and has not ended before pDataI returns 1; the
        ' ordering has no effect because only existence is checked.
        whsSql = "SELECT * FROM HIST_AFASTAMENTO WHERE"
        whsSql = whsSql & " hafCodPessoa=" & pCodPessoa
        whsSql = whsSql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDataF, HSIS.BDClasse)
        whsSql = whsSql & " AND (hafDataRetorno >=" & oLib.CR_FormatData(pDataI, HSIS.BDClasse)
        whsSql = whsSql & " OR hafDataRetorno is Null)"
        whsSql = whsSql & " ORDER BY hafDataInicioAfast ASC"

        wrsAfast = HSIS.BDConexao.Execute(whsSql, , 0)

        If Not wrsAfast.EOF Then
            pRet = 1
        End If

        CR_fSePessTemAfast = pRet

State_Exit:
        If Not wrsAfast Is Nothing Then
            wrsAfast.Close()
        End If
        wrsAfast = Nothing
        whsSql = ""
        Exit Function

State_Err:
        Call oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Verifica Afastamento")
        CR_fSePessTemAfast = -1
        Resume State_Exit
    End Function
    '***************************************************************
    '* Procedure: CR_f77SePessTemAfast                             *
    '* Purpose:  Verificar se teve afastamento num período,        *
    '*           retornando tipo e denominação do mesmo            *
    '* Inputs:                                                     *
    '* Outputs:                                                    *
    '* Calls:                                                      *
    '* Called by: CR_Rotinas_Anuais_W52                            *
    '* Created:                                                    *
    '***************************************************************
    Public Function CR_f77SePessTemAfast(ByVal pCodPessoa As Integer, ByVal pDataI As String, ByVal pDataF As String, ByRef pTpAfast As String, ByRef pDenAfast As String) As Short
        Dim whsSql As String = ""
        Dim wrsAfast As ADODB.Recordset
        Dim pRet As Short = 0

        On Error GoTo State_Err

        ' The outputs are cleared first, so the caller sees empty strings when nothing overlaps or
        ' the query fails before a row is read.
        pTpAfast = "" : pDenAfast = ""

        whsSql = "SELECT * FROM HIST_AFASTAMENTO, TIPO_AFASTAMENTO WHERE"
        whsSql = whsSql & " hafCodPessoa=" & pCodPessoa
        whsSql = whsSql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDataF, HSIS.BDClasse)
        whsSql = whsSql & " AND (hafDataRetorno >=" & oLib.CR_FormatData(pDataI, HSIS.BDClasse)
        whsSql = whsSql & " OR hafDataRetorno is Null)"
        whsSql = whsSql & " AND hafTipoAfastamento = tafTipoAfastamento"
        whsSql = whsSql & " ORDER BY hafDataInicioAfast ASC"
        wrsAfast = HSIS.BDConexao.Execute(whsSql, , 0)

        ' The type and name come from the earliest-starting overlapping absence, because of the
        ' ascending ORDER BY.
        If Not wrsAfast.EOF Then
            pRet = 1
            pTpAfast = wrsAfast.Fields("hafTipoAfastamento").Value
            pDenAfast = wrsAfast.Fields("tafDenominacao").Value
        End If

        CR_f77SePessTemAfast = pRet

State_Exit:
        If Not wrsAfast Is Nothing Then
            wrsAfast.Close()
        End If
        wrsAfast = Nothing
        whsSql = ""
        Exit Function

State_Err:
        Call oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Verifica Afastamento")
        CR_f77SePessTemAfast = -1
        Resume State_Exit
    End Function
    '***************************************************************
    '* Procedure: CR_f77VerifSuspContr                             *
    '* Purpose:  Verificar se teve afastamento de suspensão do     *
    '*           contrato de trabalho (estabilidade 9)             *
    '***************************************************************
    Public Function CR_f77VerifSuspContr(ByVal pCodPessoa As Integer, ByVal pDataI As String, ByVal pDataF As String) As Short
        Dim whsSql As String = ""
        Dim wrsAfast As ADODB.Recordset
        Dim pRet As Short = 0

        On Error GoTo State_Err

        whsSql = "SELECT * FROM HIST_AFASTAMENTO, TIPO_AFASTAMENTO WHERE"
        whsSql = whsSql & " hafCodPessoa=" & pCodPessoa
        whsSql = whsSql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDataF, HSIS.BDClasse)
        ' As in the other absence checks, an absence with no return date is still running and
        ' is counted here.
        whsSql = whsSql & " AND (hafDataRetorno >=" & oLib.CR_FormatData(pDataI, HSIS.BDClasse)
        whsSql = whsSql & " OR hafDataRetorno is Null)"
        whsSql = whsSql & " AND hafTipoAfastamento = tafTipoAfastamento"
        ' Only absence types whose tafIndEstabilidade is 9 count here; otherwise this is the same
        ' overlap test as CR_f77SePessTemAfast.
        whsSql = whsSql & " AND tafIndEstabilidade = 9"
        wrsAfast = HSIS.BDConexao.Execute(whsSql, , 0)

        If Not wrsAfast.EOF Then
            pRet = 1
        Else
            pRet = 0
        End If

        CR_f77VerifSuspContr = pRet

State_Exit:
        If Not wrsAfast Is Nothing Then
            wrsAfast.Close()
        End If
        wrsAfast = Nothing
        whsSql = ""
        Exit Function

State_Err:
        Call oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Verifica Suspensão de Contrato")
        CR_f77VerifSuspContr = -1
        Resume State_Exit
    End Function

End Class
