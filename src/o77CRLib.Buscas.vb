Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Friend Class o77CRLib

    Public Function CR_fAlteraSituacao(pCodPessoa As Integer, pDtIni As String, pDtFim As String, pSit As String) As Boolean

        ' Insere ou atualiza linha de acordo com o parametro pSit

        ' PARAMETROS:  Codigo da Pessoa
        '              Data de Inicio
        '              Data de Fim
        '              Codigo da Situcao

        ' RETORNO: True ou False

        Dim vComando As String = ""

        On Error GoTo CR_fAlteraSituacao_Err

        vComando = "SELECT * FROM SITUACAO_PESSOA  "
        vComando = vComando & " WHERE sitCodPessoa=" & pCodPessoa
        vComando = vComando & " AND sitDataInicio=" & oLib.CR_FormatData(pDtIni, mvarTipoBanco)
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)

        If Tabela.EOF Then
            vComando = "INSERT INTO SITUACAO_PESSOA"
            vComando = vComando & "(sitCodPessoa,sitDatainicio,sitDataFim,sitCodSituacao)"
            vComando = vComando & " VALUES ("
            vComando = vComando & pCodPessoa & ","
            vComando = vComando & oLib.CR_FormatDataEdit(pDtIni, mvarTipoBanco, "") & ","
            vComando = vComando & oLib.CR_FormatDataEdit(pDtFim, mvarTipoBanco, "") & ","
            ' Single quotes are doubled so the value stays inside the SQL string literal. The
            ' other lookups quote their text parameters the same way.
            vComando = vComando & "'" & Replace(pSit, "'", "''") & "')"
        Else
' When the error handler returns 4 on a failed write, execution resumes here. The command is then
' rebuilt as an UPDATE for the same person and start date, and the write is retried.
CR_fAlteraSituacao_Atualiza:
            vComando = "UPDATE SITUACAO_PESSOA"
            vComando = vComando & " SET sitDataFim = " & oLib.CR_FormatDataEdit(pDtFim, mvarTipoBanco, "") & ","
            vComando = vComando & " sitCodSituacao = '" & Replace(pSit, "'", "''") & "'"
            vComando = vComando & " WHERE sitCodPessoa=" & pCodPessoa
            vComando = vComando & " AND sitDataInicio=" & oLib.CR_FormatData(pDtIni, mvarTipoBanco)
        End If

        HSIS.BDConexao.Execute(vComando)

        CR_fAlteraSituacao = True

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fAlteraSituacao_Err:
        ' A result of 4 from the error handler retries the write as an update. Any other result
        ' returns False and goes to the recordset cleanup.
        If oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Atualiza Situação") = 4 Then
            Resume CR_fAlteraSituacao_Atualiza
        End If
        CR_fAlteraSituacao = False
        Resume 24

    End Function
    Public Function CR_fBuscaConceito(pPontos As Integer, pCdConc As String, pEscala As Short) As String

        ' Busca a denominação de um conceito baseado numa pontuação ou código
        ' Parametros: 1 - Pontos ou "-1" se passa pelo código do conceito
        '             2 - Código do Conceito
        '             3 - Escala
        ' Retorno: Denominação do conceito

        Dim vComando As String = ""

        On Error GoTo CR_fBuscaConceito_Err
        CR_fBuscaConceito = ""

        '-- Buscando id de conceitos

        vComando = "SELECT * FROM TRN_CONCEITO"
        ' -1 selects lookup by code within the scale. Because of this, a score of -1 can never be
        ' looked up by points.
        If pPontos = -1 Then
            vComando = vComando & " WHERE conCodConceito='" & Replace(pCdConc, "'", "''") & "'"
            vComando = vComando & " AND conCategoria=" & pEscala
        Else
            vComando = vComando & " WHERE conCategoria=" & pEscala
        End If
        vComando = vComando & " ORDER BY conCodConceito ASC"

Debug.Print(vComando)
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)

        Dim NtMin As Double
        Dim NtMx As Double

        If Not Tabela.EOF Then
            If pPontos <> -1 Then
                While Not Tabela.EOF
                    NtMin = oLib.CR_fFormataValor(Tabela.Fields("conNotaMinima").Value)
                    NtMx = oLib.CR_fFormataValor(Tabela.Fields("conNotaMaxima").Value)
                    ' Both bounds are strict. For a row with minimum 5 and maximum 10, a score of
                    ' 7 matches but 5 or 10 do not. A maximum of 0 means no upper limit. The first
                    ' matching row in code order wins, and the result stays "" when no row
                    ' matches.
                    If NtMin < pPontos AndAlso (NtMx > pPontos Or NtMx = 0) Then
Debug.Print (pPontos & " " & NtMin & " " & NtMx)
                        CR_fBuscaConceito = Tabela.Fields("conDenominacao").Value
                        Exit While
                    End If
                    Tabela.MoveNext()
                End While ' Loop para cada conceito
            Else
                ' In lookup by code, the first row's denomination is returned.
                CR_fBuscaConceito = Tabela.Fields("conDenominacao").Value
            End If
        End If ' Conceito encontrado

CR_fBuscaConceito_Fim:  ' Finaliza função
24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fBuscaConceito_Err:
        oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Conceitos")
        CR_fBuscaConceito = ""
        Resume 24

    End Function
    Public Function CR_fBuscaCPF(CodPessoa As Integer) As String

        ' Parametros: Código da Pessoa

        ' Retorno: CPF

        Dim vComando As String = ""

        On Error GoTo CR_fBuscaCPF_Err

        vComando = "SELECT pfiCPFNumeroDigito FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not Tabela.EOF Then
            ' A NULL CPF cannot be assigned to the String result. That case goes to the handler,
            ' which returns "".
            CR_fBuscaCPF = Tabela.Fields("pfiCPFNumeroDigito").Value
        Else
            CR_fBuscaCPF = ""
        End If

        vComando = ""

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fBuscaCPF_Err:
        oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Busca CPF")
        CR_fBuscaCPF = ""
        Resume 24

    End Function
    Public Function CR_fBuscaCPFDependente(pCodPessoa As Integer, pNroDep As Short) As String

        ' Retorna o CPF de um dependente

        ' Parametros: Cód do Empregado
        '             Numero do dependente

        ' Retorno: CPF 

        Dim vComando As String = ""

        On Error GoTo CR_fBuscaCPFDependente_Err

        CR_fBuscaCPFDependente = ""

        vComando = "SELECT * FROM DEPENDENTE "
        vComando = vComando & " WHERE depCodPessoa=" & pCodPessoa
        vComando = vComando & " AND depNroDepend=" & pNroDep
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not Tabela.EOF Then
            CR_fBuscaCPFDependente = Tabela.Fields("depCPFNumeroDigito").Value
        End If

CR_fBuscaCPFDependente_Fim:  ' Finaliza função
24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fBuscaCPFDependente_Err:
        ' Errors return "" without any message, because the result was cleared before the query.
        Resume CR_fBuscaCPFDependente_Fim

    End Function
    Public Function CR_fBuscaEmpNome(pCodEmp As String) As String

        ' Busca o Nome da Empresa

        ' Parametros: Codigo da Empresa

        ' Retorno: String contendo o Nome

        Dim vComando As String = ""

        ' Errors are ignored here, so the caller cannot tell a missing company from a failed
        ' query.
        On Error Resume Next

        ' Only the licence and station counts are reset. mvarEmpNome keeps its previous value when
        ' the company is not found.
        mvarNrolicenca = 0
        mvarNroEstacoes = 0

        CR_fBuscaEmpNome = ""
        ' mvarEsquema is placed directly before the table name. It must be empty or end with the
        ' separator the database expects.
        vComando = "SELECT * FROM " & mvarEsquema & "EMPRESA "
        vComando = vComando & " WHERE empCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)

        If Not Tabela.EOF Then
            CR_fBuscaEmpNome = Tabela.Fields("empRazaoSocial").Value
            mvarEmpNome = Tabela.Fields("empRazaoSocial").Value
            mvarNrolicenca = Tabela.Fields("empNroLicenca").Value
            mvarNroEstacoes = Tabela.Fields("empNroEstacoes").Value
        End If

        Tabela.Close()
        Tabela = Nothing

    End Function
    Public Function CR_fBuscaEmpNomeFantasia(pCodEmp As String) As String

        ' Busca o Nome Fantasia da Empresa

        ' Parametros: Codigo da Empresa

        ' Retorno: String contendo o Nome

        Dim Tabela As Recordset
        Dim vComando As String = ""

        On Error Resume Next

        vComando = "SELECT * FROM EMPRESA WHERE empCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "' "
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Tabela.EOF Then
            CR_fBuscaEmpNomeFantasia = ""
        Else
            CR_fBuscaEmpNomeFantasia = Tabela.Fields("empNomeFantasia").Value
        End If
        Tabela.Close()
        Tabela = Nothing

    End Function
    Public Function CR_fBuscaFaltas(pCodPess As Integer, Mes As Short, Referencia As Short, Rubrica As Short, TpFolha As String, Secundaria As String, DtRef As String) As Double

        ' Busca o acumulo de faltas de um empregado numa determinada rubrica

        ' Parametros: 1 - Cod Pessoa
        '             2 - Mapa de meses anteriores a DtRef (obrigatorio)
        '             3 - 0 Verifica Ref. , 1 Verifica Valor
        '             4 - Rubrica
        '             5 - Tipo Folha
        '             6 - Folha Secund ou Caracteristica 
        '             7 - Data de Referencia

        ' Retorno: Double com valor da soma de faltas 

        Const NOME_FUNCAO As String = "Busca Faltas Acumuladas" 'Nome desta funcao.

        On Error GoTo CR_fBuscaFaltas_Err

        Dim vComando As String = ""
        Dim vTabela As Recordset

        Dim CompetIni As Integer
        Dim CompetFim As Integer

        Dim DtRefIni As String = ""
        Dim DtRefFim As String = ""

        Dim mvarValor As Double

        '###############################################
        '#    TABELAS UTILIZADAS NA CLASSE CRLIB DESTE  #
        '# ARQUIVO                                     #
        '# OBS: Tabelas utilizadas, mesmo quando       #
        '#      atraves de outras classes como o caso  #
        '#      de parametros ou roteiro               #
        '###############################################

        'FICHAFINANC_DETALHE
        'RUBRICA

        '---------------------------------------------

        If Not VB6Methods.IsDate6(DtRef) Then
            oErr.CR_Msg(22, 16, NOME_FUNCAO)
            CR_fBuscaFaltas = 0
            ' vTabela has not been assigned yet, so the cleanup skips Close.
            GoTo 24
        End If

        'Busca a competência da data dada como parametro DtRef
        DtRefFim = DtRef
        ' Builds yyyymm from the reference date. Format "0#" pads the month to two digits, so
        ' March 2024 gives 202403 and not 20243.
        CompetFim = CInt(CStr(Year(CDate(DtRefFim))) & VB6Methods.Format6(Month(CDate(DtRefFim)), "0#", 0, 0))

        ' A Secundaria starting with "@" carries the range start in its last 10 characters. It is
        ' then cleared, so the payroll type and characteristic filters below are not applied.
        If Left(Secundaria, 1) = "@" Then
            'Verifica data do ultimo recalculo/rescisao
            DtRefIni = Right(Secundaria, 10)
            CompetIni = CInt(CStr(Year(CDate(DtRefIni))) & VB6Methods.Format6(Month(CDate(DtRefIni)), "0#", 0, 0))
            Secundaria = ""
        Else
            'Busca o inicio do Intervalo Acumulo (Mes anterior ao parametro)
            DtRefIni = VB6VariantMethods.DateAdd6("m", Mes * -1 + 1, CDate(DtRefFim))
            CompetIni = CInt(CStr(Year(CDate(DtRefIni))) & VB6Methods.Format6(Month(CDate(DtRefIni)), "0#", 0, 0))
        End If


        vComando = "SELECT sum(finValorReferencia) as SR, Sum(finValorMonetario) As SV"
        vComando = vComando & " FROM FICHAFINANC_DETALHE WHERE "
        vComando = vComando & " finCodPessoa=" & pCodPess
        ' Competences are yyyymm integers, so the range is inclusive. With Mes = 3 and DtRef in
        ' March 2024, the sum covers 202401 through 202403. Mes = 1 covers only the reference
        ' month. Mes = 0 starts one month after the end, matches nothing and gives 0.
        vComando = vComando & " AND finDataCompet >= " & CompetIni
        vComando = vComando & " AND finDataCompet <= " & CompetFim

        If Trim(Secundaria) <> "" Then
            ' TpFolha only matters when a secondary payroll is given. A blank or non-numeric value
            ' is replaced by 0 so the generated SQL stays numeric.
            If Trim(TpFolha) = "" Or Not IsNumeric(TpFolha) Then TpFolha = 0
            vComando = vComando & " AND finTipoFolhaSecund='" & Replace(Secundaria, "'", "''") & "'"
            vComando = vComando & " AND finCaracFolha=" & TpFolha
        End If
        vComando = vComando & " AND finCodigoRubrica=" & Rubrica

        mvarValor = 0

        vTabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not vTabela.EOF Then
            ' Referencia 0 sums the reference quantities, and any other value sums the monetary
            ' amounts.
            If Referencia = 0 Then
                ' SUM yields NULL when no rows match. The "0" prefix lets a null total come out as
                ' 0.
                mvarValor = oLib.CR_fFormataValor(0 & vTabela.Fields("SR").Value)
            Else
                mvarValor = oLib.CR_fFormataValor(0 & vTabela.Fields("sV").Value)
            End If
        End If

        'Saida da função
        CR_fBuscaFaltas = mvarValor

        'Finaliza função
24:     If Not vTabela Is Nothing Then
25:         vTabela.Close()
        End If
        vTabela = Nothing

        Exit Function

CR_fBuscaFaltas_Err:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, NOME_FUNCAO)
        Resume 24

    End Function
    Public Function CR_fBuscaFeriasCompet(pCodPess As Integer, pCompet As Integer, ByRef pFeriaUm As String, ByRef pFeriaDois As String) As Boolean

        ' Função que busca primeira e segunda data de férias dentro de 
        ' uma competência
        ' Parâmetros: Código da Pessoa
        '             Competência
        '             Primeira data de férias encontrada (Passagem por Ref)
        '             Segunda data de férias encontrada (Passagem por Ref)

        ' Retorno: Booleano indicando se foram encontradas datas

        On Error GoTo CR_fBuscaFeriasCompet_Err

        Dim Tabela As Recordset
        Dim vComando As String = "SELECT fihDtInicVigencia"
        Dim I As Short

        CR_fBuscaFeriasCompet = False

        ' Both outputs are cleared first so values from an earlier call never remain.
        pFeriaUm = ""
        pFeriaDois = ""

        vComando = vComando & " FROM FICHAFINANC_HEADER, TIPOFOLHA WHERE "
        vComando = vComando & " fihCodPessoa=" & pCodPess
        vComando = vComando & " AND fihDataCompet = " & pCompet
        vComando = vComando & " AND fihTipoFolhaSecund = tflCodFolha"
        ' Only payroll headers whose payroll type has tflTipoFolha = 1 are counted, ordered by
        ' start date.
        vComando = vComando & " AND tflTipoFolha = 1"
        vComando = vComando & " ORDER BY fihDtInicVigencia"

        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not Tabela.EOF Then
            I = 0
            While Not Tabela.EOF
                I = I + 1
                If I = 1 Then
                    pFeriaUm = Tabela.Fields("fihDtInicVigencia").Value
                ElseIf I = 2 Then
                    pFeriaDois = Tabela.Fields("fihDtInicVigencia").Value
                End If
                Tabela.MoveNext()
            End While
            ' Returns True only when at least two dates were found. With a single date, pFeriaUm
            ' is filled but the result is False. A third or later date is ignored.
            If I > 1 Then
                CR_fBuscaFeriasCompet = True
            End If
        End If

CR_fBuscaFeriasCompet_Fim:  ' Finaliza função
24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fBuscaFeriasCompet_Err:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Férias na Competência")
        CR_fBuscaFeriasCompet = False
        Resume 24

    End Function
    Public Function CR_fBuscaGrauInstr(CodPessoa As Integer) As String

        ' Busca Grau de Instrução de um empregado

        'Parametros: Codigo da Pessoa 

        'Retorno: String com grau de instrução

        Dim vComando As String = ""
        Dim CRErrSeq As Short

        On Error GoTo Fim_Err

        vComando = "SELECT pfiGrauInstrucao FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not Tabela.EOF Then
            CR_fBuscaGrauInstr = Trim(Tabela.Fields("pfiGrauInstrucao").Value)
        Else
            CR_fBuscaGrauInstr = ""
        End If

        vComando = ""

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function
Fim_Err:
        ' Se houver erro.
        CRErrSeq = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Grau Instrução", 0)
        CR_fBuscaGrauInstr = ""
        Resume 24
    End Function
    Public Function CR_fBuscaPIS(CodPessoa As Integer) As String

        ' Parametros: Cod da Pessoa

        ' Retorno: String com numero de PIS

        Dim vComando As String = ""

        On Error GoTo CR_fBuscaPIS_Err

        vComando = "SELECT pfiPISNumeroDigito FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not Tabela.EOF Then
            ' Concatenating with "" turns a NULL PIS into "" instead of raising an error.
            CR_fBuscaPIS = "" & Tabela.Fields("pfiPISNumeroDigito").Value
        Else
            CR_fBuscaPIS = ""
        End If
        vComando = ""

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fBuscaPIS_Err:
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca PIS")
        CR_fBuscaPIS = ""
        Resume 24

    End Function
    Public Function CR_fBuscaRG(CodPessoa As Integer) As String

        ' Busca o numero do RG

        ' Parametros: Codigo Pessoa

        ' Retorno: String contendo do numero de RG

        Dim vComando As String = ""
        Dim CRErrSeq As Short

        On Error GoTo Fim_Err

        vComando = "SELECT pfiDINumero FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not Tabela.EOF Then
            CR_fBuscaRG = Tabela.Fields("pfiDINumero").Value
        Else
            CR_fBuscaRG = ""
        End If

        vComando = ""

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function
Fim_Err:
        ' Se houver erro.
        CRErrSeq = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca RG", 0)
        CR_fBuscaRG = ""
        Resume 24
    End Function
    Public Function CR_fBuscaRI(pLexeme As String) As Short

        ' Retorna o numero do reg interno
        ' Parametros: O codigo do REG INTERNO
        ' Retorno: Codigo interno
        ' Variaveis INTERNAS: I_iRITipo que conterá o tipo do dado no REGINTERNO

        Dim vComando As String = ""

        On Error GoTo Fim_Err

        vComando = "SELECT * FROM REGINTERNO "
        vComando = vComando & " WHERE rgiCodigo='" & Replace(pLexeme, "'", "''") & "'"
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Tabela.EOF Then
            CR_fBuscaRI = -1
            ' I_iRITipo is always set together with the result, and both are -1 when the code is
            ' missing or on error.
            CRObsoletas.I_iRITipo = -1
        Else
            ' The number comes from the code starting at its third character. Val stops at the
            ' first non-digit, so a code with no digits there gives 0. A value too large for a
            ' Short fails and goes to the handler, which returns -1.
            CR_fBuscaRI = Val(Mid(Tabela.Fields("rgiCodigo").Value, 3))
            CRObsoletas.I_iRITipo = Val(Tabela.Fields("rgiTipoDado").Value)
        End If

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function
Fim_Err:
        CR_fBuscaRI = -1
        CRObsoletas.I_iRITipo = -1
        Resume 24
    End Function
    Public Function CR_fBuscaValorPassagem(pCodLinha As String) As Boolean

        ' Busca o valor de uma passagem de uma linha de ônibus

        ' Parametros: Codigo da Linha

        ' Retorno: Boolean

        Dim vComando As String = ""

        On Error GoTo CR_fBuscaValorPassagem_Err

        CR_fBuscaValorPassagem = False

        vComando = "SELECT * FROM LINHA_PRECO WHERE lprCodLinha = '" & Replace(pCodLinha, "'", "''") & "'"
        vComando = vComando & " ORDER BY lprDataPreco DESC"
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not Tabela.EOF Then
            ' Rows are ordered by price date descending, so the first row is the latest fare. The
            ' fare is returned through mvarValorPassagem, not the function result.
            mvarValorPassagem = oLib.CR_fFormataValor(Tabela.Fields("lprValorPassagem").Value)
        Else
            ' A line with no prices still returns True with a fare of 0. False means only that an
            ' error occurred.
            mvarValorPassagem = 0
        End If

        CR_fBuscaValorPassagem = True

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing


        Exit Function

CR_fBuscaValorPassagem_Err:
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Valor Passagem")
        ' On error mvarValorPassagem is not reset and keeps the fare from an earlier call.
        CR_fBuscaValorPassagem = False

        Resume 24

    End Function
    Public Function CR_fCadFilialVazio() As Boolean

        'Verifica se a tabela FILIAL está vazia
        'Retorno: Boolean indicando se está vazia

        On Error GoTo CR_fCadFilialVazio_Err

        Dim vComando As String = "SELECT Count(filNroFilial) as C FROM FILIAL "
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        CR_fCadFilialVazio = False

        If Tabela.EOF Then
            CR_fCadFilialVazio = True
        ElseIf Tabela.Fields("c").Value = 0 Then
            CR_fCadFilialVazio = True
        Else
            CR_fCadFilialVazio = False
        End If

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fCadFilialVazio_Err:
        ' Any error is reported as an empty FILIAL table.
        CR_fCadFilialVazio = True

        Resume 24

    End Function
    ''' <summary>
    ''' The result is a Short, so a found union comes back as -1 (True converted) and a missing one
    ''' as 0.
    ''' </summary>
    Public Function CR_fChecaSindTabSal(pEmp As String, pCodTab As String, pSind As String) As Short

        ' Checa se o Sindicato existe para a Tabela Salarial

        ' Parametros: Código da Empresa 
        '             Código da Tabela Salarial
        '             Código do Sindicato

        ' Retorno: False ou True 

        On Error GoTo CR_fChecaSindTabSal_Err

        Dim Tabela As Recordset
        Dim vComando As String = ""

        Dim mvarExisteSindicato As Boolean = False

        ' A blank union code returns False without querying. Tabela stays Nothing, so the cleanup
        ' skips Close.
        If Trim(pSind) <> "" Then
            vComando = "SELECT * FROM TABELA_SALARIAL "
            vComando = vComando & " WHERE tbsCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            vComando = vComando & " AND tbsCodTabela = '" & Replace(pCodTab, "'", "''") & "'"
            vComando = vComando & " AND tbsCodSindicato='" & Replace(pSind, "'", "''") & "'"
            Tabela = HSIS.BDConexao.Execute(vComando, , 0)
            If Not Tabela.EOF Then
                mvarExisteSindicato = True
            End If
        End If

CR_fChecaSindTabSal_Fim:
        CR_fChecaSindTabSal = mvarExisteSindicato
24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fChecaSindTabSal_Err:
        ' Se ocorreu erro.

        mvarExisteSindicato = False
        Resume CR_fChecaSindTabSal_Fim

    End Function
    Public Function CR_fEDGetNomeGrupoQuestao(pCodGrupo As String) As String

        Dim vComando As String = ""

        On Error GoTo CR_fEDGetNomeGrupoQuestao_Err

        vComando = "SELECT * FROM RES_QUESTAO_GRUPO WHERE"
        vComando = vComando & " egrCodGrupo='" & Replace(pCodGrupo, "'", "''") & "'"
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)

        If Tabela.EOF Then
            CR_fEDGetNomeGrupoQuestao = ""
        Else
            CR_fEDGetNomeGrupoQuestao = Tabela.Fields("egrDenominacao").Value
        End If

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fEDGetNomeGrupoQuestao_Err:
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Nome do Grupo de Questões")
        CR_fEDGetNomeGrupoQuestao = ""
        Resume 24

    End Function
    Public Function CR_fExisteConteudo(pSql As String, pOnde As String) As Boolean

        ' Verifica se a consulta retorna valores

        ' Parametros: String contendo a Consulta a ser executada
        '             Texto identificando onde sera ultilizada

        ' Retorno: Booleano definindo se execução retornou valores 

        Dim CRErrSeq As Short

        On Error GoTo CR_fExisteConteudo_Err

        Dim Tabela As Recordset
        ' The SQL runs exactly as given, so the caller must escape any values inside it. On error
        ' the result is False.
        Tabela = HSIS.BDConexao.Execute(pSql, , 0)
        CR_fExisteConteudo = False
        If Not Tabela.EOF Then CR_fExisteConteudo = True

24:     If Not Tabela Is Nothing Then
25:         Tabela.Close()
        End If
        Tabela = Nothing

        Exit Function

CR_fExisteConteudo_Err:
        CRErrSeq = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Verificação de Conteúdo", 0)
        Resume 24

    End Function
    Public Function CR_fExisteRubrica(pEmp As String, pRubCod As Short) As Boolean

        ' Verifica se a rubrica esta cadastrada

        ' Parametros: Cod da Empresa
        '             Cod da Rubrica

        ' Retorno: True ou False

        Dim vComando As String = ""

        On Error Resume Next

        CR_fExisteRubrica = False

        vComando = "SELECT rubCodigoRubrica FROM RUBRICA "
        vComando = vComando & " WHERE rubCodEmpresa ='" & Replace(pEmp, "'", "''") & "'"
        vComando = vComando & " AND rubCodigoRubrica = " & pRubCod
        Dim Tabela As Recordset
        Tabela = HSIS.BDConexao.Execute(vComando, , 0)
        If Not Tabela Is Nothing AndAlso Not Tabela.EOF Then
            CR_fExisteRubrica = True
        End If

        If Not Tabela Is Nothing Then Tabela.Close()
        Tabela = Nothing

    End Function

End Class
