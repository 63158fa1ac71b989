' Partial class members that check a person's earlier sick-leave history against day limits and
' maintain the vacancy table (CES_QL_VAGA) with its occupants and requisitions. Each function
' builds a SQL string, runs it on HSIS.BDConexao and reads or writes rows directly. There is no
' state between calls beyond that connection and the oLib date formatters. Errors jump to a
' handler label that reports through oErr and then resumes at a cleanup label. That cleanup label
' is also the normal exit, so recordsets get closed on both paths.
Imports VBLibrary

Partial Friend Class o77CRLib

    '04/09/2017: desenvolvimento para verificar os Atestados das Pessoas
    Function CR_f77VerifAtestados(pCodPessoa As Integer, pCodTipoAfast As String, pDtIniAfastAtual As String, pDtFimAfastAtual As String, pCodCID As String, ByRef pTipoRetorno As Short, ByRef pDenMensRetorno As String) As Boolean
        'Passar: Dt.Fim: se vazio - bloqueia quem chamou e manda entrar na demissão.
        '1 - Data Retorno vazia (Quem chama deve bloquear e mandar entrar na pela rotina de Análise)
        'Verifica registros anteriores entre AfastAtual-60 dias

        Dim oRST As ADODB.Recordset
        ' Any runtime error, including CDate on an invalid start date, reports through
        ' CR_ExibeErros and resumes at L7 to close the recordset. The return value stays whatever
        ' had been assigned before the failure.
        On Error GoTo L8

        Dim sSQL As String = ""
        Dim iQtdDias As Short
        ' Start of the look-back window: history rows must begin after this day, which is 60 days
        ' before the current start.
        Dim sDtIniAfast60DiasAtras As String = VB6VariantMethods.DateAdd6("d", -60, CDate(pDtIniAfastAtual))
        Dim sReserva As String = ""
        Dim iDiasNeutros As Short

        CR_f77VerifAtestados = False
        pDenMensRetorno = ""
        ' With no valid end date the duration can't be measured, so the function returns True with
        ' type 1 and does no history lookup.
        If Not VB6Methods.IsDate6(pDtFimAfastAtual) Then
            pTipoRetorno = 1
            CR_f77VerifAtestados = True
            GoTo L7
        Else
            ' Inclusive day count: a start and end on the same day give 1. Both counters are
            ' Short, so a span past the Short range raises an overflow and goes to L8.
            iQtdDias = VB6VariantMethods.DateDiff6("d", CDate(pDtIniAfastAtual), CDate(pDtFimAfastAtual), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
            ' Regra acordo com RH em 09/2017:
            If VB6VariantMethods.DateDiff6("d", CDate(pDtIniAfastAtual), VB6Methods.Format6("01/03/2015", "dd/mm/yyyy", 0, 0), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                ' Reached when the current start falls before the fixed reference date (DateDiff
                ' from start to that date is positive). Such absences are capped at 15 days, and
                ' later ones at 30 in the Else branch. Exceeding the cap returns True with type 2
                ' and a message.
                If iQtdDias > 15 Then
                    pTipoRetorno = 2
                    pDenMensRetorno = "Afastamento atual superior a 15 dias."
                    CR_f77VerifAtestados = True
                    GoTo L7
                End If
            Else
                If iQtdDias > 30 Then
                    pTipoRetorno = 2
                    pDenMensRetorno = "Afastamento atual superior a 30 dias."
                    CR_f77VerifAtestados = True
                    GoTo L7
                End If
            End If
        End If

L0:
        ' The running total starts with the current absence's own days, so earlier absences are
        ' added on top of it.
        iDiasNeutros = iQtdDias
        pTipoRetorno = 0 'Verificação não encontrou Afast.Anterior com mesmo CID 
        ' Selects absence types '07' and '08' that start after the 60-days-back date, with no
        ' upper bound. The row starting on the current start date is excluded. Rows come oldest
        ' first, and the same string is reused for the second pass below.
        sSQL = "SELECT * FROM HIST_AFASTAMENTO"
        sSQL = sSQL & " WHERE hafCodPessoa=" & pCodPessoa
        sSQL = sSQL & " AND (hafTipoAfastamento = '07' OR hafTipoAfastamento = '08')" 'Licensa e Afast. Temp. CID
        sSQL = sSQL & " AND hafDataInicioAfast > " & oLib.CR_FormatData(sDtIniAfast60DiasAtras, HSIS.BDClasse)
        'Filtra o AtualAfast (Reservas anteriores):
        sSQL = sSQL & " AND hafDataInicioAfast <> " & oLib.CR_FormatData(pDtIniAfastAtual, HSIS.BDClasse)
        sSQL = sSQL & " ORDER BY hafDataInicioAfast ASC"
        oRST = HSIS.BDConexao.Execute(sSQL, , 0)
        ' No earlier absences in the window: returns False with type 0, which lets the caller
        ' grant the new absence.
        If oRST.EOF Then
            CR_f77VerifAtestados = False
            GoTo L7
        End If
L2:
        sReserva = "" & oRST.Fields("hafReserva").Value

        ' And binds tighter than Or, so a row counts when the given CID is blank, or when it is
        ' non-blank and its first three characters equal those of hafReserva.
        If Trim(pCodCID) <> "" And Left(pCodCID, 3) = Left(sReserva, 3) Or Trim(pCodCID) = "" Then
            'Avaliar se Hist.Afastamento existe sem data de Retorno:
            If Not VB6Methods.IsDate6(oRST.Fields("hafDataRetorno").Value) Then
                If Trim(pCodCID) <> "" Then
                    'Entrar na demissão para analisar com mesmo CID: Dias a vencer
                    pTipoRetorno = 3
                Else
                    'Entrar na demissão para analisar sem o mesmo CID:
                    pTipoRetorno = 4
                End If
                iDiasNeutros = 999
                GoTo L3
            Else
                iQtdDias = VB6VariantMethods.DateDiff6("d", oRST.Fields("hafDataInicioAfast").Value, oRST.Fields("hafDataRetorno").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                ' A single matching earlier absence longer than 15 days gives type 5 or 6 and
                ' forces the over-limit path, whatever the running total is.
                If iQtdDias > 15 Then
                    If Trim(pCodCID) <> "" Then
                        pTipoRetorno = 5
                    Else
                        pTipoRetorno = 6
                    End If
                    iDiasNeutros = 999
                    GoTo L3
                Else
                    ' Short matching absences add up. A 5-day current absence plus earlier 4-day
                    ' and 7-day ones gives 16, which is over the limit at L3.
                    iDiasNeutros = iDiasNeutros + iQtdDias
                End If
            End If
        End If
        ' Advance before testing EOF. L1/L2 form a loop that ends at EOF or when a jump to L3 cuts
        ' it short.
        oRST.MoveNext()
L1:
        If oRST.EOF Then
            GoTo L3
        Else
            GoTo L2
        End If
L3:
        ' Over 15 accumulated days returns True. If no earlier case set a type, 7 (with CID) or 8
        ' (without) records that only the sum exceeded the limit.
        If iDiasNeutros > 15 Then 'Não Concede novo Afast.Temp.:
            CR_f77VerifAtestados = True
            If pTipoRetorno = 0 Then
                If Trim(pCodCID) <> "" Then
                    pTipoRetorno = 7
                Else
                    pTipoRetorno = 8
                End If
            End If
        Else
            ' When a CID was given and its same-CID total stayed within 15 days, a second pass
            ' counts every row of the same query regardless of CID.
            If Trim(pCodCID) <> "" Then '07/11/2017: verifica 60 dias por causa da V3 para o desenvolvimento da Denúncia
                iQtdDias = VB6VariantMethods.DateDiff6("d", CDate(pDtIniAfastAtual), CDate(pDtFimAfastAtual), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                iDiasNeutros = iQtdDias
                ' The total and type are reset, so the first pass's sum is discarded and the
                ' second pass starts again from the current absence's days.
                pTipoRetorno = 0 'Verificação não encontrou Afast.Anterior com mesmo CID 
                oRST.Close()
                oRST = Nothing
                ' The query is re-executed because the first recordset was already walked to EOF
                ' or abandoned mid-loop.
                oRST = HSIS.BDConexao.Execute(sSQL, , 0)
                If oRST.EOF Then
                    CR_f77VerifAtestados = False
                    GoTo L7
                End If
L4:
                sReserva = "" & oRST.Fields("hafReserva").Value
                ' Any earlier absence in the window still open, with any CID, gives type 4 and
                ' forces the over-limit result.
                If Not VB6Methods.IsDate6(oRST.Fields("hafDataRetorno").Value) Then
                    'Entrar na demissão para analisar sem o mesmo CID:
                    pTipoRetorno = 4
                    iDiasNeutros = 999
                    GoTo L6
                End If
                iQtdDias = VB6VariantMethods.DateDiff6("d", oRST.Fields("hafDataInicioAfast").Value, oRST.Fields("hafDataRetorno").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                ' Unlike the first pass there is no per-row 15-day check, because a long row
                ' already pushes the sum over 15.
                iDiasNeutros = iDiasNeutros + iQtdDias
                oRST.MoveNext()
L5:
                If oRST.EOF Then
                    GoTo L6
                Else
                    GoTo L4
                End If
L6:
                ' Example: a 5-day current absence with CID, a same-CID earlier one of 10 days
                ' (15, within the limit in the first pass) and an unrelated 3-day one give 18
                ' here. The function returns True with type 9; at 15 or less it returns False.
                If iDiasNeutros > 15 Then
                    'Entrar na Workflow-Demissão (pelo campo pslRetornoAfast) opção: Com Desligamento:
                    CR_f77VerifAtestados = True
                    If pTipoRetorno = 0 Then
                        pTipoRetorno = 9
                    End If
                Else
                    CR_f77VerifAtestados = False
                    'Pode conceder novo Afast.Temp/licença
                End If
            End If
        End If
L7:
        ' Shared exit for every outcome and for the error path. The recordset is Nothing when the
        ' type 1 or type 2 branches jumped here.
        If oRST IsNot Nothing Then
            oRST.Close()
            oRST = Nothing
        End If

        Exit Function
L8:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Verifica Atestados", 1)
        Resume L7
    End Function

    Function CR_f77VagaQuadroVagasBuscaVagasAbertas(ByVal pCodEmpresa As String) As Boolean
        On Error GoTo L1
        Dim rsTemp As ADODB.Recordset
        Dim sSql As String
        Dim sRestr As String
        ' Restriction clause built from the caller's access rules for branch and unit columns. It
        ' is appended directly after the last WHERE condition, so it has to be empty or start with
        ' a connector.
        sRestr = CR_GetSqlAplRestricao(pCodEmpresa, "CES_QL_VAGA.NroFilial", "CES_QL_VAGA.CodLotacao", oModObj.CR_TipoRestricao)
        sSql = "SELECT "
        CR_f77VagaQuadroVagasBuscaVagasAbertas = False

        ' Maps the person-type placeholder in the restriction clause onto the vacancy table's
        ' column.
        sRestr = Replace(sRestr, "PESTIPOPESSOA", "CES_QL_VAGA.TipoPessoa")

        sSql = sSql & "RES_PROC_SELETIVO.pslCodEmpresa, RES_PROC_SELETIVO.pslCodProcSeletivo, RES_PROC_SELETIVO.pslStatus"
        sSql = sSql & ", RES_PROC_SELETIVO.pslCodProcSeletivo, CES_QL_REQUISICAO_PESSOAL.NroRequisicao, CES_QL_VAGA.NroVaga"
        sSql = sSql & ", CES_QL_VAGA.CodEmpresa, CES_QL_VAGA.NroFilial, CES_QL_VAGA.CodLotacao, CES_QL_VAGA.TipoPessoa"
        sSql = sSql & " FROM "
        sSql = sSql & "("
        ' Joins selection processes to requisitions by company and process code, and requisitions
        ' to vacancies by company and vacancy number.
        sSql = sSql & "RES_PROC_SELETIVO INNER JOIN CES_QL_REQUISICAO_PESSOAL ON RES_PROC_SELETIVO.pslCodProcSeletivo = CES_QL_REQUISICAO_PESSOAL.CodProcSeletivo"
        sSql = sSql & " AND RES_PROC_SELETIVO.pslCodEmpresa = CES_QL_REQUISICAO_PESSOAL.CodEmpresa"
        sSql = sSql & ") "
        sSql = sSql & "INNER JOIN CES_QL_VAGA ON CES_QL_REQUISICAO_PESSOAL.NroVaga = CES_QL_VAGA.NroVaga"
        sSql = sSql & " AND CES_QL_REQUISICAO_PESSOAL.CodEmpresa = CES_QL_VAGA.CodEmpresa"

        sSql = sSql & " WHERE CES_QL_VAGA.CodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        ' Only processes with status 0 and requisitions in situations 0, 1 or 2 count. The
        ' function returns True when at least one such row exists.
        sSql = sSql & " AND RES_PROC_SELETIVO.pslStatus = 0"
        sSql = sSql & " AND CES_QL_REQUISICAO_PESSOAL.Situacao IN (0,1,2)"
        sSql = sSql & sRestr
        rsTemp = HSIS.BDConexao.Execute(sSql, , 0)
        If rsTemp.EOF = False Then
            CR_f77VagaQuadroVagasBuscaVagasAbertas = True
        End If
L0:
        ' Reached on both normal and error exit. The Nothing test covers an Execute that failed
        ' before assigning the recordset.
        If rsTemp IsNot Nothing Then rsTemp.Close()
        rsTemp = Nothing
        Exit Function
L1:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "CR_f77VagaQuadroVagasBuscaVagasAbertas")
        CR_f77VagaQuadroVagasBuscaVagasAbertas = False
        Resume L0
    End Function

    Function CR_f77VagaQuadroVagasMarcaDesocupada(pCodEmpresa As String, pNroVaga As Integer) As Boolean
        On Error GoTo L1
        Dim strUpDate As String
        strUpDate = "UPDATE CES_QL_VAGA"
        ' True is set before the update runs, so the result is True even when no row matches the
        ' company and vacancy number. Only a runtime error returns False.
        CR_f77VagaQuadroVagasMarcaDesocupada = True

        strUpDate = strUpDate & " SET Ocupada = 0"
        strUpDate = strUpDate & " WHERE CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"
        strUpDate = strUpDate & " AND NroVaga=" & pNroVaga
        HSIS.BDConexao.Execute(strUpDate)
L0:
        Exit Function
L1:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "MarcaVagadesocupada")
        CR_f77VagaQuadroVagasMarcaDesocupada = False
        Resume L0
    End Function
    Function CR_f77VagaQuadroVagasMarcaOcupada(pCodEmpresa As String, pNroVaga As Integer) As Boolean
        On Error GoTo L1
        Dim strUpDate As String
        strUpDate = "UPDATE CES_QL_VAGA"
        ' Same as the unoccupied marker but sets Ocupada to 1; a missing row still returns True.
        CR_f77VagaQuadroVagasMarcaOcupada = True

        strUpDate = strUpDate & " SET Ocupada = 1"
        strUpDate = strUpDate & " WHERE CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"
        strUpDate = strUpDate & " AND NroVaga=" & pNroVaga
        HSIS.BDConexao.Execute(strUpDate)
L0:
        Exit Function
L1:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "MarcaVagaOcupada")
        CR_f77VagaQuadroVagasMarcaOcupada = False
        Resume L0
    End Function
    Function CR_f77VagaQuadroVagasRequisAprov(pCodEmpresa As String) As Boolean
        On Error GoTo L1
        Dim oRst As ADODB.Recordset
        Dim strSelect As String

        strSelect = "SELECT * FROM CES_QL_REQUISICAO_PESSOAL"
        CR_f77VagaQuadroVagasRequisAprov = False

        strSelect = strSelect & " WHERE CodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        ' Returns True if the company has any requisition in situation 1, without reading its
        ' fields.
        strSelect = strSelect & " AND Situacao = 1"

        oRst = HSIS.BDConexao.Execute(strSelect, , 0)
        If oRst.EOF = False Then
            CR_f77VagaQuadroVagasRequisAprov = True
        End If
L0:
        If oRst IsNot Nothing Then oRst.Close()
        oRst = Nothing
        Exit Function
L1:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "PesquisaRequisiçõesAprovadas")
        CR_f77VagaQuadroVagasRequisAprov = False
        Resume L0
    End Function
    Function CR_f77VagaQuadroVagasSetaOcupante(pCodEmpresa As String, pNroVaga As Integer, pCodPessoa As Integer, pDataOcupacao As String, Optional ByRef pNroRequisicao As Integer = 0) As Boolean
        Dim oRst As ADODB.Recordset
        Dim strSelect As String
        Dim vCompet As Integer

        On Error GoTo L1

        ' An invalid occupation date is replaced by today's date, so the competence below is
        ' always computable.
        If Not IsDate(pDataOcupacao) Then pDataOcupacao = VB6Methods.Format6(Today, "dd/MM/yyyy", 0, 0)

        strSelect = "SELECT * FROM CES_QL_VAGA_OCUPACAO"
        ' Competence is the year followed by the two-digit month, concatenated and converted to
        ' Integer, so it equals year*100 + month and month 7 ends in 07.
        vCompet = Year(pDataOcupacao) & VB6Methods.Format6(Month(pDataOcupacao), "0#", 0, 0)
        CR_f77VagaQuadroVagasSetaOcupante = True

        strSelect = strSelect & " WHERE CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"
        strSelect = strSelect & " AND NroVaga=" & pNroVaga
        strSelect = strSelect & " AND Competencia=" & vCompet
        strSelect = strSelect & " AND CodPessoa=" & pCodPessoa
        ' For this customization the requisition number also identifies the occupancy row. A zero
        ' vacancy or requisition number exits with True and writes nothing.
        If HSIS.CustomID = "CST0085" Then
            strSelect = strSelect & " AND NroRequisicao=" & pNroRequisicao
            If pNroVaga = 0 Or pNroRequisicao = 0 Then
                Exit Function
            End If
        End If
        oRst = HSIS.BDConexao.Execute(strSelect, , 0)
        ' No occupancy row for this company, vacancy, competence and person: insert one. Otherwise
        ' only its DataOcupacao is updated, so repeated calls in a month don't duplicate rows.
        If oRst.EOF Then
            strSelect = "INSERT INTO  CES_QL_VAGA_OCUPACAO"
            strSelect = strSelect & "("
            strSelect = strSelect & "CodEmpresa"
            strSelect = strSelect & ",NroVaga"
            strSelect = strSelect & ",Competencia"
            strSelect = strSelect & ",CodPessoa"
            strSelect = strSelect & ",DataOcupacao"
            If HSIS.CustomID = "CST0085" Then strSelect = strSelect & ",NroRequisicao"
            strSelect = strSelect & ")"
            strSelect = strSelect & " VALUES "
            strSelect = strSelect & "("
            strSelect = strSelect & "'" & Replace(pCodEmpresa, "'", "''") & "',"
            strSelect = strSelect & pNroVaga & ","
            strSelect = strSelect & vCompet & ","
            strSelect = strSelect & pCodPessoa & ","
            ' Date literal formatted for the database type in mvarTipoBanco.
            strSelect = strSelect & oLib.CR_FormatDataEdit(pDataOcupacao, mvarTipoBanco, "")
            If HSIS.CustomID = "CST0085" Then strSelect = strSelect & "," & pNroRequisicao
            strSelect = strSelect & ")"
        Else
            strSelect = "UPDATE CES_QL_VAGA_OCUPACAO"
            strSelect = strSelect & " SET DataOcupacao = " & oLib.CR_FormatDataEdit(pDataOcupacao, mvarTipoBanco, "")

            strSelect = strSelect & " WHERE CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"
            strSelect = strSelect & " AND NroVaga=" & pNroVaga
            strSelect = strSelect & " AND Competencia=" & vCompet
            strSelect = strSelect & " AND CodPessoa=" & pCodPessoa
            If HSIS.CustomID = "CST0085" Then strSelect = strSelect & " AND NroRequisicao=" & pNroRequisicao
        End If

        HSIS.BDConexao.Execute(strSelect)
        ' After the occupancy write, a positive requisition number moves that requisition to
        ' situation 3 in every configuration, not only under the customization.
        If pNroRequisicao > 0 Then
            strSelect = "UPDATE CES_QL_REQUISICAO_PESSOAL"
            strSelect = strSelect & " SET Situacao = 3"
            strSelect = strSelect & " WHERE CodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            strSelect = strSelect & " AND NroRequisicao = " & pNroRequisicao
            HSIS.BDConexao.Execute(strSelect)
        End If
L0:

        If oRst IsNot Nothing Then oRst.Close()
        oRst = Nothing
        Exit Function
L1:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "SetaOcupante")
        CR_f77VagaQuadroVagasSetaOcupante = False
        Resume L0
    End Function
    Function CR_f77VagaQuadroVagasTotal(pCodEmpresa As String, pNroFilial As Short, pCodLotacao As String, pTipoPessoa As String, pCodcargo As String, pCompet As Integer, ByRef pTotVaga As Integer) As Boolean
        Dim oRst As ADODB.Recordset
        Dim strSelect As String
        On Error GoTo L1

        ' Counts vacancies joined to EMPRESA_DESCRITOR on company code and on the company codes
        ' used for units and roles.
        strSelect = "SELECT Count (NroVaga) as Tot FROM CES_QL_VAGA, EMPRESA_DESCRITOR"
        CR_f77VagaQuadroVagasTotal = True
        pTotVaga = 0

        strSelect = strSelect & " WHERE CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"
        strSelect = strSelect & " AND CodEmpresa = dcrCodEmpresa"
        strSelect = strSelect & " AND NroFilial=" & pNroFilial
        strSelect = strSelect & " AND CodEmpLotacao= dcrCodEmpLotac"
        strSelect = strSelect & " AND CodLotacao='" & Replace(pCodLotacao, "'", "''") & "'"
        strSelect = strSelect & " AND TipoPessoa='" & Replace(pTipoPessoa, "'", "''") & "'"
        strSelect = strSelect & " AND CodEmpCargo= dcrCodEmpCargo"
        strSelect = strSelect & " AND CodCargo='" & Replace(pCodcargo, "'", "''") & "'"
        ' A vacancy created at competence C and disabled at D is counted for every pCompet with C
        ' <= pCompet < D. An enabled one is counted from C onward.
        strSelect = strSelect & " AND CompetenciaCriacao <= " & pCompet
        strSelect = strSelect & " AND (Desabilitada = 0"
        strSelect = strSelect & " OR CompetDesabilitacao > " & pCompet & ")"
        oRst = HSIS.BDConexao.Execute(strSelect, , 0)
        ' A COUNT without GROUP BY yields one row even when nothing matches, so pTotVaga is
        ' normally set, possibly to 0, and the True result stands.
        If oRst.EOF Then
            CR_f77VagaQuadroVagasTotal = False
        Else
            pTotVaga = oRst.Fields("Tot").Value
        End If
L0:
        If Not oRst Is Nothing Then oRst.Close()
        oRst = Nothing
        Exit Function
L1:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "BuscaTotalVagas")
        CR_f77VagaQuadroVagasTotal = False
        Resume L0
    End Function

    Function CR_f77VagaQuadroVagasVerifVaga(pCodEmpresa As String, pNroFilial As Short, pCodLotacao As String, pTipoPessoa As String, pCodcargo As String, ByRef pNroVaga As Integer, ByRef pNroVagasLivres As Integer) As Boolean
        Dim oRst As ADODB.Recordset
        Dim strSelect As String
        Dim iContVagLivr As Short

        On Error GoTo L1
        strSelect = "SELECT * FROM CES_QL_VAGA, EMPRESA_DESCRITOR"
        CR_f77VagaQuadroVagasVerifVaga = True
        strSelect = strSelect & " WHERE CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"
        strSelect = strSelect & " AND CodEmpresa = dcrCodEmpresa"
        strSelect = strSelect & " AND NroFilial=" & pNroFilial
        strSelect = strSelect & " AND CodEmpLotacao= dcrCodEmpLotac"
        strSelect = strSelect & " AND CodLotacao='" & Replace(pCodLotacao, "'", "''") & "'"
        strSelect = strSelect & " AND TipoPessoa='" & Replace(pTipoPessoa, "'", "''") & "'"
        strSelect = strSelect & " AND CodEmpCargo= dcrCodEmpCargo"
        strSelect = strSelect & " AND CodCargo='" & Replace(pCodcargo, "'", "''") & "'"
        ' Only enabled, unoccupied vacancies matching branch, unit, person type and role are
        ' listed.
        strSelect = strSelect & " AND Desabilitada = 0"
        strSelect = strSelect & " AND Ocupada = 0"
        oRst = HSIS.BDConexao.Execute(strSelect, , 0)
        ' With no free vacancy the function returns False and leaves pNroVaga and pNroVagasLivres
        ' as the caller passed them.
        If oRst.EOF = True Then
            CR_f77VagaQuadroVagasVerifVaga = False
        Else
            ' Conta vagas livres
            iContVagLivr = 0
            ' Counts every free row. pNroVaga keeps the last row read, and with no ORDER BY that
            ' row depends on the database's return order.
            While oRst.EOF = False
                iContVagLivr = iContVagLivr + 1
                pNroVaga = oRst.Fields("NroVaga").Value
                oRst.MoveNext()
            End While
            pNroVagasLivres = iContVagLivr
        End If
L0:
        If oRst IsNot Nothing Then oRst.Close()
        oRst = Nothing
        Exit Function
L1:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "VerificaVagaLivre")
        CR_f77VagaQuadroVagasVerifVaga = False
        Resume L0
    End Function

    Function CR_f77VagaQuadroVagasVerifVagaEspecifica(pCodEmpresa As String, pNroFilial As Short, pCodLotacao As String, pTipoPessoa As String, pCodcargo As String, pNroVaga As Integer) As Boolean
        Dim oRst As ADODB.Recordset
        Dim strSelect As String
        On Error GoTo L1
        strSelect = "SELECT * FROM CES_QL_VAGA, EMPRESA_DESCRITOR"
        CR_f77VagaQuadroVagasVerifVagaEspecifica = True
        strSelect = strSelect & " WHERE CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"
        strSelect = strSelect & " AND CodEmpresa = dcrCodEmpresa"
        ' Checks that the given vacancy number exists with these attributes. Occupied and disabled
        ' vacancies are not filtered out, so True does not mean the vacancy is free.
        strSelect = strSelect & " AND NroVaga=" & pNroVaga
        strSelect = strSelect & " AND NroFilial=" & pNroFilial
        strSelect = strSelect & " AND CodEmpLotacao= dcrCodEmpLotac"
        strSelect = strSelect & " AND CodLotacao='" & Replace(pCodLotacao, "'", "''") & "'"
        strSelect = strSelect & " AND TipoPessoa='" & Replace(pTipoPessoa, "'", "''") & "'"
        strSelect = strSelect & " AND CodEmpCargo= dcrCodEmpCargo"
        strSelect = strSelect & " AND CodCargo='" & Replace(pCodcargo, "'", "''") & "'"
        oRst = HSIS.BDConexao.Execute(strSelect, , 0)
        If oRst.EOF = True Then
            CR_f77VagaQuadroVagasVerifVagaEspecifica = False
        End If
L0:
        If oRst IsNot Nothing Then oRst.Close()
        oRst = Nothing
        Exit Function
L1:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "VerificaVagaEspecífica")
        CR_f77VagaQuadroVagasVerifVagaEspecifica = False
        Resume L0
    End Function

End Class
