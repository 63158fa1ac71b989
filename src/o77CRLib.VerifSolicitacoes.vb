' Checks database tables for outstanding records and reports what it finds, each function
' returning a small status code. Four of the functions search a request table for rows of one
' company whose status column is 0 and return 1 if any exist, otherwise 0. When the search mode is
' 2, they also build a text summary with CRGerenciadorResumos and display it. CR_fVerifTpPessFolha
' checks in two steps that a person's type is linked to a payroll type. CR_fVerifVctoAudiencias
' finds hearings of open processes that fall due within a number of days. Every function queries
' through the shared HSIS connection and uses On Error jumps that end in a block that closes the
' recordset before returning.
Partial Class o77CRLib

    ''' <summary>
    ''' Returns 1 when REM_SOLICITACAO_RESCISAO holds at least one row for pCodEmpresa with Situacao
    ''' 0, otherwise 0. Any runtime error also gives 0 after CR_TrataErros reports it. With
    ''' pTipoPesquisa 2 the rows are also listed in a summary; with any other value the function
    ''' only checks whether rows exist.
    ''' </summary>
    Public Function CR_fVerifSolicitacaoRescisoes(ByVal pCodEmpresa As String, ByVal pTipoPesquisa As Short) As Short


        On Error GoTo trata

        Dim iRetorno As Short
        Dim SQLQuery As String
        Dim oRs As ADODB.Recordset
        Dim oResumo As CRResMgr80.CRGerenciadorResumos


        SQLQuery = ""

        ' The summary header is written before the query runs, so for an empty result the resumo
        ' object gets the header but CR_ExibeResumo is never called.
        If pTipoPesquisa = 2 Then
            oResumo = New CRResMgr80.CRGerenciadorResumos

            With oResumo
                .CR_DirTemp = CR77LibLogin.HSIS.DiretorioTemp
                .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.CR1_05CAR
                .CR_NomeArquivo = "SolicRescisoes"
                .CR_NroEstacao = CR77LibLogin.HSIS.NroEstacao
                .CR_Titulo = "Relação das Solicitações de rescisão existentes"
                .CR_GravaTexto(CR77LibLogin.HSIS.CodEmpresa & " - " & CR77LibLogin.HSIS.NomeEmpresa)
                .CR_GravaTexto("Existem solicitações pendentes:")
                .CR_GravaTexto("Data da verificação: " & Today)
                .CR_GravaTexto("Arquivo: SolicRescisoes")
                .CR_GravaTexto("*---------------------------------")
            End With

        End If


        iRetorno = 0
        SQLQuery = "SELECT * FROM REM_SOLICITACAO_RESCISAO"
        ' Single quotes in the company code are doubled so the value stays inside the SQL literal,
        ' e.g. O'K becomes 'O''K'.
        SQLQuery = SQLQuery & " WHERE CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        SQLQuery = SQLQuery & " AND Situacao = 0"

        ' Runs on the shared HSIS connection; the recordset it returns is closed in the cleanup
        ' block at ErroTrata.
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)


        ' An empty recordset leaves iRetorno at 0 and skips the listing.
        If oRs.EOF Then

        Else

            If oRs.EOF Then
                iRetorno = 0
            Else
                iRetorno = 1
            End If

            If pTipoPesquisa = 2 Then

                Do While Not oRs.EOF

                    ' The request number is padded to 10 characters so the Requisitante text
                    ' starts in the same column: "123" gets 7 spaces. A number longer than 10
                    ' characters gives Space a negative count, which raises an error, so control
                    ' goes to trata and 0 is returned. The requester name comes from
                    ' CR_fGetNomePessoa, looked up by CodSolicitante.
                    oResumo.CR_GravaTexto("Número da solicitação: " & oRs.Fields("NroSolicitacao").Value & Space(10 - VBLibrary.VB6Methods.Len6(oRs.Fields("NroSolicitacao").Value)) & " Requisitante: " & CR77Lib.oModObj.CR_fGetNomePessoa(oRs.Fields("CodSolicitante").Value))

                    oRs.MoveNext()
                Loop

                ' Shows the summary only after all rows have been written.
                oResumo.CR_ExibeResumo(True)


            End If
        End If


' Normal completion falls through to this label, and the error path comes here through Resume.
' Either way the recordset is closed.
ErroTrata:


        ' oRs is still Nothing when the error happens before Execute returns, so the Close is
        ' guarded.
        If Not oRs Is Nothing Then
            oRs.Close()
        End If
        oRs = Nothing

        CR_fVerifSolicitacaoRescisoes = iRetorno

        Exit Function
trata:
        ' An error always gives 0, even if rows were already found.
        iRetorno = 0
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Solicitações de rescisão")
        Resume ErroTrata

    End Function


    ''' <summary>
    ''' Works the same way as CR_fVerifSolicitacaoRescisoes, but reads REM_SOLICITACAO_ADTO13
    ''' filtered on status = 0 and writes its summary under the file name SolicADTO13s.
    ''' </summary>
    Public Function CR_fVerifSolicitacaoAdto13s(ByVal pCodEmpresa As String, ByVal pTipoPesquisa As Short) As Short


        On Error GoTo trata

        Dim iRetorno As Short
        Dim SQLQuery As String
        Dim oRs As ADODB.Recordset
        Dim oResumo As CRResMgr80.CRGerenciadorResumos


        SQLQuery = ""

        If pTipoPesquisa = 2 Then
            oResumo = New CRResMgr80.CRGerenciadorResumos

            With oResumo
                .CR_DirTemp = CR77LibLogin.HSIS.DiretorioTemp
                .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.CR1_05CAR
                .CR_NomeArquivo = "SolicADTO13s"
                .CR_NroEstacao = CR77LibLogin.HSIS.NroEstacao
                .CR_Titulo = "Relação das Solicitações de Adiantamento de 13º existentes"
                .CR_GravaTexto(CR77LibLogin.HSIS.CodEmpresa & " - " & CR77LibLogin.HSIS.NomeEmpresa)
                .CR_GravaTexto("Existem solicitações pendentes:")
                .CR_GravaTexto("Data da verificação: " & Today)
                .CR_GravaTexto("Arquivo: SolicADTO13s")
                .CR_GravaTexto("*---------------------------------")
            End With

        End If


        iRetorno = 0
        ' The filter column here is status, where the rescission check uses Situacao.
        SQLQuery = "SELECT * FROM REM_SOLICITACAO_ADTO13"
        SQLQuery = SQLQuery & " WHERE CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        SQLQuery = SQLQuery & " AND status = 0"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)


        If oRs.EOF Then

        Else

            If oRs.EOF Then
                iRetorno = 0
            Else
                iRetorno = 1
            End If

            If pTipoPesquisa = 2 Then

                Do While Not oRs.EOF

                    ' Same fixed-width rule: request numbers up to 10 characters are padded, and
                    ' longer ones raise an error that ends in a return of 0.
                    oResumo.CR_GravaTexto("Número da solicitação: " & oRs.Fields("NroSolicitacao").Value & Space(10 - VBLibrary.VB6Methods.Len6(oRs.Fields("NroSolicitacao").Value)) & " Requisitante: " & CR77Lib.oModObj.CR_fGetNomePessoa(oRs.Fields("CodSolicitante").Value))

                    oRs.MoveNext()
                Loop

                oResumo.CR_ExibeResumo(True)


            End If
        End If


ErroTrata:


        If Not oRs Is Nothing Then
            oRs.Close()
        End If
        oRs = Nothing

        CR_fVerifSolicitacaoAdto13s = iRetorno

        Exit Function
trata:
        iRetorno = 0
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Solicitações de Adiantamentos 13º")
        Resume ErroTrata

    End Function


    ''' <summary>
    ''' Works the same way as the rescission check, against REM_SOLICITACAO_DEPEND with status = 0,
    ''' writing to the file name SolicDEPENDs.
    ''' </summary>
    Public Function CR_fVerifSolicitacaoDEPENDs(ByVal pCodEmpresa As String, ByVal pTipoPesquisa As Short) As Short


        On Error GoTo trata

        Dim iRetorno As Short
        Dim SQLQuery As String
        Dim oRs As ADODB.Recordset
        Dim oResumo As CRResMgr80.CRGerenciadorResumos


        SQLQuery = ""

        If pTipoPesquisa = 2 Then
            oResumo = New CRResMgr80.CRGerenciadorResumos

            With oResumo
                .CR_DirTemp = CR77LibLogin.HSIS.DiretorioTemp
                .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.CR1_05CAR
                .CR_NomeArquivo = "SolicDEPENDs"
                .CR_NroEstacao = CR77LibLogin.HSIS.NroEstacao
                .CR_Titulo = "Relação das Solicitações de Adiantamento de 13º existentes"
                .CR_GravaTexto(CR77LibLogin.HSIS.CodEmpresa & " - " & CR77LibLogin.HSIS.NomeEmpresa)
                .CR_GravaTexto("Existem solicitações pendentes:")
                .CR_GravaTexto("Data da verificação: " & Today)
                .CR_GravaTexto("Arquivo: SolicDEPENDs")
                .CR_GravaTexto("*---------------------------------")
            End With

        End If


        iRetorno = 0
        SQLQuery = "SELECT * FROM REM_SOLICITACAO_DEPEND"
        SQLQuery = SQLQuery & " WHERE CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        SQLQuery = SQLQuery & " AND status = 0"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)


        If oRs.EOF Then

        Else

            If oRs.EOF Then
                iRetorno = 0
            Else
                iRetorno = 1
            End If

            If pTipoPesquisa = 2 Then

                ' Runs only for pTipoPesquisa 2; for other values the result is already decided by
                ' the EOF test above.
                Do While Not oRs.EOF

                    oResumo.CR_GravaTexto("Número da solicitação: " & oRs.Fields("NroSolicitacao").Value & Space(10 - VBLibrary.VB6Methods.Len6(oRs.Fields("NroSolicitacao").Value)) & " Requisitante: " & CR77Lib.oModObj.CR_fGetNomePessoa(oRs.Fields("CodSolicitante").Value))

                    oRs.MoveNext()
                Loop

                oResumo.CR_ExibeResumo(True)


            End If
        End If


ErroTrata:


        If Not oRs Is Nothing Then
            oRs.Close()
        End If
        oRs = Nothing

        CR_fVerifSolicitacaoDEPENDs = iRetorno

        Exit Function
trata:
        iRetorno = 0
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Solicitações de Adiantamentos 13º")
        Resume ErroTrata

    End Function


    ''' <summary>
    ''' Works the same way as the rescission check, against SOLICITACAO_BENEF (no REM_ prefix) with
    ''' status = 0, writing to the file name SolicBENEFs.
    ''' </summary>
    Public Function CR_fVerifSolicitacaoBENEFs(ByVal pCodEmpresa As String, ByVal pTipoPesquisa As Short) As Short


        On Error GoTo trata

        Dim iRetorno As Short
        Dim SQLQuery As String
        Dim oRs As ADODB.Recordset
        Dim oResumo As CRResMgr80.CRGerenciadorResumos


        SQLQuery = ""

        If pTipoPesquisa = 2 Then
            oResumo = New CRResMgr80.CRGerenciadorResumos

            With oResumo
                .CR_DirTemp = CR77LibLogin.HSIS.DiretorioTemp
                .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.CR1_05CAR
                .CR_NomeArquivo = "SolicBENEFs"
                .CR_NroEstacao = CR77LibLogin.HSIS.NroEstacao
                .CR_Titulo = "Relação das Solicitações de Beneficios existentes"
                .CR_GravaTexto(CR77LibLogin.HSIS.CodEmpresa & " - " & CR77LibLogin.HSIS.NomeEmpresa)
                .CR_GravaTexto("Existem solicitações pendentes:")
                .CR_GravaTexto("Data da verificação: " & Today)
                .CR_GravaTexto("Arquivo: SolicBENEFs")
                .CR_GravaTexto("*---------------------------------")
            End With

        End If


        iRetorno = 0
        SQLQuery = "SELECT * FROM SOLICITACAO_BENEF"
        SQLQuery = SQLQuery & " WHERE CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        SQLQuery = SQLQuery & " AND status = 0"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)


        If oRs.EOF Then

        Else

            If oRs.EOF Then
                iRetorno = 0
            Else
                iRetorno = 1
            End If

            If pTipoPesquisa = 2 Then

                Do While Not oRs.EOF

                    ' Same fixed-width rule as the other request listings.
                    oResumo.CR_GravaTexto("Número da solicitação: " & oRs.Fields("NroSolicitacao").Value & Space(10 - VBLibrary.VB6Methods.Len6(oRs.Fields("NroSolicitacao").Value)) & " Requisitante: " & CR77Lib.oModObj.CR_fGetNomePessoa(oRs.Fields("CodSolicitante").Value))

                    oRs.MoveNext()
                Loop

                oResumo.CR_ExibeResumo(True)


            End If
        End If


ErroTrata:


        If Not oRs Is Nothing Then
            oRs.Close()
        End If
        oRs = Nothing

        CR_fVerifSolicitacaoBENEFs = iRetorno

        Exit Function
trata:
        iRetorno = 0
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Solicitações de Adiantamentos 13º")
        Resume ErroTrata

    End Function

    ''' <summary>
    ''' Finds the person's pesTipoPessoa in PESSOA_PESS, then requires a TIPOFOLHA_TIPOPESSOA row
    ''' that pairs that type with the given company and payroll type. A missing person, a null type,
    ''' no matching pair or any error gives -1.
    ''' </summary>
    Public Function CR_fVerifTpPessFolha(ByVal pCodPessoa As Integer, ByVal pEmpTpFolha As String, ByVal pTpFolha As String) As Short

        ' ARMAZENA O TIPO DE PESSOA DA PESSOA_PESS
        '   Pass. parametros  :      Code Pessoa - Codigo Pessoa
        '                                 CodEmpresa - tipofolha_tipopessoa
        '                                   Tipo Folha - tipofolha_tipopessoa

        '   Retorno           :         -1 - Erro ( Pessoa não tem tipopessoa )
        '                                    0 - ok ( Pessoa tem tipopessoa )

        On Error GoTo trataERR
        Dim oRs      As ADODB.Recordset
        Dim SQLQuery As String
        Dim vTpPessoa As String

        SQLQuery = ""
        vTpPessoa = ""

        ' pCodPessoa is an Integer, so it is concatenated without quotes or escaping.
        SQLQuery = "SELECT * FROM PESSOA_PESS WHERE pesCodPessoa = " & CStr(pCodPessoa)
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)
        'Não achou a pessoa em PESSOA_PESS
        If oRs.EOF Then
            CR_fVerifTpPessFolha = -1
            ' The return value is already -1, so jumping to the cleanup label skips the second
            ' query.
            GoTo trata
        Else
            If IsDBNull(oRs.Fields("pesTipoPessoa").Value) = False Then
                ' Prefixing "" turns the field value into a String for the next query.
                vTpPessoa = "" & oRs.Fields("pesTipoPessoa").Value
            Else
                'NÃO TEM TIPOPESSOA ASSOCIADO
                CR_fVerifTpPessFolha = -1
                GoTo trata
            End If
        End If

        'Verifica tipofolha_tipopessoa
        ' Empresa = pEmpTpFolha  Tipofolha = pTpFolha

        SQLQuery = "SELECT * FROM TIPOFOLHA_TIPOPESSOA"
        ' All three values go into quoted literals with their single quotes doubled.
        SQLQuery = SQLQuery & " WHERE ttpCodEmpresa='" & Replace(pEmpTpFolha, "'", "''") & "'"
        SQLQuery = SQLQuery & " AND ttpTipoFolha='" & Replace(pTpFolha, "'", "''") & "'"
        SQLQuery = SQLQuery & " AND ttpTipoPessoa='" & Replace(vTpPessoa, "'", "''") & "'"
        ' The first recordset is closed before oRs is reused, so the cleanup block only has the
        ' second one to close.
        oRs.Close()
        oRs = Nothing

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)

        ' One matching row is enough; its contents are not read.
        If oRs.EOF = False Then
            CR_fVerifTpPessFolha = 0
        Else
            CR_fVerifTpPessFolha = -1
        End If

' Despite its name, this label is the shared cleanup reached by normal completion, by the early
' GoTo jumps and by Resume from trataERR.
trata:
        If Not oRs Is Nothing Then
            oRs.Close()
        End If
        oRs = Nothing
        SQLQuery = ""

        Exit Function
trataERR:
        ' The message text comes from ErrorToString() here, not from Err.Description.
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica TipoPessoa Folha")
        CR_fVerifTpPessFolha = -1
        Resume trata
    End Function
    ''' <summary>
    ''' Returns 1 when any open process of the session's company (DataEncerramento null) has a
    ''' hearing dated from today through today plus pDiasPrazo days, otherwise 0. With pTipoPesquisa
    ''' 1 the function only checks for such hearings; any other value also lists them in the
    ''' AudienciaVenc summary.
    ''' </summary>
    Public Function CR_fVerifVctoAudiencias(ByVal pCodEmpresa As String, ByVal pDiasPrazo As Short, ByVal pTipoPesquisa As Short) As Short


        On Error GoTo trata

        Dim iRetorno As Short
        Dim oRs As ADODB.Recordset
        Dim SQLQuery As String
        Dim oResumo As CRResMgr80.CRGerenciadorResumos

        Dim vDataMaximoVctoAudic As Date
        SQLQuery = ""
        iRetorno = 0

        ' A zero prazo skips all work: oRs stays Nothing and 0 is returned.
        If pDiasPrazo = 0 Then
        Else

            ' The summary header is written for any value other than 1 and is shown only if rows are found later.
            If pTipoPesquisa <> 1 Then
                oResumo = New CRResMgr80.CRGerenciadorResumos

                With oResumo
                    .CR_DirTemp = CR77LibLogin.HSIS.DiretorioTemp
                    .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.CR1_05CAR
                    .CR_NomeArquivo = "AudienciaVenc"
                    .CR_NroEstacao = CR77LibLogin.HSIS.NroEstacao
                    ' The title includes the number of days, e.g. 5 gives "a Vencer em 5 Dias".
                    .CR_Titulo = "Relação de audiências a Vencer em " & pDiasPrazo & " Dias"

                    .CR_GravaTexto(CR77LibLogin.HSIS.CodEmpresa & " - " & CR77LibLogin.HSIS.NomeEmpresa)
                    .CR_GravaTexto("Data Corrente: " & Today)
                    .CR_GravaTexto("Arquivo: AudienciaVenc")
                    .CR_GravaTexto("*---------------------------------")
                End With

            End If

            ' The upper bound is today plus pDiasPrazo days. With 5, hearings from today to five
            ' days ahead qualify, both ends included because BETWEEN is inclusive. A negative
            ' prazo puts the bound before today, so BETWEEN matches nothing.
            vDataMaximoVctoAudic = CDate(VBLibrary.VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0))
            vDataMaximoVctoAudic = VBLibrary.VB6VariantMethods.DateAdd6("d", pDiasPrazo, vDataMaximoVctoAudic)

            ' The counting branch needs no summary, which is why the resumo object is created only
            ' when the value is not 1.
            If pTipoPesquisa = 1 Then

                SQLQuery = "SELECT "
                SQLQuery = SQLQuery & " CPJ_PROCESSO.CodEmpresa, CPJ_PROCESSO.Reclamacao1, CPJ_PROCESSO.Reclamacao2, CPJ_PROCESSO.Reclamacao3, CPJ_PROCESSO.Reclamacao4, "
                SQLQuery = SQLQuery & " CPJ_FASE_AUDIENCIA.DataAudiencia , CPJ_FASE_AUDIENCIA.HoraAudiencia, "
                SQLQuery = SQLQuery & " CPJ_FASE_AUDIENCIA.Processo, CPJ_ADVOGADO_DEFESA.Nome, CPJ_MOTIVO_AUDIENCIA.Denominacao, CPJ_PROCESSO.DataEncerramento "
                ' Links each process to its phases, to an optional defence lawyer, to the hearing
                ' row that matches the phase on process number, phase type and phase date, and to
                ' an optional hearing reason. The left outer joins keep hearings whose lawyer or
                ' reason is missing.
                SQLQuery = SQLQuery & " FROM (((CPJ_PROCESSO CPJ_PROCESSO INNER JOIN CPJ_PROCESSO_FASE CPJ_PROCESSO_FASE "
                SQLQuery = SQLQuery & " ON CPJ_PROCESSO.NUMERO=CPJ_PROCESSO_FASE.NUMERO) "
                SQLQuery = SQLQuery & " LEFT OUTER JOIN CPJ_ADVOGADO CPJ_ADVOGADO_DEFESA "
                SQLQuery = SQLQuery & " ON CPJ_PROCESSO.CODADVDEFESA=CPJ_ADVOGADO_DEFESA.CODIGO) "
                SQLQuery = SQLQuery & " INNER JOIN CPJ_FASE_AUDIENCIA CPJ_FASE_AUDIENCIA "
                SQLQuery = SQLQuery & " ON ((CPJ_PROCESSO_FASE.NUMERO=CPJ_FASE_AUDIENCIA.PROCESSO) AND (CPJ_PROCESSO_FASE.TIPOFASE=CPJ_FASE_AUDIENCIA.CODFASE)) "
                SQLQuery = SQLQuery & " AND (CPJ_PROCESSO_FASE.DATAFASE=CPJ_FASE_AUDIENCIA.DATAFASE)) "
                SQLQuery = SQLQuery & " LEFT OUTER JOIN CPJ_MOTIVO_AUDIENCIA CPJ_MOTIVO_AUDIENCIA "
                SQLQuery = SQLQuery & " ON CPJ_FASE_AUDIENCIA.CODMOTIVO=CPJ_MOTIVO_AUDIENCIA.CODIGO"
                ' Filters on the session's HSIS.CodEmpresa. The two date literals come from
                ' CR_FormatData for the connection's BDClasse.
                SQLQuery = SQLQuery & " WHERE CPJ_PROCESSO.DATAENCERRAMENTO IS NULL AND CPJ_PROCESSO.CODEMPRESA= '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "' "
                SQLQuery = SQLQuery & " AND (CPJ_FASE_AUDIENCIA.DataAudiencia Between " & CR77Lib.oLib.CR_FormatData(Today, CR77LibLogin.HSIS.BDClasse)
                SQLQuery = SQLQuery & " AND " & CR77Lib.oLib.CR_FormatData(vDataMaximoVctoAudic, CR77LibLogin.HSIS.BDClasse) & ")"
                SQLQuery = SQLQuery & " ORDER BY CPJ_FASE_AUDIENCIA.DATAAUDIENCIA "


                oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)
                If oRs.EOF Then
                    iRetorno = 0
                Else
                    iRetorno = 1
                End If
            Else
                ' The query text is the same as in the counting branch.
                SQLQuery = "SELECT "
                SQLQuery = SQLQuery & " CPJ_PROCESSO.CodEmpresa, CPJ_PROCESSO.Reclamacao1, CPJ_PROCESSO.Reclamacao2, CPJ_PROCESSO.Reclamacao3, CPJ_PROCESSO.Reclamacao4, "
                SQLQuery = SQLQuery & " CPJ_FASE_AUDIENCIA.DataAudiencia , CPJ_FASE_AUDIENCIA.HoraAudiencia, "
                SQLQuery = SQLQuery & " CPJ_FASE_AUDIENCIA.Processo, CPJ_ADVOGADO_DEFESA.Nome, CPJ_MOTIVO_AUDIENCIA.Denominacao, CPJ_PROCESSO.DataEncerramento "
                SQLQuery = SQLQuery & " FROM (((CPJ_PROCESSO CPJ_PROCESSO INNER JOIN CPJ_PROCESSO_FASE CPJ_PROCESSO_FASE "
                SQLQuery = SQLQuery & " ON CPJ_PROCESSO.NUMERO=CPJ_PROCESSO_FASE.NUMERO) "
                SQLQuery = SQLQuery & " LEFT OUTER JOIN CPJ_ADVOGADO CPJ_ADVOGADO_DEFESA "
                SQLQuery = SQLQuery & " ON CPJ_PROCESSO.CODADVDEFESA=CPJ_ADVOGADO_DEFESA.CODIGO) "
                SQLQuery = SQLQuery & " INNER JOIN CPJ_FASE_AUDIENCIA CPJ_FASE_AUDIENCIA "
                SQLQuery = SQLQuery & " ON ((CPJ_PROCESSO_FASE.NUMERO=CPJ_FASE_AUDIENCIA.PROCESSO) AND (CPJ_PROCESSO_FASE.TIPOFASE=CPJ_FASE_AUDIENCIA.CODFASE)) "
                SQLQuery = SQLQuery & " AND (CPJ_PROCESSO_FASE.DATAFASE=CPJ_FASE_AUDIENCIA.DATAFASE)) "
                SQLQuery = SQLQuery & " LEFT OUTER JOIN CPJ_MOTIVO_AUDIENCIA CPJ_MOTIVO_AUDIENCIA "
                SQLQuery = SQLQuery & " ON CPJ_FASE_AUDIENCIA.CODMOTIVO=CPJ_MOTIVO_AUDIENCIA.CODIGO"
                SQLQuery = SQLQuery & " WHERE CPJ_PROCESSO.DATAENCERRAMENTO IS NULL AND CPJ_PROCESSO.CODEMPRESA= '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "' "
                SQLQuery = SQLQuery & " AND (CPJ_FASE_AUDIENCIA.DataAudiencia Between " & CR77Lib.oLib.CR_FormatData(Today, CR77LibLogin.HSIS.BDClasse)
                SQLQuery = SQLQuery & " AND " & CR77Lib.oLib.CR_FormatData(vDataMaximoVctoAudic, CR77LibLogin.HSIS.BDClasse) & ")"
                SQLQuery = SQLQuery & " ORDER BY CPJ_FASE_AUDIENCIA.DATAAUDIENCIA "

                oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)

                If oRs.EOF Then
                    iRetorno = 0
                Else
                    iRetorno = 1
                End If
                oRs = CR77LibLogin.HSIS.BDConexao.Execute(SQLQuery)
                ' Each hearing writes two lines to the summary, in hearing-date order from the
                ' ORDER BY.
                If oRs.EOF Then
                Else
                    Do While Not oRs.EOF

                        ' Left(value & Space(n), n) pads or cuts to a fixed width: "A1" gets 28
                        ' trailing spaces, and a 35-character process number is cut to 30.
                        oResumo.CR_GravaTexto("Processo: " & Left(oRs.Fields("Processo").Value & Space(30), 30) & "   Audiência.: " & Left(oRs.Fields("Denominacao").Value & Space(70), 70))
                        ' HoraAudiencia is read as an unsigned integer and shown with a colon
                        ' before the last two digits: 930 gives 09:30, and 1415 gives 14:15. A
                        ' null or negative value makes the conversion fail, so the function
                        ' returns 0.
                        oResumo.CR_GravaTexto("Data Audiência: " & CDate(oRs.Fields("DataAudiencia").Value).ToString("dd/MM/yyyy") & " - Hora: " & Convert.ToUInt64(oRs.Fields("HoraAudiencia").Value).ToString("00\:00"))
                        oRs.MoveNext()
                    Loop
                    ' The summary is displayed only when at least one hearing was listed.
                    oResumo.CR_ExibeResumo(True)
                End If
            End If
        End If


ErroTrata:


        ' Close runs only when a query was executed. The zero-prazo path and errors raised before
        ' Execute leave oRs as Nothing.
        If Not oRs Is Nothing Then
            oRs.Close()
        End If
        oRs = Nothing

        CR_fVerifVctoAudiencias = iRetorno

        Exit Function
trata:
        ' The caption passed to CR_TrataErros points the user to a module option, and the function
        ' still returns 0.
        iRetorno = 0
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Audiências a Vencer - Verifique o parâmetro 1 em OPÇÕES do Módulo")
        Resume ErroTrata
    End Function
End Class
