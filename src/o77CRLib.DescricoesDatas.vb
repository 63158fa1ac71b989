' Looks up single values in personnel, payroll and accounting tables through the shared connection
' CR77LibLogin.HSIS.BDConexao. Each method builds a SQL string, executes it, reads the first row
' (or every row, for the detailed job description) and closes the recordset. The methods share no
' state other than that connection, so each can be called alone and in any order. Text arguments
' go inside quoted literals with single quotes doubled, while numeric codes are concatenated bare.
' Most methods route errors to a label that returns "" or False and then runs the common cleanup;
' three of them first report the error through CR77Lib.oErr.CR_TrataErros, and three use On Error
' Resume Next instead.
Imports ADODB
Imports VB = Microsoft.VisualBasic

'***************************************************************************************
' "Outras Funções de Tabelas" da Biblioteca de Classes de Objetos
'***************************************************************************************
Partial Friend Class o77CRLib

    ' Purpose : Função que busca os Códigos de Movimentação
    Public Function CR_fGetCodLegalTransf(ByVal pCod As String, ByRef pCodFGTS As String, ByRef pCodRAIS As String, ByRef pCodCAGED As String, ByRef pCodESocial As String) As Boolean
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        ' True only means the query ran, even if no row matched, so a caller tells a missing
        ' movement type apart by finding all four codes still "".
        CR_fGetCodLegalTransf = False
        ' The FGTS, RAIS, CAGED and eSocial codes start empty, so a missing row or a NULL column
        ' hands back "" for them.
        pCodFGTS = ""
        pCodRAIS = ""
        pCodCAGED = ""
        pCodESocial = ""
        sSql = "SELECT * FROM TIPO_MOVIMENTACAO "
        ' Doubling single quotes keeps the value inside the SQL literal; e.g. the code O'X is sent
        ' as 'O''X'.
        sSql = sSql & " WHERE tpmCodTipMovim ='" & Replace(pCod, "'", "''") & "'"
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
        If Not oRs.EOF Then
            If Not IsDBNull(oRs.Fields("tpmCodFGTS").Value) Then
                pCodFGTS = oRs.Fields("tpmCodFGTS").Value
            End If
            If Not IsDBNull(oRs.Fields("tpmCodRAIS").Value) Then
                pCodRAIS = oRs.Fields("tpmCodRAIS").Value
            End If
            If Not IsDBNull(oRs.Fields("tpmCodCAGED").Value) Then
                pCodCAGED = oRs.Fields("tpmCodCAGED").Value
            End If
            If Not IsDBNull(oRs.Fields("tpmCodESocial").Value) Then
                pCodESocial = oRs.Fields("tpmCodESocial").Value
            End If
        End If
        CR_fGetCodLegalTransf = True
Fim:
        ' Reached on success and, through Resume Fim, after an error; the Nothing check covers an
        ' Execute that failed before oRs was assigned.
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        ' Resume Fim clears the error and runs the cleanup block instead of leaving from inside
        ' the handler.
        CR_fGetCodLegalTransf = False
        Resume Fim
    End Function

    ' Purpose : Função que busca o Codigo da Lotação da Pessoa ( PESSOA_FUNC )
    Public Function CR_fGetCodLotPessoa(ByVal pCodPessoa As Integer) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        CR_fGetCodLotPessoa = ""
        sSql = "SELECT pfuCodLotacao FROM PESSOA_FUNC "
        ' pCodPessoa is numeric and goes in unquoted; e.g. 42 gives WHERE pfuCodPessoa = 42.
        sSql = sSql & " WHERE pfuCodPessoa = " & pCodPessoa
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' Without ORDER BY, the first row the database returns is used. A NULL value cannot
            ' convert to String, so it raises an error that the handler turns into "".
            CR_fGetCodLotPessoa = oRs.Fields("pfuCodLotacao").Value
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetCodLotPessoa = ""
        Resume Fim
    End Function

    ' Purpose : Função que Busca a Ocorrencia da GFIP (hcgCodGFIP ou hcgCategTrab - HIST_COD_GFIP)
    ' Parametros : pCodPessoa -> Código da Pessoa
    '              pDataI -> Data Inicial
    '              pDataF -> Data Final
    '              pCodOcorrGfip -> Código retornado
    '              pCampo -> Indica o campo que deverá ser retornado ( 0-hcgOcorrencia, 1-hcgCategTrab )
    Public Function CR_fGetCodOcorrGFIP(ByVal pCodPessoa As Long, ByVal pDataI As String, ByVal pDataF As String, ByRef pCodOcorrGfip As String, Optional ByVal pCampo As Short = 0) As Boolean
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        CR_fGetCodOcorrGFIP = False
        ' Cleared first so that a missing row, a NULL column or an unknown pCampo all hand back
        ' "".
        pCodOcorrGfip = ""
        sSql = "SELECT * FROM HIST_COD_GFIP "
        sSql = sSql & " WHERE hcgCodPessoa = " & pCodPessoa
        ' Keeps only rows dated on or before pDataF. The date literal is built by CR_FormatData
        ' for the connection's BDClasse.
        sSql = sSql & " AND hcgDataCodigo <= " & CR77Lib.oLib.CR_FormatData(pDataF, CR77LibLogin.HSIS.BDClasse)
        ' Newest first, so the first row is the code in force at pDataF; e.g. rows dated January
        ' and March with pDataF in May yield the March row.
        sSql = sSql & " ORDER BY hcgDataCodigo DESC"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' pCampo 0 reads hcgOcorrencia and 1 reads hcgCategTrab; any other value leaves "" and
            ' still returns True.
            If pCampo = 0 Then
                If Not IsDBNull(oRs.Fields("hcgOcorrencia").Value) Then
                    pCodOcorrGfip = Trim(oRs.Fields("hcgOcorrencia").Value)
                End If
            ElseIf pCampo = 1 Then
                If Not IsDBNull(oRs.Fields("hcgCategTrab").Value) Then
                    pCodOcorrGfip = Trim(oRs.Fields("hcgCategTrab").Value)
                End If
            End If
        End If
        CR_fGetCodOcorrGFIP = True
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        ' This handler reports the error through CR_TrataErros before returning False, unlike the
        ' silent handlers around it.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, Nothing, "Busca Ocorrência GFIP")
        CR_fGetCodOcorrGFIP = False
        Resume Fim
    End Function

    ' Purpose : Função que retorna o Grau de Instrução da Caracteristica
    Public Function CR_fGetCodPteCarac(ByVal pAssunto As String, ByVal pCodAssunto As String, Optional ByVal pEsoCodNovo As Short = 0) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        CR_fGetCodPteCarac = ""
        ' pAssunto names the table itself and is inserted unchanged. That table must have
        ' cadCodDetAssunto, plus cadGrauInstESocial or cadCodRAIS depending on pEsoCodNovo.
        sSql = "SELECT * FROM " & pAssunto
        sSql = sSql & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' Only 1 selects the eSocial education grade; 0 or any other value returns the RAIS
            ' code, and IIf maps NULL to "".
            If pEsoCodNovo = 1 Then
                CR_fGetCodPteCarac = IIf(IsDBNull(oRs.Fields("cadGrauInstESocial").Value), "", oRs.Fields("cadGrauInstESocial").Value)
            Else
                CR_fGetCodPteCarac = IIf(IsDBNull(oRs.Fields("cadCodRAIS").Value), "", oRs.Fields("cadCodRAIS").Value)
            End If
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetCodPteCarac = ""
        Resume Fim

    End Function

    ' Purpose : Função que retorna a Denominação do Conceito
    Public Function CR_fGetConceito(ByVal pCodConc As String) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        sSql = "SELECT * FROM TRN_CONCEITO"
        sSql = sSql & " WHERE conCodConceito='" & Replace(pCodConc, "'", "''") & "'"
        sSql = sSql & " AND conCategoria=0" 'Cada tipo de conceito depende da categoria
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        ' The result is set on both branches here because, unlike its neighbours, this method has
        ' no "" preset.
        If oRs.EOF Then
            CR_fGetConceito = ""
        Else
            ' A NULL denomination fails the conversion to String and ends in the handler, which
            ' returns "".
            CR_fGetConceito = oRs.Fields("conDenominacao").Value
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetConceito = ""
        Resume Fim
    End Function
    ' Purpose : Função que retorna a Conta Contábil por MDO
    Public Function CR_fGetContaMDO(ByVal pEmpCtbl As String, ByVal pCodPlano As String, ByVal pContaMestra As String, ByVal pCodMDO As String) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        sSql = "SELECT * FROM CONTA_CONTABIL"
        sSql = sSql & " WHERE ccoCodEmpresa ='" & Replace(pEmpCtbl, "'", "''") & "'"
        sSql = sSql & " AND ccoCodPlanoContas ='" & Replace(pCodPlano, "'", "''") & "'"
        sSql = sSql & " AND ccoCodContaEstrutMestra ='" & Replace(pContaMestra, "'", "''") & "'"
        ' All four keys must match, so the company, chart of accounts, master account and labour
        ' code together pick one account.
        sSql = sSql & " AND ccoCaracFuncCodMaoObra ='" & Replace(pCodMDO, "'", "''") & "'"
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If oRs.EOF Then
            CR_fGetContaMDO = ""
        Else
            ' Prefixing "" makes a NULL exported code come back as "" rather than raising a
            ' conversion error.
            CR_fGetContaMDO = "" & oRs.Fields("ccoCodContabilExportado").Value
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function
Trata_Erro:
        CR_fGetContaMDO = ""
        Resume Fim
    End Function

    ' Purpose : Função que busca o Código do Centro de Resultado
    Public Function CR_fGetCResultado(ByVal pEmp As String, ByVal pCodCCusto As String) As String
        Dim oRs As Recordset
        Dim sSql As String = ""
        On Error GoTo Trata_Erro
        sSql = "SELECT * FROM VINC_CENTRO_RESULTADO "
        sSql = sSql & " WHERE vccCodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
        sSql = sSql & " AND vccCodCentroCusto = '" & Replace(pCodCCusto, "'", "''") & "'"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If oRs.EOF Then
            CR_fGetCResultado = ""
        Else
            ' Trim strips surrounding spaces; e.g. "CR01  " becomes "CR01".
            CR_fGetCResultado = Trim(oRs.Fields("vccCodCentroResultado").Value)
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetCResultado = ""
        Resume Fim
    End Function
    ' Purpose : Função que busca a Descrição da Caracteristica ( Os assuntos são RACA, ESTADOCIVIL, etc. )
    Public Function CR_fGetDescrCarac(ByVal pAssunto As String, ByVal pCodAssunto As String) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        CR_fGetDescrCarac = ""
        ' Same dynamic table as CR_fGetCodPteCarac: the characteristic table named by pAssunto,
        ' here returning its name column.
        sSql = "SELECT * FROM " & pAssunto
        sSql = sSql & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' A NULL cadDenominacao raises a conversion error, and the handler returns "".
            CR_fGetDescrCarac = oRs.Fields("cadDenominacao").Value
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetDescrCarac = ""
        Resume Fim
    End Function

    ' Purpose : Busca CNES para exportação do eSocial
    Public Function CR_f77BuscaInfoCNES(pCodCNES As String, ByRef pFormaContato As String, ByRef pEmail As String) As Boolean
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        ' Here True means a row was found, not just that the query ran, so a missing CNES gives
        ' False with both outputs "".
        CR_f77BuscaInfoCNES = False
        pFormaContato = ""
        pEmail = ""
        sSql = "SELECT * FROM CAD_CNES WHERE codCNES = '" & Replace(pCodCNES, "'", "''") & "'"
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' The "" prefix turns a NULL phone number or e-mail into "".
            pFormaContato = "" & oRs.Fields("Telefone").Value
            pEmail = "" & oRs.Fields("Email").Value
            CR_f77BuscaInfoCNES = True
        End If

Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), Nothing, "Busca Inf.CNES")
        CR_f77BuscaInfoCNES = False
        Resume Fim
    End Function

    ' Purpose : Função que verifica se existe alguma caracteristica que possa ser utilizada como padrão
    Public Function CR_fGetDescrCaracPadrao(ByVal pAssunto As String, ByVal pCodAssunto As String, ByRef pCodAssuntoRet As String, ByRef pDenominacaoRet As String) As Boolean
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        sSql = "SELECT * FROM " & pAssunto
        ' With an empty pCodAssunto the WHERE is left out and the whole table is read, so the
        ' sorted first row becomes the default.
        If pCodAssunto <> "" Then
            sSql = sSql & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"
        End If
        ' Ascending order makes the first row the lowest code; e.g. codes 03, 01 and 02 yield 01.
        sSql = sSql & " ORDER BY cadCodDetAssunto ASC"
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' The ByRef outputs are written only when a row exists; otherwise they keep the
            ' caller's values and the result stays at its default False.
            pCodAssuntoRet = oRs.Fields("cadCodDetAssunto").Value
            pDenominacaoRet = oRs.Fields("cadDenominacao").Value
            CR_fGetDescrCaracPadrao = True
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        ' Errors end silently with the default False and with the outputs as far as they were set.
        Resume Fim
    End Function

    ' Purpose : Função que busca a Descrição do Cargo
    ' Parametros : pEmp -> Código da Empresa
    '              pCodCargo -> Código do Cargo
    '              pTipoDescr -> Indica o tipo da descrição a ser retornada  (1-DESCRIÇÃO SUMÁRIA, 2-DESCRIÇÃO DETALHADA, 3-DESCRIÇÃO REQUISITOS)
    '              pDescrCargo -> Descrição passada por referencia
    Public Function CR_fGetDescrCargo(ByVal pEmp As String, ByVal pCodcargo As String, ByVal pTipoDescr As Short, ByRef pDescrCargo As String) As Boolean
        Dim sSql As String = ""
        Dim oRs As Recordset
        Dim sAux As String = ""
        On Error GoTo Trata_Erro
        CR_fGetDescrCargo = False
        pDescrCargo = ""
        ' Types 1 and 3 read the same single-row table and differ only in the columns joined
        ' below; type 2 reads numbered text segments instead.
        Select Case pTipoDescr
            Case 1, 3
                sSql = "SELECT * FROM CES_CARGO_DESCRICAO "
                sSql = sSql & " WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
                sSql = sSql & " AND CodCargo='" & Replace(pCodcargo, "'", "''") & "'"
            Case 2
                sSql = "SELECT * FROM CES_CARGO_DESCR_DET "
                sSql = sSql & " WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
                sSql = sSql & " AND CodCargo='" & Replace(pCodcargo, "'", "''") & "'"
                sSql = sSql & " ORDER BY NroSegmento ASC "
        End Select

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            If pTipoDescr = 1 Then 'SUMARIA
                ' Each part is prefixed with "" so a NULL part adds nothing; e.g. "Opera", NULL,
                ' "dor", NULL gives "Operador".
                pDescrCargo = "" & oRs.Fields("DescrSumaria").Value & "" & oRs.Fields("DescrSumaria1").Value & "" & oRs.Fields("DescrSumaria2").Value & "" & oRs.Fields("DescrSumaria3").Value
            ElseIf pTipoDescr = 2 Then 'DETALHADA
                pDescrCargo = ""
                ' Joins TextoSegmento from every row in NroSegmento order; e.g. segment 1 "Executa
                ' " and segment 2 "tarefas" give "Executa tarefas".
                While Not oRs.EOF
                    sAux = "" & oRs.Fields("TextoSegmento").Value
                    pDescrCargo = pDescrCargo & sAux
                    oRs.MoveNext()
                End While
            ElseIf pTipoDescr = 3 Then 'Requisitos
                pDescrCargo = "" & oRs.Fields("DescrRequis1").Value & "" & oRs.Fields("DescrRequis2").Value & "" & oRs.Fields("DescrRequis3").Value & "" & oRs.Fields("DescrRequis4").Value
            End If
        End If
        ' True even when no description exists, in which case pDescrCargo is "".
        CR_fGetDescrCargo = True
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, Nothing, "Busca Descrição do Cargo")
        CR_fGetDescrCargo = False
        Resume Fim
    End Function

    ' Purpose : Função que busca a Descrição da Atividade da Função
    Public Function CR_fGetDescrFuncao(ByVal pEmp As String, ByVal pCodFuncao As Short) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        Dim sDescr As String = ""
        On Error GoTo Trata_Erro
        CR_fGetDescrFuncao = ""
        sSql = "SELECT * FROM SAU_LOTACAO_CARGO "
        sSql = sSql & " WHERE slcCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        ' pCodFuncao is a Short and is concatenated without quotes.
        sSql = sSql & " AND slcCodFuncao = " & pCodFuncao

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' The first part has no NULL check, so a NULL there sends control to the handler and
            ' the result is "". NULLs in the three continuation columns are skipped instead.
            sDescr = oRs.Fields("slcDescricaoAtividade").Value
            If Not IsDBNull(oRs.Fields("slcDescricaoAtividade1").Value) Then
                sDescr = sDescr & oRs.Fields("slcDescricaoAtividade1").Value
            End If
            If Not IsDBNull(oRs.Fields("slcDescricaoAtividade2").Value) Then
                sDescr = sDescr & oRs.Fields("slcDescricaoAtividade2").Value
            End If
            If Not IsDBNull(oRs.Fields("slcDescricaoAtividade3").Value) Then
                sDescr = sDescr & oRs.Fields("slcDescricaoAtividade3").Value
            End If
            CR_fGetDescrFuncao = sDescr
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetDescrFuncao = ""
        Resume Fim
    End Function

    ' Purpose : Função que retorna a Descrição do Historico Contábil e do Complemento de Historico
    ' Parametros : pEmp -> Codigo da Empresa
    '              pCodHist -> Código do Histórico
    '              ptipo = 0 -> Historico Contabil
    '              ptipo = 1 -> Complemento de Historico
    Public Function CR_fGetDescrHistCtbl(ByVal pEmp As String, ByVal pCodHist As Short, ByVal pTipo As Short) As String
        Dim oRs As Recordset
        Dim sSql As String = ""
        ' Errors skip to the next line instead of jumping to a handler, which is why the cleanup
        ' at the end has no Fim label.
        On Error Resume Next

        ' Only 0 selects HISTORICO_CONTABIL; every other value, not just 1, selects
        ' COMPL_HISTORICO, and the same test picks the column read below.
        If pTipo = 0 Then
            sSql = "SELECT * FROM HISTORICO_CONTABIL "
            sSql = sSql & " WHERE hisCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            sSql = sSql & " AND hisCodhistorico = " & pCodHist
        Else
            sSql = "SELECT * FROM COMPL_HISTORICO "
            sSql = sSql & " WHERE cplCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            sSql = sSql & " AND cplCodComplHistorico = " & pCodHist
        End If

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If oRs.EOF Then
            CR_fGetDescrHistCtbl = ""
        Else
            If pTipo = 0 Then
                CR_fGetDescrHistCtbl = oRs.Fields("hisDenominacao").Value
            Else
                CR_fGetDescrHistCtbl = oRs.Fields("cplComplemento").Value
            End If
        End If

        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
    End Function

    ' Purpose : Função que retorna a Descrição do Tipo de Movimentação
    Public Function CR_fGetDescrTpMov(ByVal pTpMov As String) As String
        Dim oRs As Recordset
        Dim sSql As String = ""
        On Error Resume Next
        ' Same TIPO_MOVIMENTACAO row that CR_fGetCodLegalTransf reads, here returning its name.
        sSql = "SELECT * FROM TIPO_MOVIMENTACAO WHERE tpmCodTipMovim = '" & Replace(pTpMov, "'", "''") & "'"
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        ' Errors are skipped line by line, as in CR_fGetDescrHistCtbl, and the recordset is closed
        ' at the end whatever happened.
        If oRs.EOF Then
            CR_fGetDescrTpMov = ""
        Else
            CR_fGetDescrTpMov = oRs.Fields("tpmDenominacao").Value
        End If

        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        sSql = ""
    End Function

    ' Purpose : Função que busca a Data de Admissão da pessoa
    Public Function CR_fGetDtAdm(ByVal pCodPessoa As Integer) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        CR_fGetDtAdm = ""
        sSql = "SELECT pfuDtInicioContrato FROM PESSOA_FUNC "
        sSql = sSql & " WHERE pfuCodPessoa = " & pCodPessoa
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' When the column comes back as a date, the assignment converts it to String in the
            ' current culture's date format.
            CR_fGetDtAdm = oRs.Fields("pfuDtInicioContrato").Value
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetDtAdm = ""
        Resume Fim
    End Function

    ' Purpose : Função que busca a Data de Nascimento da pessoa
    Public Function CR_fGetDtNascim(ByVal pCodPessoa As Integer) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        CR_fGetDtNascim = ""
        sSql = "SELECT pfiDataNascim FROM PESSOA_FISICA "
        ' Same pattern as CR_fGetDtAdm, but it reads the birth date from PESSOA_FISICA.
        sSql = sSql & " WHERE pfiCodPessoa = " & pCodPessoa
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            CR_fGetDtNascim = oRs.Fields("pfiDataNascim").Value
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetDtNascim = ""
        Resume Fim
    End Function

    ' Purpose : Função que Busca a Data de Nascimento do Dependente
    Public Function CR_fGetDtNascimDep(ByVal pCodPessoa As Integer, ByVal pNroDep As Short) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        CR_fGetDtNascimDep = ""

        sSql = "SELECT * FROM DEPENDENTE "
        sSql = sSql & " WHERE depCodPessoa=" & pCodPessoa
        ' Person and dependent number together identify one dependent; both are numeric and
        ' unquoted.
        sSql = sSql & " AND depNroDepend=" & pNroDep

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' A NULL birth date fails the conversion to String, and the handler then leaves the ""
            ' preset.
            CR_fGetDtNascimDep = oRs.Fields("depDataNascDep").Value
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        ' This handler sets nothing, so the "" assigned at the start is what an error returns.
        Resume Fim
    End Function

    ' Purpose : Função que busca o Código da Empresa da Pessoa
    Public Function CR_fGetEmpresaPessoa(ByVal pCodPessoa As Integer) As String
        Dim sSql As String = ""
        Dim oRs As Recordset
        On Error GoTo Trata_Erro
        CR_fGetEmpresaPessoa = ""
        sSql = "SELECT * FROM MATRICULA_EXTERNA "
        sSql = sSql & " WHERE mteCodPessoa = " & pCodPessoa

        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If Not oRs.EOF Then
            ' Without ORDER BY, a person with several MATRICULA_EXTERNA rows gets whichever the
            ' database returns first.
            CR_fGetEmpresaPessoa = oRs.Fields("mteCodEmpresa").Value
        End If
Fim:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

Trata_Erro:
        CR_fGetEmpresaPessoa = ""
        Resume Fim
    End Function

    ' Purpose : Busca a estabilidade da licença maternidade do sindicato
    Public Function CR_fGetEstabilSindicato(ByVal pCodSind As String) As Short
        ' Any failure, such as a value too large for a Short, skips the failing line and leaves
        ' the 0 preset in place.
        On Error Resume Next
        Dim sSql As String = "SELECT * FROM SINDICATO "
        Dim oRs As Recordset
        CR_fGetEstabilSindicato = 0

        sSql = sSql & " WHERE sinCodSindicato = '" & Replace(pCodSind, "'", "''") & "'"
        oRs = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        If oRs.EOF Then
            CR_fGetEstabilSindicato = 0
        Else
            ' NULL means no stability period and returns 0, the same as a missing union.
            If Not IsDBNull(oRs.Fields("sinEstabilLicMater").Value) Then
                CR_fGetEstabilSindicato = oRs.Fields("sinEstabilLicMater").Value
            Else
                CR_fGetEstabilSindicato = 0
            End If
        End If
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
    End Function

End Class
