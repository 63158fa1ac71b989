' Flags or lists upcoming deadlines: employees whose vacation accrual period is about to expire,
' open selection processes about to close, and legal-process deadlines about to fall due. Each
' check takes a mode: mode 1 runs a lean query and returns 1 if any row matches, otherwise 0. Mode
' 2 creates a CRGerenciadorResumos summary, writes header lines, writes one line per row, then
' shows it. The queries and the summary setup draw on the shared CR77LibLogin.HSIS session for the
' connection, temp directory, station number and company. The rest of the class exposes plain
' accessors over its fields and fills a module combo and a process-phase list from the same
' connection.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class o77CRLib


    ''' <summary>
    ''' Mode 1 (pTipoPesquisa = 1) only reports whether any matching employee exists. Mode 2 builds
    ''' the report and always returns 0, so in that mode the displayed summary is the only result.
    ''' pTpPessMens and pTpSitMens are comma-separated code lists that narrow the person types and
    ''' situations.
    ''' </summary>
    Public Function CR_fVerifVctoFerias(ByVal pCodEmpresa As String, ByVal pDiasMens As Short, ByVal pTpPessMens As String, ByVal pTpSitMens As String, ByVal pTipoPesquisa As Short) As Short
        '*---------------------------------------------------------------------------
        '* Verifica os colaboradores com primeiro ou segundo período de Férias a
        '* Vencer em determinado número de dias
        '*---------------------------------------------------------------------------
        Dim oResumo As CRResMgr80.CRGerenciadorResumos
        Dim rsMeses As ADODB.Recordset
        Dim vSQL As String = ""
        Dim vPerAquisitivo As Date
        Dim vIndice As Short
        Dim vTpPess As String = ""
        Dim vTpSit As String = ""

        On Error GoTo Trata_Erro

        ' False converts to 0 under Option Strict Off, so every exit before a match is found
        ' returns 0.
        CR_fVerifVctoFerias = False

        ' Zero days returns 0 at once, without opening a recordset or creating a summary, and the
        ' cleanup label is never reached.
        If pDiasMens = 0 Then
            Exit Function
        End If

        ' The summary exists only in mode 2, and only the mode-2 branch below writes to it, so
        ' both tests must stay in step.
        If pTipoPesquisa = 2 Then
            oResumo = New CRResMgr80.CRGerenciadorResumos
            ' *Inicializar o Resumo
            oResumo.CR_DirTemp = CR77LibLogin.HSIS.DiretorioTemp
            oResumo.CR_Formato = CRResMgr80.crEnumRESNomeArquivo.crRESNomeArquivoNORMAL
            oResumo.CR_NomeArquivo = "FeriasVenc"
            oResumo.CR_NroEstacao = CR77LibLogin.HSIS.NroEstacao
            oResumo.CR_Titulo = "Relação de Colaboradores com Segundo Período de Férias a Vencer em " & CStr(pDiasMens) & " Dias"

            oResumo.CR_GravaTexto(CR77LibLogin.HSIS.CodEmpresa & " - " & CR77LibLogin.HSIS.NomeEmpresa)
            oResumo.CR_GravaTexto("Colaboradores com Segundo Período de Férias a Vencer em " & CStr(pDiasMens) & " Dias")
            oResumo.CR_GravaTexto("Data Corrente: " & VB.Today)
            oResumo.CR_GravaTexto("Arquivo: FeriasVenc")
            oResumo.CR_GravaTexto("*---------------------------------")
        End If

        ' Builds a quoted SQL IN list from the characters of pTpPessMens. Blanks are skipped,
        ' non-comma characters are appended to the current code, and a comma closes it with "','"
        ' unless it is the last character. For example, "A, BC," gives "'A','BC'"; an empty or
        ' blank list leaves vTpPess empty, and the queries then use their fallback filter.
        If Trim(pTpPessMens) = "" Then
            vTpPess = ""
        Else
            vTpPess = "'"
            For vIndice = 1 To VBLibrary.VB6Methods.Len6(pTpPessMens)
                If Trim(Mid(pTpPessMens, vIndice, 1)) <> "" Then
                    If Trim(Mid(pTpPessMens, vIndice, 1)) = "," Then
                        If vIndice < VBLibrary.VB6Methods.Len6(pTpPessMens) Then
                            vTpPess = vTpPess & "','"
                        End If
                    Else
                        ' Doubling any apostrophe keeps a quote in the input from ending the SQL
                        ' literal early.
                        vTpPess = vTpPess & Replace(Mid(pTpPessMens, vIndice, 1), "'", "''")
                    End If
                End If
            Next

            vTpPess = vTpPess & "'"
        End If

        ' Same list building as for person types, except that any "0" character is dropped.
        If Trim(pTpSitMens) = "" Then
            vTpSit = ""
        Else
            vTpSit = "'"
            For vIndice = 1 To VBLibrary.VB6Methods.Len6(pTpSitMens)
                If Trim(Mid(pTpSitMens, vIndice, 1)) <> "" Then
                    If Trim(Mid(pTpSitMens, vIndice, 1)) = "," Then
                        If vIndice < VBLibrary.VB6Methods.Len6(pTpSitMens) Then
                            vTpSit = vTpSit & "','"
                        End If
                    Else
                        If Mid(pTpSitMens, vIndice, 1) <> "0" Then
                            vTpSit = vTpSit & Replace(Mid(pTpSitMens, vIndice, 1), "'", "''")
                        End If
                    End If
                End If
            Next

            vTpSit = vTpSit & "'"

            ' InStr returns a position, which is nonzero and therefore True under Option Strict
            ' Off. When situation 1 is listed, rows whose situation is two spaces are matched too.
            ' For example, "1,2" becomes "'1','2','  '".
            If InStr(vTpSit, "'1'") Then
                vTpSit = vTpSit & ",'  '"
            End If
        End If

        ' Cutoff is two years before today, moved forward by pDiasMens days. With 30 days, any
        ' employee whose pffPerAquisitivo falls on or before 30 days after the same day two years
        ' ago is selected.
        vPerAquisitivo = VBLibrary.VB6VariantMethods.DateAdd6("yyyy", -2, VB.Today)
        vPerAquisitivo = VBLibrary.VB6VariantMethods.DateAdd6("d", pDiasMens, vPerAquisitivo)

        If pTipoPesquisa = 1 Then
            vSQL = "SELECT mteCodPessoa"
            vSQL = vSQL & " FROM MATRICULA_EXTERNA, PESSOA_FIS_FUNC, PESSOA_PESS, TIPO_PESSOA"
            vSQL = vSQL & " WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            vSQL = vSQL & " AND mteCodPessoa = pffCodPessoa"
            vSQL = vSQL & " AND mteCodPessoa = pesCodPessoa"
            vSQL = vSQL & " AND pesTipoPessoa = tppCodTipoPessoa"
            ' With no person-type list, the query falls back to every type flagged
            ' tppPesFisCadastro = 1 in TIPO_PESSOA.
            If Trim(vTpPess) = "" Then
                vSQL = vSQL & " AND tppPesFisCadastro = 1"
            Else
                vSQL = vSQL & " AND pesTipoPessoa IN (" & vTpPess & ")"
            End If
            If Trim(vTpSit) <> "" Then
                vSQL = vSQL & " AND mteUltSituacao IN (" & vTpSit & ")"
            End If
            ' The cutoff goes through CR_FormatData with HSIS.BDClasse before being spliced into
            ' the SQL text, rather than being inserted as a raw CStr.
            vSQL = vSQL & " AND pffPerAquisitivo <= " & CR77Lib.oLib.CR_FormatData(CStr(vPerAquisitivo), CR77LibLogin.HSIS.BDClasse)
            ' Situation '3' and candidates are excluded even when the caller's situation list
            ' would include them.
            vSQL = vSQL & " AND mteUltSituacao<>'3'"
            vSQL = vSQL & " AND mteCandidato = 0"

            rsMeses = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

            ' Only EOF is tested, so the query selects a single column and has no ORDER BY.
            If rsMeses.EOF Then
                CR_fVerifVctoFerias = 0
            Else
                CR_fVerifVctoFerias = 1
            End If
        Else
            ' Mode 2 adds the PESSOA_FUNC join to get the lotação code and repeats the mode-1
            ' filters, so the report lists exactly the rows that would make mode 1 return 1.
            vSQL = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, mteNomeExtenso, pfuCodLotacao,pffPerAquisitivo, pesTipoPessoa"
            vSQL = vSQL & " FROM MATRICULA_EXTERNA, PESSOA_FIS_FUNC, PESSOA_FUNC, PESSOA_PESS, TIPO_PESSOA"
            vSQL = vSQL & " WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            vSQL = vSQL & " AND mteCodPessoa = pffCodPessoa"
            vSQL = vSQL & " AND mteCodPessoa = pfuCodPessoa"
            vSQL = vSQL & " AND mteCodPessoa = pesCodPessoa"
            vSQL = vSQL & " AND pesTipoPessoa = tppCodTipoPessoa"
            If Trim(vTpPess) = "" Then
                vSQL = vSQL & " AND tppPesFisCadastro = 1"
            Else
                vSQL = vSQL & " AND pesTipoPessoa IN (" & vTpPess & ")"
            End If
            If Trim(vTpSit) <> "" Then
                vSQL = vSQL & " AND mteUltSituacao IN (" & vTpSit & ")"
            End If
            vSQL = vSQL & " AND pffPerAquisitivo <= " & CR77Lib.oLib.CR_FormatData(CStr(vPerAquisitivo), CR77LibLogin.HSIS.BDClasse)
            vSQL = vSQL & " AND mteUltSituacao<>'3'"
            vSQL = vSQL & " AND mteCandidato = 0"
            ' Rows are grouped by branch and then listed oldest accrual period first, with names
            ' as a tiebreaker.
            vSQL = vSQL & " ORDER BY mteNroFilial, pffPerAquisitivo ASC, mteNomeExtenso ASC"

            rsMeses = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

            ' An empty result skips the display, so no empty summary is shown.
            If rsMeses.EOF Then
                GoTo Sai_Funcao
            End If

            While Not rsMeses.EOF
                ' Format6 with "0000" zero-pads the branch to four digits. The "@" mask
                ' right-aligns the registration number in ten characters, so 123 prints as seven
                ' spaces then 123.
                oResumo.CR_GravaTexto("Filial: " & VBLibrary.VB6Methods.Format6(rsMeses.Fields("mteNroFilial").Value, "0000", 0, 0) & "   Per. Aqs.: " & rsMeses.Fields("pffPerAquisitivo").Value & Space(3) & VBLibrary.VB6Methods.Format6(rsMeses.Fields("mteNroMatrExterno").Value, "@@@@@@@@@@", 0, 0) & " - " & rsMeses.Fields("pesTipoPessoa").Value & " - " & rsMeses.Fields("mteNomeExtenso").Value & "   (Lot.: " & rsMeses.Fields("pfuCodLotacao").Value & ")")
                rsMeses.MoveNext()
            End While

            ' Shown only after every row has been written, since the summary is built line by line
            ' through CR_GravaTexto.
            oResumo.CR_ExibeResumo(True)
        End If

' Reached on normal completion, on an empty mode-2 result, and after an error via Resume, so the
' recordset is closed on each of those paths.
Sai_Funcao:
        'Retorno da Funcao
        If rsMeses IsNot Nothing Then
            rsMeses.Close()
            rsMeses = Nothing
        End If

        Exit Function

' Any runtime error returns 0, hands the error and a hint naming option parameter 13 to
' CR_TrataErros, then resumes at cleanup so the recordset is still closed.
Trata_Erro:
        CR_fVerifVctoFerias = 0
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Férias a Vencer - Verifique o parâmetro 13 em OPÇÕES do Módulo")
        Resume Sai_Funcao

    End Function

    ''' <summary>
    ''' Counts as due the selection processes that have already started (pslDataInicio on or before
    ''' today) and close between today and today plus pDiasPrazo. The mode convention and the return
    ''' values are the same as in the vacation check.
    ''' </summary>
    Public Function CR_fVerifTerminoProcSel(ByVal pCodEmpresa As String, ByVal pDiasPrazo As Short, ByVal pTipoPesquisa As Short) As Short
        '*---------------------------------------------------------------------------
        '* Verifica os Processos Seletivos em aberto terminando em determinado período
        '* passado por parâmetro
        '*---------------------------------------------------------------------------
        Dim oResumo As CRResMgr80.CRGerenciadorResumos
        Dim rsMeses As ADODB.Recordset
        Dim vSQL As String = ""
        Dim vDataMaxima As Date

        On Error GoTo Trata_Erro

        ' Early exits return 0, because False converts to 0 here.
        CR_fVerifTerminoProcSel = False

        If pDiasPrazo = 0 Then
            Exit Function
        End If

        ' As in the vacation check, the summary object exists only in mode 2.
        If pTipoPesquisa = 2 Then
            oResumo = New CRResMgr80.CRGerenciadorResumos
            ' *Inicializar o Resumo
            oResumo.CR_DirTemp = CR77LibLogin.HSIS.DiretorioTemp
            oResumo.CR_Formato = CRResMgr80.crEnumRESNomeArquivo.crRESNomeArquivoNORMAL
            oResumo.CR_NomeArquivo = "TermProcSel"
            oResumo.CR_NroEstacao = CR77LibLogin.HSIS.NroEstacao
            oResumo.CR_Titulo = "Relação de Processos Seletivos terminando em " & CStr(pDiasPrazo) & " Dias"

            oResumo.CR_GravaTexto(CR77LibLogin.HSIS.CodEmpresa & " - " & CR77LibLogin.HSIS.NomeEmpresa)
            oResumo.CR_GravaTexto("Data Corrente: " & VB.Today)
            oResumo.CR_GravaTexto("Arquivo: TermProcSel")
            oResumo.CR_GravaTexto("*---------------------------------")
        End If

        ' The end of the window is today plus pDiasPrazo. BETWEEN is inclusive, so with 15 days a
        ' process closing exactly 15 days from now is still listed.
        vDataMaxima = CDate(VBLibrary.VB6Methods.Format6(VB.Today, "dd/mm/yyyy", 0, 0))
        vDataMaxima = VBLibrary.VB6VariantMethods.DateAdd6("d", pDiasPrazo, vDataMaxima)

        If pTipoPesquisa = 1 Then
            ' Mode 1 only tests EOF, so selecting every column costs nothing more than a
            ' row-existence check.
            vSQL = "SELECT * FROM RES_PROC_SELETIVO "
            vSQL = vSQL & " WHERE pslCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            vSQL = vSQL & " AND pslDataInicio <= " & CR77Lib.oLib.CR_FormatData(VBLibrary.VB6Methods.Format6(VB.Today, "dd/mm/yyyy", 0, 0), CR77LibLogin.HSIS.BDClasse)
            vSQL = vSQL & " AND (pslDataEncerramento Between " & CR77Lib.oLib.CR_FormatData(VBLibrary.VB6Methods.Format6(VB.Today, "dd/mm/yyyy", 0, 0), CR77LibLogin.HSIS.BDClasse)
            vSQL = vSQL & " AND " & CR77Lib.oLib.CR_FormatData(VBLibrary.VB6Methods.Format6(vDataMaxima, "dd/mm/yyyy", 0, 0), CR77LibLogin.HSIS.BDClasse) & ")"

            rsMeses = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

            If rsMeses.EOF Then
                CR_fVerifTerminoProcSel = 0
            Else
                CR_fVerifTerminoProcSel = 1
            End If
        Else
            ' Mode 2 repeats the mode-1 filters exactly, so the report and the flag agree.
            vSQL = "SELECT * FROM RES_PROC_SELETIVO "
            vSQL = vSQL & " WHERE pslCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            vSQL = vSQL & " AND pslDataInicio <= " & CR77Lib.oLib.CR_FormatData(VBLibrary.VB6Methods.Format6(VB.Today, "dd/mm/yyyy", 0, 0), CR77LibLogin.HSIS.BDClasse)
            vSQL = vSQL & " AND (pslDataEncerramento Between " & CR77Lib.oLib.CR_FormatData(VBLibrary.VB6Methods.Format6(VB.Today, "dd/mm/yyyy", 0, 0), CR77LibLogin.HSIS.BDClasse)
            vSQL = vSQL & " AND " & CR77Lib.oLib.CR_FormatData(VBLibrary.VB6Methods.Format6(vDataMaxima, "dd/mm/yyyy", 0, 0), CR77LibLogin.HSIS.BDClasse) & ")"
            ' Rows are listed by nearest closing date first within the company, with the process
            ' code as a tiebreaker.
            vSQL = vSQL & " ORDER BY pslCodEmpresa ASC, pslDataEncerramento ASC, pslCodProcSeletivo ASC"

            rsMeses = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

            If rsMeses.EOF Then
                GoTo Sai_Funcao
            End If

            While Not rsMeses.EOF
                ' Appending 30 spaces and taking Left 30 pads or truncates the process code to a
                ' fixed width of 30, which keeps the following columns aligned.
                oResumo.CR_GravaTexto("Processo: " & Left(rsMeses.Fields("pslCodProcSeletivo").Value & Space(30), 30) & ": " & rsMeses.Fields("pslDenominacao").Value & " - Data Abertura: " & VBLibrary.VB6Methods.Format6(rsMeses.Fields("pslDataInicio").Value, "dd/mm/yyyy", 0, 0) & " - Data término: " & VBLibrary.VB6Methods.Format6(rsMeses.Fields("pslDataEncerramento").Value, "dd/mm/yyyy", 0, 0))
                rsMeses.MoveNext()
            End While

            oResumo.CR_ExibeResumo(True)
        End If

' Common exit for the normal, empty-result and error paths, so the recordset is closed on each of
' them.
Sai_Funcao:
        'Retorno da Funcao
        If rsMeses IsNot Nothing Then
            rsMeses.Close()
            rsMeses = Nothing
        End If

        Exit Function

' The error path reports with a hint naming parameter 14 of the personnel module options and
' returns 0.
Trata_Erro:
        CR_fVerifTerminoProcSel = 0
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica término de processos seletivos - Verifique o parâmetro 14 em OPÇÕES do Módulo de Registro de Pessoal")
        Resume Sai_Funcao

    End Function

    ''' <summary>
    ''' Selects legal-process deadlines (CPJ_PROCESSO_PRAZO) falling due from today through today
    ''' plus pDiasPrazo. Each deadline is linked to its phase by process number, phase type and
    ''' phase date, and each phase to its process. Modes and return values follow the other two
    ''' checks.
    ''' </summary>
    Public Function CR_fVerifVctoPrazos(ByVal pCodEmpresa As String, ByVal pDiasPrazo As Short, ByVal pTipoPesquisa As Short) As Short
        '*---------------------------------------------------------------------------
        '* Verifica os Processos Administrativos/Judiciais com Prazos Vencendo
        '* dentro de um período passado por parâmetro
        '*---------------------------------------------------------------------------
        Dim oResumo As CRResMgr80.CRGerenciadorResumos
        Dim rsMeses As ADODB.Recordset
        Dim vSQL As String = ""
        Dim vDataMaxima As Date

        On Error GoTo Trata_Erro

        ' Early exits return 0.
        CR_fVerifVctoPrazos = False

        If pDiasPrazo = 0 Then
            Exit Function
        End If

        If pTipoPesquisa = 2 Then
            oResumo = New CRResMgr80.CRGerenciadorResumos
            ' *Inicializar o Resumo
            oResumo.CR_DirTemp = CR77LibLogin.HSIS.DiretorioTemp
            oResumo.CR_Formato = CRResMgr80.crEnumRESNomeArquivo.crRESNomeArquivoNORMAL
            oResumo.CR_NomeArquivo = "PrazosVenc"
            oResumo.CR_NroEstacao = CR77LibLogin.HSIS.NroEstacao
            oResumo.CR_Titulo = "Relação de Processos a Vencer em " & CStr(pDiasPrazo) & " Dias"

            oResumo.CR_GravaTexto(CR77LibLogin.HSIS.CodEmpresa & " - " & CR77LibLogin.HSIS.NomeEmpresa)
            oResumo.CR_GravaTexto("Data Corrente: " & VB.Today)
            oResumo.CR_GravaTexto("Arquivo: PrazosVenc")
            oResumo.CR_GravaTexto("*---------------------------------")
        End If

        ' Same inclusive window as in the selection-process check; with 10 days, a deadline
        ' exactly 10 days out is included.
        vDataMaxima = CDate(VBLibrary.VB6Methods.Format6(VB.Today, "dd/mm/yyyy", 0, 0))
        vDataMaxima = VBLibrary.VB6VariantMethods.DateAdd6("d", pDiasPrazo, vDataMaxima)

        If pTipoPesquisa = 1 Then
            vSQL = "SELECT CPJ_PROCESSO.Numero"
            vSQL = vSQL & " FROM CPJ_PROCESSO, CPJ_PROCESSO_FASE, CPJ_PROCESSO_PRAZO"
            ' CodEmpresa is left unqualified, so it must stay unique across the three joined
            ' tables or the query becomes ambiguous.
            vSQL = vSQL & " WHERE CodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            vSQL = vSQL & " AND CPJ_PROCESSO_PRAZO.CodProcesso = CPJ_PROCESSO_FASE.Numero"
            vSQL = vSQL & " AND CPJ_PROCESSO_FASE.Numero = CPJ_PROCESSO.Numero "
            vSQL = vSQL & " AND CPJ_PROCESSO_PRAZO.TipoFase = CPJ_PROCESSO_FASE.TipoFase"
            vSQL = vSQL & " AND CPJ_PROCESSO_PRAZO.DataFase = CPJ_PROCESSO_FASE.DataFase"
            ' Here the window bounds pass CStr of the dates to CR_FormatData, whereas the
            ' selection-process check passes a "dd/mm/yyyy" formatted string.
            vSQL = vSQL & " AND (CPJ_PROCESSO_PRAZO.DataVencimento Between " & CR77Lib.oLib.CR_FormatData(CStr(VB.Today), CR77LibLogin.HSIS.BDClasse)
            vSQL = vSQL & " AND " & CR77Lib.oLib.CR_FormatData(CStr(vDataMaxima), CR77LibLogin.HSIS.BDClasse) & ")"

            rsMeses = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

            If rsMeses.EOF Then
                CR_fVerifVctoPrazos = 0
            Else
                CR_fVerifVctoPrazos = 1
            End If
        Else
            ' Mode 2 selects the phase and entry dates needed for the report line; the joins and
            ' the window match mode 1.
            vSQL = "SELECT CodEmpresa, DataVencimento, CodProcesso, CPJ_PROCESSO_PRAZO.TipoFase, CPJ_PROCESSO_PRAZO.DataFase, DataEntrada, DataPublicacao"
            vSQL = vSQL & " FROM CPJ_PROCESSO, CPJ_PROCESSO_FASE, CPJ_PROCESSO_PRAZO"
            vSQL = vSQL & " WHERE CodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            vSQL = vSQL & " AND CPJ_PROCESSO.Numero = CPJ_PROCESSO_FASE.Numero"
            vSQL = vSQL & " AND CPJ_PROCESSO_FASE.Numero = CPJ_PROCESSO_PRAZO.CodProcesso"
            vSQL = vSQL & " AND CPJ_PROCESSO_FASE.TipoFase = CPJ_PROCESSO_PRAZO.TipoFase"
            vSQL = vSQL & " AND CPJ_PROCESSO_FASE.DataFase = CPJ_PROCESSO_PRAZO.DataFase"
            vSQL = vSQL & " AND (CPJ_PROCESSO_PRAZO.DataVencimento Between " & CR77Lib.oLib.CR_FormatData(CStr(VB.Today), CR77LibLogin.HSIS.BDClasse)
            vSQL = vSQL & " AND " & CR77Lib.oLib.CR_FormatData(CStr(vDataMaxima), CR77LibLogin.HSIS.BDClasse) & ")"
            ' Rows are listed earliest due date first, then by process, phase and entry order, so
            ' deadlines of the same process stay together.
            vSQL = vSQL & " ORDER BY CodEmpresa ASC, DataVencimento ASC, CPJ_PROCESSO.Numero ASC, CPJ_PROCESSO_PRAZO.TipoFase ASC, CPJ_PROCESSO_PRAZO.DataFase ASC, DataEntrada ASC, DataPublicacao ASC"

            rsMeses = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

            If rsMeses.EOF Then
                GoTo Sai_Funcao
            End If

            While Not rsMeses.EOF
                ' The process code is fixed to 30 characters and the phase type to 10 by padding
                ' with spaces and cutting, which keeps the columns aligned.
                oResumo.CR_GravaTexto("Processo: " & Left(rsMeses.Fields("CodProcesso").Value & Space(30), 30) & "   Tipo Fase.: " & Left(rsMeses.Fields("TipoFase").Value & Space(10), 10) & " - Data Abertura: " & VBLibrary.VB6Methods.Format6(rsMeses.Fields("DataEntrada").Value, "dd/mm/yyyy", 0, 0) & " - Data Vencimento: " & VBLibrary.VB6Methods.Format6(rsMeses.Fields("DataVencimento").Value, "dd/mm/yyyy", 0, 0))
                rsMeses.MoveNext()
            End While

            oResumo.CR_ExibeResumo(True)
        End If

Sai_Funcao:
        'Retorno da Funcao
        If rsMeses IsNot Nothing Then
            rsMeses.Close()
            rsMeses = Nothing
        End If

        Exit Function

' The error path returns 0, points the user to parameter 1 of the module options, and resumes at
' cleanup.
Trata_Erro:
        CR_fVerifVctoPrazos = 0
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Prazos a Vencer - Verifique o parâmetro 1 em OPÇÕES do Módulo")
        Resume Sai_Funcao

    End Function

    ''' <summary>
    ''' Write-only: callers can set mvarInclusao, but this class exposes no getter for it.
    ''' </summary>
    Public WriteOnly Property CR_Inclusao() As Short
        Set(ByVal Value As Short)
            mvarInclusao = Value
        End Set
    End Property

    Public Property CR_NomeEmpresa() As String

        Get
            CR_NomeEmpresa = mvarEmpNome
        End Get

        Set(ByVal Value As String)
            mvarEmpNome = Value
        End Set

    End Property

    Public Property CR_NroEstacoes() As Short

        Get
            CR_NroEstacoes = mvarNroEstacoes
        End Get

        Set(ByVal Value As Short)
            mvarNroEstacoes = Value
        End Set

    End Property

    Public Property CR_NroLicenca() As Integer

        Get
            CR_NroLicenca = mvarNrolicenca
        End Get

        Set(ByVal Value As Integer)
            mvarNrolicenca = Value
        End Set

    End Property

    Public Property CR_NroModulo() As Short

        Get
            CR_NroModulo = mvarNroModulo
        End Get

        Set(ByVal Value As Short)
            mvarNroModulo = Value
        End Set

    End Property

    Public Property CR_NroWSAtual() As Short

        Get
            CR_NroWSAtual = mvarNroWSAtual
        End Get

        Set(ByVal Value As Short)
            mvarNroWSAtual = Value
        End Set

    End Property

    Public ReadOnly Property CR_retClasseRef() As String

        Get
            CR_retClasseRef = mvarClasseRef
        End Get

    End Property

    Public ReadOnly Property CR_retMatricula() As Integer

        Get
            CR_retMatricula = mvarNroMatricula
        End Get

    End Property

    Public ReadOnly Property CR_retNomePessoa() As String

        Get
            CR_retNomePessoa = mvarNomePessoa
        End Get

    End Property

    Public ReadOnly Property CR_retTipoPessoa() As String

        Get
            CR_retTipoPessoa = mvarTipoPessoa
        End Get

    End Property


    '** Programas/Modulos


    Public Sub CR_s76CarregaModulos(ByRef pCbMod As VBLibrary.VB6ComboBox, ByVal pUsrID As String)
        '*---------------------------------------------------------------------------------------------------
        '* Função carrega os Programas num combo de acordo com os perfis assinalados para os usuários
        '*
        '* Argumentos:
        '* pUsrId - o id do usuário do sistema
        '*---------------------------------------------------------------------------------------------------
        Dim rs As ADODB.Recordset
        Dim vSQL As String = ""
        Dim vModuloImagem As Short

        On Error GoTo Trata_Erro

        ' Level 0 lists modules 1 to 32 from CR_vModulo without setting ItemData. Any other level
        ' lists only the modules granted by the user's profiles and stores each module number in
        ' ItemData.
        If mvarUsrNivel = 0 Then
            ' *Preenche todos os Módulos até o de Código 32

            For vModuloImagem = 1 To 32
                pCbMod.AddItem(CR77Lib.CR_vModulo(vModuloImagem).Nome, -1)
                ' DoEvents6 lets the interface process pending events between additions.
                VBLibrary.VB6Methods.DoEvents6()
            Next vModuloImagem
        Else
            ' DISTINCT keeps a module from appearing twice when several of the user's profiles
            ' grant it. The user ID is upper-cased before comparison, and its apostrophes are
            ' doubled.
            vSQL = "SELECT DISTINCT NroModulo"
            vSQL = vSQL & " FROM SIS_PERFIL_MODULO"
            vSQL = vSQL & " WHERE CodPerfil IN"
            vSQL = vSQL & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
            vSQL = vSQL & " WHERE CodUsuario = '" & Replace(UCase(pUsrID), "'", "''") & "')"
            vSQL = vSQL & " ORDER BY NroModulo ASC"

            rs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

            While Not rs.EOF
                pCbMod.AddItem(CR77Lib.CR_vModulo(CInt(rs.Fields("NroModulo").Value)).Nome, -1)
                ' NewIndex is the index of the item just added, so ItemData must be set right
                ' after AddItem and before the next one.
                pCbMod.ItemData(pCbMod.NewIndex) = CInt(rs.Fields("NroModulo").Value)
                rs.MoveNext()
                VBLibrary.VB6Methods.DoEvents6()
            End While
        End If

' On the level-0 path no recordset is opened, so the Nothing check skips the close.
Sai_Carrega:

        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

        Exit Sub

' The error is shown through CR_ExibeErros with style 16, and execution then resumes at the
' cleanup label.
Trata_Erro:
        vModuloImagem = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carrega Módulos", 0)
        Resume Sai_Carrega

    End Sub

    ''' <summary>
    ''' Fills the list with one "Codigo - Denominacao" entry per CPJ_TIPO_FASE row, in code order;
    ''' items already in the list are kept.
    ''' </summary>
    Public Sub CR_sCarregaFasesProcTtrab(ByRef pLstTpFase As VBLibrary.VB6ListBox)
        '*---------------------------------------------------------------------------------------------------
        '* Função carrega as fases possíveis de um processo trabalhista (Pré-Trabalhista, C/O, ...etc)
        '* disponíveis para registro de fases e movimentação.
        '*---------------------------------------------------------------------------------------------------

        Dim rs As ADODB.Recordset
        Dim vSQL As String = ""
        Dim vErro As Short

        On Error GoTo Trata_Erro

        vSQL = "SELECT * FROM CPJ_TIPO_FASE ORDER BY Codigo"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
        If Not rs.EOF Then
            While Not rs.EOF
                pLstTpFase.AddItem(rs.Fields("Codigo").Value & " - " & rs.Fields("Denominacao").Value, -1)
                rs.MoveNext()
            End While
        End If

Sai_CarrFases:
        ' *Retorno da Funcao
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If
        vSQL = ""

        Exit Sub

' The handler's outcome decides what happens next: 4 retries the failing statement, 5 skips it and
' continues, and any other value leaves through cleanup.
Trata_Erro:
        vErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Fases Proc. Trabalhistas")
        Select Case vErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume Sai_CarrFases

    End Sub

End Class
