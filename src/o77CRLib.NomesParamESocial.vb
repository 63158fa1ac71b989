' Looks up names, codes and eSocial parameters in the database by company, person or record code,
' and checks whether a person's situation or function-of-trust assignment falls inside a period.
' Each function builds a SQL SELECT, doubling single quotes in its text arguments. It runs the
' query on the shared HSIS.BDConexao connection, reached through CR77LibLogin in most functions,
' and reads the first returned row or only tests whether one exists. A missing row yields an empty
' string, zero or False. Each function has its own On Error handling: most lookups return the
' default silently, while the rest report through oErr before returning it. Date arguments pass
' through oLib.CR_FormatData with HSIS.BDClasse before entering the SQL.
Partial Class o77CRLib

   Public Function CR_f77GetNomeGSECargo(pEmp As String, pCodcargo As String) As String
      '
      '   Match de Cargos X GSE
      '
      On Error GoTo L1
      ' The code is matched against CodGSE within the company. Doubling single quotes keeps a
      ' quote inside either argument as part of the SQL literal, so O'X is sent as 'O''X'.
      Dim lSql As String = "SELECT Denominacao FROM GSE_CARGO "
      Dim rs As ADODB.Recordset
      Dim lNome As String
      lNome = ""
      lSql = lSql & " WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
      lSql = lSql & " AND CodGSE ='" & Replace(pCodcargo, "'", "''") & "'"
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If Not rs.EOF Then
         ' Concatenating "" makes the trimmed field a String; only the first matching row is read.
         lNome = Trim(rs.Fields("Denominacao").Value) & ""
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetNomeGSECargo = lNome
      Exit Function
L1:
      ' Any failure returns an empty name rather than a partly built value. Resume L0 clears the
      ' error and still runs the recordset cleanup.
      lNome = ""
      Resume L0
   End Function

   Public Function CR_f77GetNomeInstEnsino(pCodigo As String) As String
      Dim rs As ADODB.Recordset
      Dim vSql, vNome As String
      vSql = ""
      On Error GoTo L1
      ' The institution is found by its code alone, with no company filter, unlike the other name
      ' lookups here.
      vSql = "SELECT eieNomeInstEnsino FROM ESO_INST_ENSINO "
      vSql = vSql & " WHERE eieCodInstEnsino='" & Replace(pCodigo, "'", "''") & "'"

      rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql)
      If rs.EOF Then
         vNome = ""
      Else
         vNome = rs.Fields("eieNomeInstEnsino").Value
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetNomeInstEnsino = vNome
      Exit Function
L1:
      vNome = ""
      Resume L0
   End Function

   Public Function CR_f77GetNomeLinha(pCodLinha As String, pHabilitado As Short) As String
      ' There is no handler here: each statement that raises an error is skipped, and execution
      ' goes on to the next one. Nothing is reported, and the function returns whatever lNome
      ' holds when it ends.
      On Error Resume Next
      Dim lSql As String = "SELECT * FROM LINHA "
      Dim rs As ADODB.Recordset
      Dim lNome As String
      lNome = ""
      lSql = lSql & " WHERE linCodLinha = '" & Replace(pCodLinha, "'", "''") & "'"
      ' Only pHabilitado = 1 restricts the search, to lines whose linHabilitado is 0 or Null. Any
      ' other value, 0 included, applies no filter, so a line with linHabilitado 1 is found only
      ' in that case.
      If pHabilitado = 1 Then
         lSql = lSql & " AND (linHabilitado = 0 OR linHabilitado Is Null)"
      End If
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If rs.EOF Then
         lNome = ""
      Else
         lNome = rs.Fields("linDenominacao").Value
      End If
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetNomeLinha = lNome
   End Function

   Public Function CR_f77GetNomeLinhaNeg(pCodEmp As String, pCodLinha As String) As String
      On Error GoTo L1
      Dim lSql As String = "SELECT Descricao FROM LINHA_NEGOCIO"
      Dim rs As ADODB.Recordset
      Dim lNome As String
      lNome = ""
      lSql = lSql & " WHERE CodEmpresa= '" & Replace(pCodEmp, "'", "''") & "'"
      lSql = lSql & " and CodLinha = '" & Replace(pCodLinha, "'", "''") & "'"
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If Not rs.EOF Then
         lNome = "" & rs.Fields("Descricao").Value
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetNomeLinhaNeg = lNome
      Exit Function
L1:
      Dim lResp As Short
      ' A failure here is shown to the user through oErr.CR_ExibeErros, with 16 and a caption, and
      ' lResp is then ignored. The name stays empty unless the error came after it was read.
      lResp = oErr.CR_ExibeErros((Err.Number), (Err.Description), 16, "Busca Nome Linha Negócio")
      Resume L0
   End Function

   Public Function CR_f77GetNomeLotacao(pEmp As String, pCodLotacao As String) As String
      Dim lSql As String = ""
      Dim rs As ADODB.Recordset
      Dim lNome As String
      On Error GoTo L1
      lNome = ""
      ' The descriptor row for pEmp supplies dcrCodEmpLotac, which must equal lotCodEmpresa. The
      ' lotação is therefore looked up under the company that the descriptor points to, not
      ' necessarily pEmp itself.
      lSql = "SELECT * FROM LOTACAO, EMPRESA_DESCRITOR "
      lSql = lSql & " WHERE dcrCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
      lSql = lSql & " And dcrCodEmpLotac = lotCodEmpresa"
      lSql = lSql & " AND lotCodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If Not rs.EOF Then
         ' If several rows match, only the first is used, and no ORDER BY fixes which one comes
         ' first.
         lNome = rs.Fields("lotDenominacao").Value
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetNomeLotacao = lNome
      Exit Function
L1:
      lNome = ""
      Resume L0
   End Function

   Public Function CR_f77GetNomeProcSeletivo(pCodEmpresa As String, pCodProcSeletivo As String) As String
      On Error GoTo L1
      Dim lSql As String = "SELECT * FROM RES_PROC_SELETIVO"
      Dim rs As ADODB.Recordset
      Dim lNome As String
      lNome = ""
      ' Both codes are needed to pick one selection process; the status lookup below uses the same
      ' WHERE clause.
      lSql = lSql & " WHERE pslCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "' AND pslCodProcSeletivo = '" & Replace(pCodProcSeletivo, "'", "''") & "'"
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

      If Not rs.EOF Then
         lNome = rs.Fields("pslDenominacao").Value
      End If

L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetNomeProcSeletivo = lNome
      Exit Function

L1:
      lNome = ""
      Resume L0
   End Function

   Public Function CR_f77GetSituacaoProcSeletivo(pCodEmpresa As String, pCodProcSeletivo As String) As Short
      On Error GoTo L1
      Dim lSql As String = "SELECT * FROM RES_PROC_SELETIVO"
      Dim rs As ADODB.Recordset
      Dim lStatus As Short
      lStatus = 0
      lSql = lSql & " WHERE pslCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "' AND pslCodProcSeletivo = '" & Replace(pCodProcSeletivo, "'", "''") & "'"
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

      If Not rs.EOF Then
         ' "0" & value builds a string that is converted to Short. A status of 3 gives "03", which
         ' becomes 3, and a Null status gives "0", which becomes 0. Zero is also returned when no
         ' row exists or the query fails.
         lStatus = 0 & rs.Fields("pslStatus").Value
      End If

L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetSituacaoProcSeletivo = lStatus
      Exit Function

L1:
      lStatus = 0
      Resume L0
   End Function

   Public Function CR_f77GetNomeProjetoLinhaNeg(pCodEmp As String, pCodProjeto As String) As String
      On Error GoTo L1
      Dim lSql As String = "SELECT Denominacao FROM PROJETO_LINHA_NEGOCIO"
      Dim rs As ADODB.Recordset
      Dim lNome As String
      lNome = ""
      lSql = lSql & " WHERE CodEmpresa= '" & Replace(pCodEmp, "'", "''") & "'"
      lSql = lSql & " and CodProjeto = '" & Replace(pCodProjeto, "'", "''") & "'"
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If Not rs.EOF Then
         lNome = "" & rs.Fields("Denominacao").Value
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetNomeProjetoLinhaNeg = lNome
      Exit Function
L1:
      Dim lResp As Short
      ' Reports failures through oErr in the same way as the business-line lookup, with its own
      ' caption.
      lResp = oErr.CR_ExibeErros((Err.Number), (Err.Description), 16, "Busca Nome do Projeto da Linha de Negócio")
      Resume L0
   End Function

   Public Function CR_f77GetNrCrmMedico(pEmp As String, pCodMedico As Integer) As String
      On Error GoTo L1
      Dim lSql As String = "SELECT * FROM SAU_MEDICO "
      Dim rs As ADODB.Recordset
      Dim lNroCRM As String
      lNroCRM = ""
      lSql = lSql & " WHERE smdCodempresa = '" & Replace(pEmp, "'", "''") & "'"
      ' The doctor code is an Integer appended unquoted as a numeric literal, so 42 produces AND
      ' smdCodMedico = 42.
      lSql = lSql & " AND smdCodMedico = " & pCodMedico
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If Not rs.EOF Then
         lNroCRM = rs.Fields("smdNroCRM").Value
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetNrCrmMedico = lNroCRM
      Exit Function
L1:
      lNroCRM = ""
      Resume L0
   End Function

   Public Function CR_f77GetMedicoPeloCRM(pEmp As String, pNrCRM As String) As Integer
      '
      '   percorre a tabela de médicos, se achar um médico com o número de CRM informado, então retorna o Codigo do médico
      '

      On Error GoTo L1
      Dim lSql As String = "SELECT * FROM SAU_MEDICO "
      Dim rs As ADODB.Recordset
      Dim lCodMed As Integer
      ' Zero is returned for not found, for a Null code and for any error, so callers cannot tell
      ' these apart.
      lCodMed = 0
      lSql = lSql & " WHERE smdCodempresa = '" & Replace(pEmp, "'", "''") & "'"
      ' The CRM number is compared as text within the company. If several doctors share it, the
      ' first returned row decides the code.
      lSql = lSql & " AND smdNroCRM = '" & Replace(pNrCRM, "'", "''") & "'"
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If Not rs.EOF Then
         lCodMed = 0 & rs.Fields("smdCodMedico").Value
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      CR_f77GetMedicoPeloCRM = lCodMed
      Exit Function
L1:
      lCodMed = 0
      Resume L0
   End Function

   Public Function CR_f77GetParamEmpESocial(pCodEmp As String, pNroPar As Short) As String
      '
      '   Função que retorna um parâmetro genérico eSocial
      ' Chamada: Strings ESocial
      '

      On Error GoTo L1
      Dim lSql As String
      Dim lResp As Integer
      Dim rs As ADODB.Recordset
      lSql = "SELECT * FROM PARAMETRO_ESOCIAL_EMPRESA "
      ' The return value is set to empty first, so every exit path returns "" unless a matching
      ' row overwrites it.
      CR_f77GetParamEmpESocial = ""
      lSql = lSql & " WHERE parEmpCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
      ' pNroPar is a Short appended unquoted and selects which numbered parameter of the company
      ' is read.
      lSql = lSql & " AND parEmpNroSequencial= " & pNroPar
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If Not rs.EOF Then
         CR_f77GetParamEmpESocial = Trim(rs.Fields("parEmpConteudoParam").Value) & ""
      Else
         CR_f77GetParamEmpESocial = ""
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      Exit Function
L1:
      CR_f77GetParamEmpESocial = ""
      lResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Parâmetro de Empresa eSocial")
      ' The answer from CR_TrataErros decides how to go on. A value of 4 runs the failing
      ' statement again, 5 continues after it, and any other value goes to cleanup with the empty
      ' result.
      If lResp = 4 Then
         Resume
      ElseIf lResp = 5 Then
         Resume Next
      End If
      Resume L0
   End Function

   Public Function CR_f77GetParamFilialESocial(pCodEmp As String, pNroFilial As Short, pNroPar As Short) As String
      '
      '   Função que retorna um parâmetro genérico eSocial
      ' Chamada: Strings ESocial
      '

      On Error GoTo L1
      Dim lResp As Short
      Dim lSql As String
      Dim rs As ADODB.Recordset
      lSql = "SELECT * FROM PARAMETRO_ESOCIAL_FILIAL "
      CR_f77GetParamFilialESocial = ""
      lSql = lSql & " WHERE parFilCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
      ' This works like the company reader but is narrowed to one filial by number. A filial
      ' without the parameter gets "", not the company-level value.
      lSql = lSql & " AND parFilNroFilial = " & pNroFilial
      lSql = lSql & " AND parFilNroSequencial= " & pNroPar
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If Not rs.EOF Then
         CR_f77GetParamFilialESocial = Trim(rs.Fields("parFilConteudoParam").Value) & ""
      Else
         CR_f77GetParamFilialESocial = ""
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      Exit Function
L1:
      CR_f77GetParamFilialESocial = ""
      ' Answers from CR_TrataErros are handled in the same way as in the company reader.
      lResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Parâmetro de Filial eSocial")
      If lResp = 4 Then
         Resume
      ElseIf lResp = 5 Then
         Resume Next
      End If
      Resume L0
   End Function

   Public Function CR_f77GetRubVinculo(pVinc As String, ByRef pRub As Integer) As Boolean
      Dim lSql As String = ""
      Dim rs As ADODB.Recordset
      On Error GoTo L3
      ' Only the first RUBRICA row with this vinculação is used. pRub is written only when a row
      ' exists, so on False it keeps the caller's value.
      lSql = "SELECT rubCodigoRubrica FROM RUBRICA WHERE "
      lSql = lSql & " rubVinculacao ='" & Replace(pVinc, "'", "''") & "'"
      rs = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
      If rs.EOF Then
         ' A missing rubric is reported to the user as message 251 naming the vinculação. A query
         ' error at L3 instead returns False without a message.
         GoTo L2
      Else
         pRub = rs.Fields("rubCodigoRubrica").Value
         CR_f77GetRubVinculo = True
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      lSql = ""
      Exit Function
L2:
      Call oErr.CR_Msg(251, 16, "Vínculo: " & pVinc)
      CR_f77GetRubVinculo = False
      ' L2 is reached by GoTo, not through an error, so it jumps to cleanup directly instead of
      ' using Resume.
      GoTo L0
L3:
      CR_f77GetRubVinculo = False
      Resume L0
   End Function

   Public Function CR_f77GetSitEspecifPessoa(pCodPessoa As Integer, pDtIni As String, pDtFim As String, pSit As String) As Boolean
      '
      ' Identifica se a pessoa (qualquer tipo de vínc) possui determinada Situação dentro do período passado (entre....)
      '
      On Error GoTo L1
      Dim rs As ADODB.Recordset
      Dim rs2 As ADODB.Recordset
      Dim lSql As String = "SELECT * FROM SITUACAO_PESSOA WHERE"
      lSql = lSql & " sitCodPessoa=" & pCodPessoa
      ' With no valid end date, records ending on or after pDtIni, or with no end date, match.
      If Not VBLibrary.VB6Methods.IsDate6(pDtFim) Then
         lSql = lSql & " AND (sitDataFim >=" & oLib.CR_FormatData(pDtIni, HSIS.BDClasse)
         lSql = lSql & " OR sitDataFim is Null)"
      Else
         ' This is an overlap test: the situation starts no later than the period ends and ends no
         ' earlier than it starts, or is still open. For a period from day 10 to day 20, a record
         ' from day 5 to day 12 matches, while one ending on day 8 or starting on day 25 does not.
         lSql = lSql & " AND sitDataInicio <= " & oLib.CR_FormatData(pDtFim, HSIS.BDClasse)
         lSql = lSql & " AND (sitDataFim >=" & oLib.CR_FormatData(pDtIni, HSIS.BDClasse)
         lSql = lSql & " OR sitDataFim is Null)"
      End If
      ' Only the existence of a row is tested, so the result is True as soon as any overlapping
      ' record with this situation code exists.
      lSql = lSql & " AND sitCodSituacao = '" & Replace(pSit, "'", "''") & "'"
      lSql = lSql & " ORDER BY sitDataInicio ASC"
      rs = HSIS.BDConexao.Execute(lSql)
      If rs.EOF Then
         CR_f77GetSitEspecifPessoa = False
      Else
         CR_f77GetSitEspecifPessoa = True
      End If
L0:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      If Not rs2 Is Nothing Then rs2.Close()
      rs2 = Nothing
      Exit Function
L1:
      ' The answer from CR_TrataErros is ignored here, and an error gives False, the same as
      ' finding no matching situation.
      Call oErr.CR_TrataErros((Err.Number), (ErrorToString()), 0, "Identificação de Situação Específica")
      CR_f77GetSitEspecifPessoa = False
      Resume L0
   End Function

   Public Function CR_f77GetRestricaoFuncConf(pCodPessoa As Integer, pDtIni As String, pDtFim As String, pTipo As Short, ByRef pMsg As String) As Boolean
      Dim vSql As String
      Dim rs As ADODB.Recordset
      On Error GoTo L2
      vSql = ""
      ' False is the result for every path that matches nothing or fails. pMsg is written only
      ' when True is returned.
      CR_f77GetRestricaoFuncConf = False
      '
      '   Primeiro - Se for Motivo CF	1-Afastado Por Licenca 	2-Ferias - Identifica se Titular da FC
      '
      If pTipo = 1 Or pTipo = 2 Then
         ' The opening "((" starts a group that the final ")" closes. Every OR alternative is then
         ' bound to this person.
         vSql = "SELECT * FROM GRATIF_PESSOA where gpsCodPessoa = " & pCodPessoa
         vSql = vSql & " and ((gpsDataIniFuncConf <= " & oLib.CR_FormatData(pDtIni, HSIS.BDClasse) _
                & " and gpsDataFimFuncConf is null)"
         If Not VBLibrary.VB6Methods.IsDate6(pDtFim) Then
            vSql = vSql & " or gpsDataFimFuncConf >= " & oLib.CR_FormatData(pDtIni, HSIS.BDClasse)
         Else
            ' With a valid pDtFim, four alternatives cover overlapping assignments. For a period
            ' from day 10 to day 20, an assignment from day 12 to day 25 starts inside it, one
            ' from day 12 to day 18 lies within it, one from day 5 to day 25 covers it, and one
            ' from day 5 to day 15 ends inside it.
            vSql = vSql & " or (gpsDataIniFuncConf >= " & oLib.CR_FormatData(pDtIni, HSIS.BDClasse) _
                   & " and gpsDataFimFuncConf >= " & oLib.CR_FormatData(pDtFim, HSIS.BDClasse) _
                   & " and gpsDataIniFuncConf <= " & oLib.CR_FormatData(pDtFim, HSIS.BDClasse) & ")"

            vSql = vSql & " or (gpsDataIniFuncConf >= " & oLib.CR_FormatData(pDtIni, HSIS.BDClasse) _
                   & " and gpsDataFimFuncConf <= " & oLib.CR_FormatData(pDtFim, HSIS.BDClasse) & ")"

            vSql = vSql & " or (gpsDataIniFuncConf <= " & oLib.CR_FormatData(pDtIni, HSIS.BDClasse) _
                   & " and gpsDataFimFuncConf >= " & oLib.CR_FormatData(pDtFim, HSIS.BDClasse) & ")"

            vSql = vSql & " or (gpsDataIniFuncConf <= " & oLib.CR_FormatData(pDtIni, HSIS.BDClasse) _
                   & " and gpsDataFimFuncConf <= " & oLib.CR_FormatData(pDtFim, HSIS.BDClasse) _
                   & " and gpsDataFimFuncConf >= " & oLib.CR_FormatData(pDtIni, HSIS.BDClasse) & ")"
         End If
         ' Closes the group opened after gpsCodPessoa; without it the SQL parentheses would not
         ' balance.
         vSql = vSql & ")"
         rs = HSIS.BDConexao.Execute(vSql)
         If Not rs.EOF Then
            CR_f77GetRestricaoFuncConf = True
            If pTipo = 1 Then
               pMsg = "Titular da função de confiança sendo afastado! O substituto imediato receberá o valor da função de confiança no período em que o titular estiver afastado."
            Else
               pMsg = "Titular da função de confiança saindo de férias! O substituto imediato receberá o valor da função de confiança no período em que o titular estiver de férias."
            End If
            ' A titular match skips the substitute check. Cleanup at L1 closes the recordset that
            ' is still open.
            GoTo L1
         End If
         ' The recordset is closed before rs is reused for the substitute query.
         rs.Close()
         rs = Nothing
      End If
      '
      '   Verifica se é SUbstituto de função de confiança
      '
      vSql = "SELECT * FROM HIST_FUNCAO_CONFIANCA WHERE CodPessoaSubstituto = " & pCodPessoa
      ' Only designations without a DataDispensa count as current substitutions.
      vSql = vSql & " and DataDispensa is null"
      ' Without a valid pDtFim, any current designation matches. With one, both alternatives
      ' require DataDesignacao on or before pDtFim, so designations after the period are excluded.
      If VBLibrary.VB6Methods.IsDate6(pDtFim) Then
         vSql = vSql & " AND (DataDesignacao <= " & oLib.CR_FormatData(pDtFim, HSIS.BDClasse)
         vSql = vSql & " or (DataDesignacao >= " & oLib.CR_FormatData(pDtIni, HSIS.BDClasse) & " and DataDesignacao <= " & oLib.CR_FormatData(pDtFim, HSIS.BDClasse) & "))"
      End If
      rs = HSIS.BDConexao.Execute(vSql)
      If rs.EOF Then
         CR_f77GetRestricaoFuncConf = False
      Else
         CR_f77GetRestricaoFuncConf = True
         ' pTipo selects the message: 1 for leave, 2 for vacation, and any other value is treated
         ' as a termination.
         If pTipo = 1 Then
            pMsg = "Substituto de confiança sendo afastado! Outro substituto imediato deve ser nomeado."
         ElseIf pTipo = 2 Then
            pMsg = "Substituto de confiança saindo de férias! Outro substituto imediato deve ser nomeado."
         Else
            pMsg = "Substituto de confiança sendo desligado! Outro substituto imediato deve ser nomeado."
         End If

      End If
L1:
      If Not rs Is Nothing Then rs.Close()
      rs = Nothing
      Exit Function
L2:
      ' As in the situation check, errors are passed to CR_TrataErros, its answer is not used, and
      ' the result is False.
      Call oErr.CR_TrataErros((Err.Number), (ErrorToString()), 0, "Pesquisa Função de Confiança")
      CR_f77GetRestricaoFuncConf = False
      Resume L1
   End Function
End Class
