' Reads and updates personnel data through the shared HSIS.BDConexao connection: requisitions tied
' to a person's candidacies, the latest entry movement into a company, branch or lotação, a user's
' previous access, selection-process vacancy counters, whether a position exists, and the history
' of database versions and extra update services. Each function builds a SQL string, doubling
' single quotes in text arguments, runs it, and reports through its return value and ByRef
' parameters. Every function leaves through the Final label, which closes the open recordset, and
' its error handler sets a failure value and resumes there. The three transfer lookups first let
' oErr.CR_TrataErros decide whether to retry the failing statement (4) or skip it (5).
Partial Class o77CRLib

    ''' <summary>
    ''' Reports how many requisitions and distinct selection processes match the person's
    ''' candidacies in the company, plus the requisition, vacancy and process of the last row read.
    ''' Only candidacies with status 0 or 1, processes flagged pslVincRequisVaga = 1 and
    ''' requisitions with Situacao = 2 count. Returns True when at least one row matches. On no
    ''' match or on error the two count parameters keep whatever the caller passed in.
    ''' </summary>
    Public Function CR_f77BuscaRequisicao(pCodEmpresa As String, pCodPessoa As Integer, ByRef pNroRequisicoes As Short, ByRef pNroRequisicao As Integer, ByRef pNroVaga As Integer, ByRef pNroProcessos As Short, ByRef pCodProcesso As String) As Boolean

        Dim sSql As String = "SELECT * FROM RES_PROC_CANDIDATO, RES_PROC_SELETIVO, RES_PROC_SELETIVO_REQUIS,"
        Dim rs As ADODB.Recordset
        Dim nReq As Short = 0
        Dim sProcessos As String = ""
        Dim nProcessos As Short = 0

        On Error GoTo Erro_Rotina

        CR_f77BuscaRequisicao = False
        ' Cleared up front so a caller sees an empty process code when nothing matches or an error
        ' occurs.
        pCodProcesso = ""

        sSql = sSql & " CES_QL_REQUISICAO_PESSOAL"
        sSql = sSql & " WHERE cnpCodPessoa = " & pCodPessoa
        sSql = sSql & " AND cnpCodProcesso = pslCodProcSeletivo"
        sSql = sSql & " AND pslCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND pslCodEmpresa = psrCodEmpresa"
        sSql = sSql & " AND pslCodProcSeletivo = psrCodProcSeletivo"
        sSql = sSql & " AND psrCodEmpresa = CodEmpresa"
        sSql = sSql & " AND psrNroRequisicao = NroRequisicao"
        sSql = sSql & " AND (cnpStatus = 0 OR cnpStatus = 1)"
        sSql = sSql & " AND pslVincRequisVaga = 1"
        sSql = sSql & " AND Situacao = 2"
        ' Sorting by process first is what lets the loop count distinct processes by watching for
        ' a change of code.
        sSql = sSql & " ORDER BY psrCodProcSeletivo, psrNroRequisicao ASC"

        rs = HSIS.BDConexao.Execute(sSql)

        If rs.EOF Then
            CR_f77BuscaRequisicao = False
        Else
            CR_f77BuscaRequisicao = True
            Do While Not rs.EOF
                nReq = nReq + 1
                ' Rows of one process arrive together, so each change of code is a new process.
                ' Example: rows (P1,10), (P1,11), (P2,5) give nReq 3 and nProcessos 2, and leave
                ' P2 and 5 in the outputs.
                If rs("psrCodProcSeletivo").Value <> sProcessos Then
                    nProcessos = nProcessos + 1
                    sProcessos = rs("psrCodProcSeletivo").Value
                End If
                ' Overwritten on every row, so after the loop these hold the values of the last
                ' row in sort order.
                pNroRequisicao = rs("psrNroRequisicao").Value
                pNroVaga = rs("NroVaga").Value
                pCodProcesso = rs("psrCodProcSeletivo").Value
                rs.MoveNext()
            Loop
            pNroRequisicoes = nReq
            pNroProcessos = nProcessos
        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        CR_f77BuscaRequisicao = False
        Resume Final


    End Function
    ''' <summary>
    ''' Classifies the person's most recent entry movement at the company and branch on or before
    ''' the reference date: 1 when there is none, 2 when it is a transfer entry (TE), 3 when it is
    ''' CE, FE or IE, and -1 on an unhandled error. pDataEntrada receives the movement date for 2
    ''' and 3 and is empty otherwise.
    ''' </summary>
    Public Function CR_f77BuscaTransfEntrada(pCodEmpresa As String, pNroFilial As Short, pCodPessoa As Integer, pDataReferencia As String, ByRef pDataEntrada As String) As Short

        Dim sSql As String = ""

        On Error GoTo Erro_Rotina

        sSql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa = " & pCodPessoa
        sSql = sSql & " AND hmvCodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND hmvnrofilial =" & pNroFilial
        sSql = sSql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        sSql = sSql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
        sSql = sSql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(pDataReferencia, HSIS.BDClasse)
        ' Descending date order puts the latest qualifying movement in the first row, which is the
        ' only row examined.
        sSql = sSql & " ORDER BY hmvDataMovimentacao DESC"

        Dim rs As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)
        If rs.EOF Then
            CR_f77BuscaTransfEntrada = 1
            pDataEntrada = ""
        Else
            If rs("hmvTipoMovimentacao").Value = "TE" Then
                CR_f77BuscaTransfEntrada = 2
                pDataEntrada = rs("hmvDataMovimentacao").Value
            ElseIf rs("hmvTipoMovimentacao").Value = "IE" Or _
                    rs("hmvTipoMovimentacao").Value = "FE" Or _
                    rs("hmvTipoMovimentacao").Value = "CE" Then
                CR_f77BuscaTransfEntrada = 3
                pDataEntrada = rs("hmvDataMovimentacao").Value
            Else
                CR_f77BuscaTransfEntrada = 1
                pDataEntrada = ""
            End If

        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        sSql = ""

        Exit Function

Erro_Rotina:
        ' A handler result of 4 re-runs the failing statement and 5 continues after it; any other
        ' result falls through to return -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "BuscaTransferênciaEntrada")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        CR_f77BuscaTransfEntrada = -1
        Resume Final

    End Function
    ''' <summary>
    ''' Company-wide variant without a branch filter. It returns 2 when the latest entry movement on
    ''' or before the reference date follows an exit (CS, FS, IS or TS) from a different company on
    ''' or before that entry date, and 1 when no entry exists. Without such an exit it still returns
    ''' 2 when the caller passes admission type 2 and a bond start date equal to the entry date;
    ''' otherwise it returns 1. Errors return -1.
    ''' </summary>
    Public Function CR_f77BuscaTransfEntradaEmpresa(pCodEmpresa As String, pNroFilial As Short, pCodPessoa As Integer,
                                                    pDataReferencia As String, ByRef pDataEntrada As String,
                                                    Optional pESTpAdmissao As Short = 0, Optional pESInicioVinculo As String = "") As Short

        ' Starts as Nothing so the cleanup can test it even when the second query never runs.
        Dim rs2 As ADODB.Recordset = Nothing
        Dim sSql As String = ""

        On Error GoTo Erro_Rotina

        ' A bond start that is not a valid date is blanked, so the later date comparison cannot
        ' succeed with it.
        If Not VBLibrary.VB6Methods.IsDate6(pESInicioVinculo) Then
            pESInicioVinculo = ""
        End If

        sSql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa = " & pCodPessoa
        sSql = sSql & " AND hmvCodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        sSql = sSql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
        sSql = sSql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(pDataReferencia, HSIS.BDClasse)
        sSql = sSql & " ORDER BY hmvDataMovimentacao DESC"

        Dim rs As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)
        If rs.EOF Then
            CR_f77BuscaTransfEntradaEmpresa = 1
            pDataEntrada = ""
        Else

            sSql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa = " & pCodPessoa
            sSql = sSql & " AND hmvCodEmpresa <>'" & Replace(pCodEmpresa, "'", "''") & "'"
            sSql = sSql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
            sSql = sSql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
            ' The cutoff for exits elsewhere is the date of the entry just found, not the caller's
            ' reference date.
            sSql = sSql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(rs("hmvDataMovimentacao").Value, HSIS.BDClasse)
            sSql = sSql & " ORDER BY hmvDataMovimentacao DESC"

            rs2 = HSIS.BDConexao.Execute(sSql)
            If rs2.EOF Then
                ' With no recorded exit elsewhere, the caller's admission data is the only
                ' remaining way to treat the entry as a transfer.
                If pESTpAdmissao = 2 Then '2- Transferência
                    If IsDate(pESInicioVinculo) Then
                        If rs("hmvDataMovimentacao").Value = pESInicioVinculo Then
                            CR_f77BuscaTransfEntradaEmpresa = 2
                            pDataEntrada = rs("hmvDataMovimentacao").Value
                        Else
                            CR_f77BuscaTransfEntradaEmpresa = 1
                            pDataEntrada = ""
                        End If
                    Else
                        CR_f77BuscaTransfEntradaEmpresa = 1
                        pDataEntrada = ""
                    End If
                Else
                    CR_f77BuscaTransfEntradaEmpresa = 1
                    pDataEntrada = ""
                End If
            Else
                ' Any entry type qualifies here; only the existence of an earlier exit from
                ' another company matters.
                CR_f77BuscaTransfEntradaEmpresa = 2
                pDataEntrada = rs("hmvDataMovimentacao").Value
            End If

        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        If Not rs2 Is Nothing Then
            rs2.Close()
        End If
        rs2 = Nothing

        sSql = ""

        Exit Function

Erro_Rotina:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "CR_f77BuscaTransfEntradaEmpresa")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        CR_f77BuscaTransfEntradaEmpresa = -1
        Resume Final
        Resume

    End Function
    ''' <summary>
    ''' Returns in pDataEntrada the latest date the person entered the given lotação at the company
    ''' and branch, on or before the reference date, or an empty string when none exists. The
    ''' function value is only assigned on error (-1), so a successful call returns the Short
    ''' default of 0.
    ''' </summary>
    Public Function CR_f77BuscaTransfEntradaLotacao(pCodEmpresa As String, pNroFilial As Short, pCodLotacao As String, pCodPessoa As Integer, pDataReferencia As String, ByRef pDataEntrada As String) As Short

        Dim sSql As String = ""

        On Error GoTo Erro_Rotina

        pDataEntrada = ""

        sSql = "SELECT hltDataEntrada FROM HIST_LOTACAO "
        sSql = sSql & " WHERE "
        sSql = sSql & " hltCodPessoa = " & pCodPessoa
        sSql = sSql & " AND hltCodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND hltNroFilial =" & pNroFilial
        sSql = sSql & " AND hltCodLotacao ='" & Replace(pCodLotacao, "'", "''") & "'"
        sSql = sSql & " AND hltDataEntrada <= " & oLib.CR_FormatData(pDataReferencia, HSIS.BDClasse)
        sSql = sSql & " ORDER BY hltDataEntrada DESC"

        Dim rs As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)
        If Not rs.EOF Then
            pDataEntrada = rs("hltDataEntrada").Value
        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        sSql = ""

        Exit Function

Erro_Rotina:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "BuscaTransferênciaEntradaLotação")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        CR_f77BuscaTransfEntradaLotacao = -1
        Resume Final

    End Function
    ''' <summary>
    ''' Loads the previous access date, time, workstation and failed-attempt count of a user, from
    ''' SIS_ADMIN when HSIS.SysAdmin is set and from SIS_USUARIO otherwise. Returns True when the
    ''' query runs, even if no row matches (outputs stay empty), and False when SQL translation
    ''' fails or an error occurs.
    ''' </summary>
    Public Function CR_f77BuscaUltimoAcesso(pUsrCod As String, ByRef pData As String, ByRef pHora As String, ByRef pEstacao As String, ByRef pNroTentativas As String) As Boolean

        Dim sSql As String = ""
        Dim rs As ADODB.Recordset
        Dim i As Short

        On Error GoTo Erro_Rotina

        CR_f77BuscaUltimoAcesso = False
        pData = ""
        pHora = ""
        pEstacao = ""
        pNroTentativas = ""

        If HSIS.SysAdmin Then
            ' The upper-cased code sits inside a $[...] marker that oSQL.CR_Traduz converts; the
            ' query only runs when that translation succeeds.
            sSql = "SELECT * FROM SIS_ADMIN WHERE UserID = $[" & UCase$(pUsrCod) & "]"
        Else
            sSql = "SELECT * FROM SIS_USUARIO WHERE Codigo = $[" & UCase$(pUsrCod) & "]"
        End If

        With oSQL
            If .CR_Traduz(sSql, False) Then
                rs = HSIS.BDConexao.Execute(.CR_SQLGerado)
            Else
                ' On translation failure error 1019 is shown with the translator's message and the
                ' function returns False.
                i = oErr.CR_ExibeErros(1019, .CR_MsgErro, 16, "Tradução Sql", 0)
                GoTo Final
            End If
        End With

        If Not rs.EOF Then
            pData = "" & rs("DataAcessoAnt").Value
            pHora = "" & rs("HoraAcessoAnt").Value
            pEstacao = "" & rs("EstacaoAcessoAnt").Value
            ' The attempt count is checked for DBNull explicitly before assignment.
            If IsDBNull(rs("TentativasSemSucessoAnt").Value) Then
                pNroTentativas = ""
            Else
                pNroTentativas = rs("TentativasSemSucessoAnt").Value
            End If
        End If

        CR_f77BuscaUltimoAcesso = True

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Senha Usuário")
        CR_f77BuscaUltimoAcesso = False
        Resume Final

    End Function

    ''' <summary>
    ''' Adds one to the process's count of vacancies held by pre-admitted candidates; a null count
    ''' is treated as 0, so null becomes 1 and 3 becomes 4. Returns True even when the process does
    ''' not exist and False only on error. The stored count is read and written back in two separate
    ''' statements.
    ''' </summary>
    Public Function CR_f77CandAdmAprovProcSeletivo(pCodPessoa As Integer, pCodProcSeletivo As String) As Boolean

        Dim sSql As String = "SELECT * FROM RES_PROC_SELETIVO"
        Dim rs As ADODB.Recordset
        Dim nVagasDispCPreAdm As Short

        On Error GoTo Erro_Rotina

        CR_f77CandAdmAprovProcSeletivo = True

        sSql = sSql & " WHERE pslCodProcSeletivo = '" & Replace(pCodProcSeletivo, "'", "''") & "'"

        rs = HSIS.BDConexao.Execute(sSql)

        If Not rs.EOF Then

            If IsDBNull(rs("pslVagasDispCPreAdm").Value) Then
                nVagasDispCPreAdm = 0
            Else
                nVagasDispCPreAdm = rs("pslVagasDispCPreAdm").Value
            End If
            nVagasDispCPreAdm = nVagasDispCPreAdm + 1

            sSql = "UPDATE RES_PROC_SELETIVO"
            sSql = sSql & " SET pslVagasDispCPreAdm=" & nVagasDispCPreAdm
            sSql = sSql & " WHERE pslCodProcSeletivo='" & Replace(pCodProcSeletivo, "'", "''") & "'"

            HSIS.BDConexao.Execute(sSql)

        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        CR_f77CandAdmAprovProcSeletivo = False
        Resume Final

    End Function
    ''' <summary>
    ''' Records the admission of a candidate in the selection process linked to the person: admitted
    ''' count plus one, available count recomputed as total minus admitted, pre-admission count
    ''' minus one. Example: total 10, admitted 3, pre-admitted 2 stores admitted 4, available 6,
    ''' pre-admitted 1. Null counters read as 0. Returns True when the person or process is missing,
    ''' False only on error.
    ''' </summary>
    Public Function CR_f77CandAdmProcSeletivo(pCodPessoa As Integer) As Boolean

        Dim sSql As String = "SELECT pcaCodProcSeletivo FROM PESSOA_CANDIDATO"
        Dim rs As ADODB.Recordset
        Dim sCodProcSeletivo As String = ""
        Dim nQtdeDisponivel As Short
        Dim nTotalVagas As Short
        Dim nVagasAdmitidas As Short
        Dim nVagasDispCPreAdm As Short

        On Error GoTo Erro_Rotina

        CR_f77CandAdmProcSeletivo = True

        sSql = sSql & " WHERE pcaCodPessoa = " & pCodPessoa

        rs = HSIS.BDConexao.Execute(sSql)

        If Not rs.EOF Then
            If Not IsDBNull(rs("pcaCodProcSeletivo").Value) Then
                sCodProcSeletivo = rs("pcaCodProcSeletivo").Value
                sSql = "SELECT * FROM RES_PROC_SELETIVO"
                sSql = sSql & " WHERE pslCodProcSeletivo = '" & Replace(sCodProcSeletivo, "'", "''") & "'"

                ' The first recordset is closed before the variable is reused, because Final only
                ' closes whatever rs holds at exit.
                rs.Close()
                rs = Nothing
                rs = HSIS.BDConexao.Execute(sSql)

                If Not rs.EOF Then
                    If IsDBNull(rs("pslTotalVagas").Value) Then
                        nTotalVagas = 0
                    Else
                        nTotalVagas = rs("pslTotalVagas").Value
                    End If
                    If IsDBNull(rs("pslVagasAdmitidas").Value) Then
                        nVagasAdmitidas = 0
                    Else
                        nVagasAdmitidas = rs("pslVagasAdmitidas").Value
                    End If
                    If IsDBNull(rs("pslVagasDispCPreAdm").Value) Then
                        nVagasDispCPreAdm = 0
                    Else
                        nVagasDispCPreAdm = rs("pslVagasDispCPreAdm").Value
                    End If

                    nVagasAdmitidas = nVagasAdmitidas + 1
                    ' Available is derived from the total, not decremented, so it tracks the
                    ' stored total even if the earlier available value differed.
                    nQtdeDisponivel = nTotalVagas - nVagasAdmitidas
                    nVagasDispCPreAdm = nVagasDispCPreAdm - 1

                    sSql = "UPDATE RES_PROC_SELETIVO"
                    sSql = sSql & " SET pslVagasAdmitidas=" & nVagasAdmitidas & ","
                    sSql = sSql & " pslQtdeDisponivel=" & nQtdeDisponivel & ","
                    sSql = sSql & " pslVagasDispCPreAdm=" & nVagasDispCPreAdm
                    sSql = sSql & " WHERE pslCodProcSeletivo='" & Replace(sCodProcSeletivo, "'", "''") & "'"

                    HSIS.BDConexao.Execute(sSql)

                End If
            End If
        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        CR_f77CandAdmProcSeletivo = False
        Resume Final

    End Function
    ''' <summary>
    ''' Counts external enrollments flagged as candidates whose candidacy in the process has an
    ''' approved admission date. Returns 0 when nothing matches or on error.
    ''' </summary>
    Public Function CR_f77CandPreAdmProcSeletivo(pCodProcSeletivo As String) As Short

        Dim sSql As String = "SELECT Count(mteCodPessoa) AS NRC FROM MATRICULA_EXTERNA, PESSOA_CANDIDATO"
        Dim rs As ADODB.Recordset

        On Error GoTo Erro_Rotina

        CR_f77CandPreAdmProcSeletivo = 0
        sSql = sSql & " WHERE mteCodPessoa = pcaCodPessoa"
        sSql = sSql & " AND mteCandidato = 1"
        sSql = sSql & " AND pcaCodProcSeletivo = '" & Replace(pCodProcSeletivo, "'", "''") & "'"
        sSql = sSql & " AND pcaDataAdmAprovada  Is Not Null"

        rs = HSIS.BDConexao.Execute(sSql)

        If rs.EOF Then
            CR_f77CandPreAdmProcSeletivo = 0
        ElseIf rs("NRC").Value = 0 Then
            CR_f77CandPreAdmProcSeletivo = 0
        Else
            CR_f77CandPreAdmProcSeletivo = rs("NRC").Value
        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        CR_f77CandPreAdmProcSeletivo = 0
        Resume Final

    End Function
    ''' <summary>
    ''' Same count as the pre-admission query, but limited to candidacies with pcaSituacao = 0
    ''' instead of an approved admission date. Returns 0 when nothing matches or on error.
    ''' </summary>
    Public Function CR_f77CandProcSeletivo(pCodProcSeletivo As String) As Short

        Dim sSql As String = "SELECT Count(mteCodPessoa) AS NRC FROM MATRICULA_EXTERNA, PESSOA_CANDIDATO"
        Dim rs As ADODB.Recordset

        On Error GoTo Erro_Rotina

        CR_f77CandProcSeletivo = 0
        sSql = sSql & " WHERE mteCodPessoa = pcaCodPessoa"
        sSql = sSql & " AND mteCandidato = 1"
        sSql = sSql & " AND pcaCodProcSeletivo = '" & Replace(pCodProcSeletivo, "'", "''") & "'"
        sSql = sSql & " AND pcaSituacao = 0"

        rs = HSIS.BDConexao.Execute(sSql)

        If rs.EOF Then
            CR_f77CandProcSeletivo = 0
        ElseIf rs("NRC").Value = 0 Then
            CR_f77CandProcSeletivo = 0
        Else
            CR_f77CandProcSeletivo = rs("NRC").Value
        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        CR_f77CandProcSeletivo = 0
        Resume Final

    End Function
    ''' <summary>
    ''' True when the position code exists for the company in CES_CARGO. An error also returns
    ''' False, so the caller cannot tell it apart from a missing position.
    ''' </summary>
    Public Function CR_f77CargoHabilitado(pEmp As String, pCodcargo As String) As Boolean

        Dim sSql As String = "SELECT CodCargo FROM CES_CARGO" _
                & " WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "' " _
                & " AND CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"
        Dim rs As ADODB.Recordset

        On Error GoTo Erro_Rotina

        rs = HSIS.BDConexao.Execute(sSql)

        If rs.EOF Then
            CR_f77CargoHabilitado = False
        Else
            CR_f77CargoHabilitado = True
        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        CR_f77CargoHabilitado = False
        Resume Final

    End Function
    ''' <summary>
    ''' Fills pvtDbVersao with one display line per recorded database version, ordered by generation
    ''' date and then version. Returns True only when at least one row exists.
    ''' </summary>
    Public Function CR_f77CarregaDBVersao(ByRef pvtDbVersao() As String) As Boolean

        ' Função para carregar um array com todas versões que o BD já passou

        Dim sSql As String = "SELECT * FROM DB_VERSAO ORDER BY dbvDataGeracao ASC, dbvVersao ASC"
        Dim rs As ADODB.Recordset
        Dim nCont As Short
        Dim i As Short

        Dim sVer As String
        Dim sVerStr As String = ""
        Dim sDataGer As String = ""

        On Error GoTo Erro_Rotina

        rs = HSIS.BDConexao.Execute(sSql)
        nCont = 0
        CR_f77CarregaDBVersao = False
        ' Index 0 is always left empty; entries occupy 1 to n, so n equals the array's upper
        ' bound.
        ReDim pvtDbVersao(0)

        If Not rs.EOF Then
            Do While Not rs.EOF
                nCont = nCont + 1
                ReDim Preserve pvtDbVersao(nCont)

                sVerStr = "" & rs("dbvVersao").Value
                sDataGer = VBLibrary.VB6Methods.Format6("" & rs("dbvDataGeracao").Value, "dd/mm/yyyy", 0, 0)
                ' The text before SP, or the whole string when there is no SP, is treated as the
                ' version number.
                i = InStr(sVerStr, "SP")
                If i = 0 Then i = Len(sVerStr) + 1
                ' The dotted form appears only when more than four characters precede SP. Example:
                ' "1234SP5" gives "1.2.34(SP5)"; "12345" gives "1.2.34()"; "12SP3" gives just
                ' "(SP3)". The generation date formatted dd/mm/yyyy follows " - ".
                If i > 4 Then sVer = Left$(sVerStr, 1) & "." & Mid$(sVerStr, 2, 1) & "." & Mid$(sVerStr, 3, 2) Else sVer = ""
                sVer = sVer & "(" & Mid$(sVerStr, i) & ") - " & sDataGer

                ' Array com as versões
                pvtDbVersao(nCont) = sVer

                rs.MoveNext()
            Loop

            CR_f77CarregaDBVersao = True

        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        CR_f77CarregaDBVersao = False
        Resume Final

    End Function
    ''' <summary>
    ''' Fills the array with one line per extra update service run, ordered by version and service
    ''' number. Each line holds the version, " - ", the service number and the run date formatted
    ''' dd/mm/yyyy. Index 0 is left empty, and the function returns True only when at least one row
    ''' exists.
    ''' </summary>
    Public Function CR_f77CarregaServAtlAdic(ByRef pvtDbVersao() As String) As Boolean

        ' Função para carregar um array com todos Serviços extras de atualização executados

        Dim sSql As String = "SELECT * FROM SIS_CONTROLE_SERVICO ORDER BY Versao ASC, NroServico ASC"
        Dim rs As ADODB.Recordset
        Dim nCont As Short

        Dim sVer As String = ""

        On Error GoTo Erro_Rotina

        rs = HSIS.BDConexao.Execute(sSql)
        nCont = 0
        CR_f77CarregaServAtlAdic = False
        ' Resetting to a single empty slot means a caller never sees entries from a previous call,
        ' even when the table is empty.
        ReDim pvtDbVersao(0)

        If Not rs.EOF Then
            Do While Not rs.EOF
                nCont = nCont + 1
                ReDim Preserve pvtDbVersao(nCont)

                sVer = rs("versao").Value & " - " & rs("NroServico").Value & " " & VBLibrary.VB6Methods.Format6("" & rs("DataExecucao").Value, "dd/mm/yyyy", 0, 0)

                ' Array com as versões
                pvtDbVersao(nCont) = sVer

                rs.MoveNext()
            Loop

            CR_f77CarregaServAtlAdic = True

        End If

Final:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

Erro_Rotina:
        CR_f77CarregaServAtlAdic = False
        Resume Final

    End Function

End Class
