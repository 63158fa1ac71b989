Imports VBLibrary

Partial Friend Class o77CRLib
    Function CR_f76CodCargoNumerico() As Boolean
        'PROPÓSITO:  Verifica se o Cód. Cargo é numérico
        '
        'PARAMETROS: 
        '
        'RETORNO:    True or False
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar se um cargo passado
        '             contem somente caracteres numéricos, uma vez que o programa
        '             HSIS está preparado para carregar apenas codigos de cargos
        '             numéricos
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        ' Starts as True, so an empty table passes. The first Null or non-numeric code sets False
        ' and stops the scan. A query error also yields False.
        CR_f76CodCargoNumerico = True

        Dim tbPrinc As ADODB.Recordset, strSql As String

        strSql = "SELECT CodCargo FROM CES_CARGO"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        Do While Not tbPrinc.EOF

            If Not IsDBNull(tbPrinc.Fields("CodCargo").Value) Then
                ' Dot and comma are rejected before the numeric test, so a value such as 12.5
                ' makes the job codes non-numeric even if it parses as a number.
                If ("" & tbPrinc.Fields("CodCargo").Value).ToString.IndexOf(".") >= 0 Or ("" & tbPrinc.Fields("CodCargo").Value).ToString.IndexOf(",") >= 0 Then
                    CR_f76CodCargoNumerico = False
                    Exit Do
                Else
                    If Not VB6Methods.IsNumeric6(tbPrinc.Fields("CodCargo").Value) Then
                        CR_f76CodCargoNumerico = False
                        Exit Do
                    End If
                End If
            Else
                CR_f76CodCargoNumerico = False
                Exit Do
            End If

            tbPrinc.MoveNext()

        Loop

CR_Exit:
        ' tbPrinc is still Nothing when Execute itself failed, and the check avoids a second error
        ' inside the exit path.
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        CR_f76CodCargoNumerico = False

        Resume CR_Exit

    End Function

    Public Function CR_f77CodCrachaNumerico() As Boolean
        '---------------------------------------------------------------------------------------
        ' Procedure : CR_f77CodCrachaNumerico
        ' Date      : 24/5/2004
        ' Purpose   : Verifica se o código de Cracha é numérico.
        '---------------------------------------------------------------------------------------
        ' 23/03/11 - #1591 - Exportador de Arquivo Txt - Filtrar por outras
        '              informações - Adequação de Código não numérico
        '---------------------------------------------------------------------------------------
        On Error GoTo CR_Err
        CR_f77CodCrachaNumerico = True

        Dim tbPrinc As ADODB.Recordset, strSql As String

        strSql = "select codigo from cpa_cracha"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        Do While Not tbPrinc.EOF

            If Not IsDBNull(tbPrinc.Fields("Codigo").Value) Then

                ' Unlike job codes, badge codes get no separate dot or comma check. Only the
                ' numeric test decides.
                If Not VB6Methods.IsNumeric6(tbPrinc.Fields("Codigo").Value) Then
                    CR_f77CodCrachaNumerico = False
                    Exit Do
                End If
            Else
                CR_f77CodCrachaNumerico = False
                Exit Do
            End If

            tbPrinc.MoveNext()

        Loop

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:
        CR_f77CodCrachaNumerico = False
        Resume CR_Exit

    End Function

    Function CR_f76CodClasseNumerica() As Boolean
        'PROPÓSITO:  Verifica se o Cód. Classe é numérico
        '
        'PARAMETROS: 
        '
        'RETORNO:    True or False
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar se um Classe passado
        '             contem somente caracteres numéricos, uma vez que o programa
        '             HSIS está preparado para carregar apenas codigos de classes
        '             numéricos
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        CR_f76CodClasseNumerica = True

        Dim tbPrinc As ADODB.Recordset, strSql As String

        strSql = "SELECT CodClasse FROM CES_CLASSE"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        Do While Not tbPrinc.EOF

            If Not IsDBNull(tbPrinc.Fields("CodClasse").Value) Then
                If Not VB6Methods.IsNumeric6(tbPrinc.Fields("CodClasse").Value) Then
                    CR_f76CodClasseNumerica = False
                    Exit Do
                End If
            Else
                CR_f76CodClasseNumerica = False
                Exit Do
            End If

            tbPrinc.MoveNext()

        Loop

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        CR_f76CodClasseNumerica = False

        Resume CR_Exit
    End Function

    Function CR_f76CodHorarioNumerico() As Boolean
        'PROPÓSITO:  Verifica se o Cód. Horario é numérico
        '
        'PARAMETROS: 
        '
        'RETORNO:    True or False
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar se um Horario passado
        '             contem somente caracteres numéricos, uma vez que o programa
        '             HSIS está preparado para carregar apenas codigos de horário
        '             numéricos
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        CR_f76CodHorarioNumerico = True

        Dim tbPrinc As ADODB.Recordset, strSql As String

        strSql = "SELECT CodHorario FROM RGL_HORARIO"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        Do While Not tbPrinc.EOF

            If Not IsDBNull(tbPrinc.Fields("CodHorario").Value) Then
                If Not VB6Methods.IsNumeric6(tbPrinc.Fields("CodHorario").Value) Then
                    CR_f76CodHorarioNumerico = False
                    Exit Do
                End If
            Else
                CR_f76CodHorarioNumerico = False
                Exit Do
            End If

            tbPrinc.MoveNext()

        Loop

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        CR_f76CodHorarioNumerico = False

        Resume CR_Exit
    End Function

    Public Function CR_f76CodProcSeletivoNumerico() As Boolean
        'PROPÓSITO:  Verifica se o Cód. de Processo Seletivo é numérico
        '
        'PARAMETROS: 
        '
        'RETORNO:    True or False
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar se um código de Processo Seletivo passado
        '             contém somente caracteres numéricos, uma vez que o programa
        '             HSIS está preparado para carregar apenas codigos de Processos Seletivos
        '             numéricos
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        '  AUT - 023632 - 02/10/2013 
        CR_f76CodProcSeletivoNumerico = True

        Dim tbPrinc As ADODB.Recordset, strSql As String

        strSql = "SELECT pslCodProcSeletivo FROM RES_PROC_SELETIVO"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        Do While Not tbPrinc.EOF
            '  AUT - 023632 - 02/10/2013 
            If Not IsDBNull(tbPrinc.Fields("pslCodProcSeletivo").Value) Then
                ' The numeric test runs first, then any dot or comma fails the code. InStr returns
                ' the match position, and any nonzero position counts as found.
                If VB6Methods.IsNumeric6(tbPrinc.Fields("pslCodProcSeletivo").Value) = False Then
                    CR_f76CodProcSeletivoNumerico = False
                    Exit Do
                ElseIf InStr(tbPrinc.Fields("pslCodProcSeletivo").Value, ".") Then
                    CR_f76CodProcSeletivoNumerico = False
                    Exit Do
                ElseIf InStr(tbPrinc.Fields("pslCodProcSeletivo").Value, ",") Then
                    CR_f76CodProcSeletivoNumerico = False
                    Exit Do
                End If
            Else
                CR_f76CodProcSeletivoNumerico = False
                Exit Do
            End If

            tbPrinc.MoveNext()

        Loop

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        CR_f76CodProcSeletivoNumerico = False

        Resume CR_Exit
    End Function

    Function CR_f76ExisteCargo(pEmp As String, pCodcargo As String) As Boolean
        'PROPÓSITO:  Verifica se o Cargo existe
        '
        'PARAMETROS: 
        '
        'RETORNO:    True or False
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar se o cargo passado
        '             existe ou não .
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        CR_f76ExisteCargo = False

        Dim tbPrinc As ADODB.Recordset, strSql As String

        ' Quotes are doubled so that a code containing an apostrophe is matched literally inside
        ' the SQL text.
        strSql = "SELECT CodCargo FROM CES_CARGO WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
        strSql = strSql & " and CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        ' Any matching row means the job exists. A failed query also returns False, so it cannot
        ' be told apart from "not found".
        If tbPrinc.EOF Then
            CR_f76ExisteCargo = False
        Else
            CR_f76ExisteCargo = True
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        CR_f76ExisteCargo = False

        Resume CR_Exit
    End Function

    Function CR_f76ExisteLotacao(pEmp As String, pCodLotacao As String) As Boolean
        'PROPÓSITO:  Verifica se o Lotação existe
        '
        'PARAMETROS: 
        '
        'RETORNO:    True or False
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar se a lotação passada
        '             existe ou não .
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        CR_f76ExisteLotacao = False

        Dim tbPrinc As ADODB.Recordset, strSql As String

        ' The location is keyed by company and code together, so the same code under another
        ' company does not match.
        strSql = "SELECT lotCodLotacao FROM LOTACAO WHERE lotCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        strSql = strSql & " and lotCodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If tbPrinc.EOF Then
            CR_f76ExisteLotacao = False
        Else
            CR_f76ExisteLotacao = True
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        CR_f76ExisteLotacao = False

        Resume CR_Exit
    End Function

    Function CR_f76GetAtributo(pCodAtr As Short, ByRef pTipo As Short, ByRef pTam As Short, ByRef pDec As Short, ByRef pLeg As String, ByRef pPlst As Short) As Short
        'PROPÓSITO:    Busca Tipo Atributo e Picklist
        '
        'PARAMETROS:    pCodAtr - Codigo do Atributo
        '
        'RETORNO:       Zero, Tipo e Picklist 
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar se existe o tipo de
        '             atributo necessário para o tratamento do mesmo.
        '
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset
        Dim strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetAtributo = 0

        'Seleciona o campo do tipo de atributo
        strSql = "SELECT * FROM TRN_ATRIBUTO"

        ' pCodAtr is numeric, so it is written into the SQL without quotes.
        strSql = strSql & " WHERE atrCodAtributo=" & CStr(pCodAtr)

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        ' The ByRef outputs are only written when a row exists, so callers see their own prior
        ' values on a miss. If a field read fails partway, the outputs assigned before it keep
        ' their new values and the function returns 0.
        If Not tbPrinc.EOF Then
            pTipo = tbPrinc.Fields("atrTipoAtributo").Value
            pTam = tbPrinc.Fields("atrTamanho").Value
            pDec = tbPrinc.Fields("atrDecimais").Value
            pLeg = tbPrinc.Fields("atrLegenda").Value
            pPlst = tbPrinc.Fields("atrPickList").Value
            ' True assigned to a Short becomes -1. The function therefore returns -1 when the
            ' attribute is found and 0 when it is not found or the read fails.
            CR_f76GetAtributo = True
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:
        ' A failure shows a message and returns 0, the same as a missing attribute.
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atributos", 0)
        CR_f76GetAtributo = 0

        Resume CR_Exit
    End Function

    Function CR_f76GetAvalFator(pCodGrupo As String, pCdFator As String) As Short
        'PROPÓSITO:  Retorna se o fator é avaliado
        '            
        'PARAMETROS: código do grupo e código do fator
        '
        'RETORNO:    (-1) S ou (0) N
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar se o Fator existe no grupo
        '             e se o mesmo é avaliado
        '
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset
        Dim strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetAvalFator = 0

        'Seleciona o fator do grupo
        strSql = "SELECT * FROM CAD_FATOR "

        strSql = strSql & " WHERE CodGrupoFator='" & Replace(pCodGrupo, "'", "''") & "'"
        strSql = strSql & " AND CodFator='" & Replace(pCdFator, "'", "''") & "'"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        ' Returns the stored Avaliador value, -1 for yes and 0 for no. A missing factor or a Null
        ' value gives 0.
        If Not tbPrinc.EOF Then
            If Not IsDBNull(tbPrinc.Fields("Avaliador").Value) Then
                CR_f76GetAvalFator = tbPrinc.Fields("Avaliador").Value
            End If
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        ' Errors here show no message and return 0, the same as "not evaluated".
        Resume CR_Exit
    End Function

    Function CR_f76GetBenefGeralVincCargo(pEmpBenef As String, pEmpCargo As String, pCodcargo As String, pCodPessoa As Integer) As Boolean
        'PROPÓSITO:  Retorna Benefício / Cargo - MONOEMPRESA
        '
        'PARAMETROS:    Empresa Beneficio - Empresa Cargo - Cargo - Pessoa
        '
        'RETORNO:    True or False
        '
        'OBSERVAÇÕES: Verifica todos os benefícios aderidos a pessoa e chama a
        '             função CR_f76GetBenefVincCargo para validação de vinculação
        '
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset
        Dim strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetBenefGeralVincCargo = True

        'Seleciona os benefícios da pessoa
        strSql = "SELECT bopCodPessoa,bopCodBeneficio "
        strSql = strSql & " FROM BNF_OPCAO_PESSOA WHERE bopCodPessoa = " & CStr(pCodPessoa)

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)
        'Para cada benefício que o colaborador é aderido faz:
        If Not tbPrinc.EOF Then
            'Verifica se o benefício possui vinculação com o cargo, caso não tenha
            'sua aderência será desfeita ao final da função (tela)
            Do While Not tbPrinc.EOF
                ' Every benefit is checked under the single company pEmpBenef, whatever company
                ' the benefit row belongs to.
                If Not CR77Lib.oModObj.CR_f76GetBenefVincCargo(pEmpBenef, tbPrinc.Fields("bopCodBeneficio").Value, pEmpCargo, pCodcargo) Then
                    CR_f76GetBenefGeralVincCargo = False
                    Exit Do
                End If
                tbPrinc.MoveNext()
                ' Yields between checks so the calling form is not frozen while the person's
                ' benefits are checked.
                VB6Methods.DoEvents6()
            Loop
        End If


CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

' The error path does not reset the result. A failure before any unlinked benefit is found still
' returns True after the message.
CR_Err:

        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Verifica Vinculação Geral Benefício/Cargo", 0)

        Resume CR_Exit
    End Function

    Function CR_f76GetBenefVincCargo(pEmpBenef As String, pCodBenef As String, pEmpCargo As String, pCodcargo As String) As Boolean
        'PROPÓSITO:  Retorna Benefício / Cargo - MONOEMPRESA
        '
        'PARAMETROS:    Empresa Beneficio - Benefício - Empresa Cargo - Cargo
        '
        'RETORNO:    True or False
        '
        'OBSERVAÇÕES: Se o benficio esta vinculado ao cargo dele.
        '
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset
        Dim strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetBenefVincCargo = False

        'Seleciona a vinculação do benefício com o cargo
        strSql = "SELECT * FROM BNF_BENEFICIO_CARGO"
        ' All four keys must match for a link to count. On failure the message is shown and the
        ' result stays False.
        strSql = strSql + " WHERE "
        strSql = strSql & " bcrCodEmpBenef ='" & Replace(pEmpBenef, "'", "''") & "'"
        strSql = strSql & " AND bcrCodBeneficio ='" & Replace(pCodBenef, "'", "''") & "'"
        strSql = strSql & " AND bcrCodEmpCargo ='" & Replace(pEmpCargo, "'", "''") & "'"
        strSql = strSql & " AND bcrCodCargo = '" & Replace(pCodcargo, "'", "''") & "'"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If Not tbPrinc.EOF Then
            CR_f76GetBenefVincCargo = True
        End If


CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Verifica Vinculação Benefício/Cargo", 0)

        Resume CR_Exit
    End Function

    Function CR_f76GetCodCargo(pCodPessoa As Integer) As String
        'PROPÓSITO:  Retorna o código do cargo da pessoa
        '
        'PARAMETROS: pCodPessoa
        '
        'RETORNO:    Código do cargo
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar o código cargo e retornar.
        '             caso não encontre código cargo retorna um brancos.
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset, strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetCodCargo = ""

        'Seleciona o código de cargo
        strSql = "SELECT pffCodCargo FROM PESSOA_FIS_FUNC"
        strSql = strSql & " WHERE pffCodPessoa=" & CStr(pCodPessoa)

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If Not tbPrinc.EOF Then
            ' Prefixing "" turns a Null job into "", so no job and no person give the same result.
            CR_f76GetCodCargo = "" & tbPrinc.Fields("pffCodCargo").Value
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:
        ' A failure shows a message here, while CR_f76GetCodCargoPessoa returns "" silently on the
        ' same query.
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cód. Cargo", 0)

        Resume CR_Exit
    End Function

    Function CR_f76GetCodCargoPessoa(pCodPessoa As Integer) As String
        'PROPÓSITO:  Retorna o código do cargo da pessoa
        '
        'PARAMETROS: pCodPessoa
        '
        'RETORNO:    Código do cargo
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar o código cargo e retornar.
        '             caso não encontre código cargo retorna um brancos.
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset
        Dim strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetCodCargoPessoa = ""

        'Seleciona o código de cargo
        strSql = "SELECT pffCodCargo FROM PESSOA_FIS_FUNC "
        strSql = strSql & " WHERE pffCodPessoa = " & CStr(pCodPessoa)

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If Not tbPrinc.EOF Then
            CR_f76GetCodCargoPessoa = "" & tbPrinc.Fields("pffCodCargo").Value
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing


        Exit Function

CR_Err:
        ' Errors are silent here. The caller gets "" exactly as for a person without a job.
        CR_f76GetCodCargoPessoa = ""

        Resume CR_Exit
    End Function

    Public Function CR_f76GetCodCBO(pEmp As String, pCodcargo As String, pRet As String) As String
        '---------------------------------------------------------------------------------------
        ' Procedure : CR_f76GetCodCBO
        ' Date      : 7/9/2006
        ' Purpose   : Retorna o código da CBO do cargo da pessoa
        '---------------------------------------------------------------------------------------
        ' Manutenções :
        ' 31/08/2016 - Integração CNIS – Ajuste de campos CBO2002
        '                                               da Empresa Descritor
        '              - Adequação de função para que possa ser utilizado campo CBO2002
        '                 quando usuário deseja usar CBO Ocupação 2002 ou CBO 2010 no arquivo CNIS
        ' 14/03/2012 - Sistema Movimentação – Integração ADP – Inclusão das Funções 
        '             CR_f76GetAcumCargo e CR_f76GetCodCBO.
        ' 13/10/2011 - #104986 – Sistema Rais – Erro ao gerar informações
        '- Adequação de conteúdo de variável para String, para que tipo de
        '             dados utilizado para identificação de visualizacao de menu
        '             quando existir seja textual e não numérico
        ' 15/10/2009 - Exportador Rais 2009 - #1004 - Cód.Forma Admissão de colun/estag deve ser informado
        '              Adequação do Código para quando o usuário não informar as classificações
        '               no Cadastro de Cargos/Ocupações utilizar o campo CBO2002-Codigo do
        '               Sub-Grupo-principal. 
        ' 29/05/2009 - Qualidade de Informações(HCA) >Campos Clasificação
        ' ?          -   Exportador Rais 2007
        '---------------------------------------------------------------------------------------

        On Error GoTo CR_Err

        CR_f76GetCodCBO = ""

        Dim tbPrinc As ADODB.Recordset = Nothing, strSql As String = ""

        CR_f76GetCodCBO = ""

        strSql = "SELECT * FROM EMPRESA_DESCRITOR, CES_CARGO "

        ' pEmp selects the descriptor row. The job is then looked up under the company that
        ' descriptor names in dcrCodEmpCargo, not under pEmp itself.
        strSql = strSql & " WHERE dcrCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"

        'Validação da chave do Descritor
        strSql = strSql & " AND CodEmpresa = dcrCodEmpCargo "

        strSql = strSql & " AND CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If Not tbPrinc.EOF Then
            '---------------------------------------------------------------------------------------
            ' 31/08/2016 - Verifica qual versão de Código CBO deseja que seja retornada para utilização
            '---------------------------------------------------------------------------------------
            If pRet = "9" Then
                ' Only the exact text "9" selects the CBO2002 column. Every other pRet value
                ' returns CodCBO. Null becomes "" and padding is trimmed.
                CR_f76GetCodCBO = Trim("" & tbPrinc.Fields("CodCBO2002").Value)
            Else
                CR_f76GetCodCBO = Trim("" & tbPrinc.Fields("CodCBO").Value)
            End If
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing
        Exit Function

CR_Err:

        ' Errors are silent here. A failed read and a job without a CBO both return "".
        CR_f76GetCodCBO = ""

        Resume CR_Exit
    End Function

    Public Function CR_f76GetAcumCargo(pEmp As String, pCodcargo As String) As String
        '---------------------------------------------------------------------------------------
        ' Procedure : CR_f76GetAcumCargo
        ' Date      : 10/3/2007
        ' Purpose   : Retorna se o cargo possui acumulação ou não.
        '---------------------------------------------------------------------------------------

        On Error GoTo CR_Err

        ' The result is "S" for a nonzero ESacumCargo and "N" for zero, Null or no matching job.
        ' "" is left only when the read fails, which lets callers tell a failure apart from "N".
        CR_f76GetAcumCargo = ""

        Dim tbPrinc As ADODB.Recordset = Nothing, strSql As String = ""

        CR_f76GetAcumCargo = ""

        strSql = "SELECT * FROM EMPRESA_DESCRITOR, CES_CARGO "

        ' Uses the same descriptor-to-job-company join as CR_f76GetCodCBO, so pEmp is the
        ' descriptor company.
        strSql = strSql & " WHERE dcrCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"

        'Validação da chave do Descritor
        strSql = strSql & " AND CodEmpresa = dcrCodEmpCargo "

        strSql = strSql & " AND CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If Not tbPrinc.EOF Then
            If Not IsDBNull(tbPrinc.Fields("ESacumCargo").Value) Then
                If tbPrinc.Fields("ESacumCargo").Value <> 0 Then
                    CR_f76GetAcumCargo = "S"
                Else
                    CR_f76GetAcumCargo = "N"
                End If
            Else
                CR_f76GetAcumCargo = "N"
            End If
        Else
            CR_f76GetAcumCargo = "N"
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:
        CR_f76GetAcumCargo = ""
        Resume CR_Exit
    End Function

    Public Function CR_f76GetCodCBOPessoa(pCodPessoa As Integer, pRet As String) As String
        'PROPÓSITO:  Retorna o código da CBO do cargo da pessoa
        '
        'PARAMETROS: pCodPessoa
        '
        'RETORNO:    Código do cargo
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar o código cargo e retornar.
        '             caso não encontre código cargo retorna um brancos.
        '
        '            Rais 2007
        '       Adequação para que codígos de CBOs possuam 6 posições, seguindo padrão IBGE
        '
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err

        Dim tbPrinc As ADODB.Recordset = Nothing, strSql As String = ""
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetCodCBOPessoa = ""

        ' The chain runs from the person to the external registration of the same person, from
        ' that registration's company to the descriptor, and from the descriptor's job company and
        ' the person's job code to the job. If several registrations match, only the first row is
        ' read.
        strSql = "SELECT CodCBO, CodCBO2002 FROM EMPRESA_DESCRITOR, CES_CARGO, PESSOA_FIS_FUNC, MATRICULA_EXTERNA "

        strSql = strSql & " WHERE "
        strSql = strSql & " pffCodPessoa = mteCodPessoa"
        strSql = strSql & " AND pffCodPessoa = " & CStr(pCodPessoa)
        strSql = strSql & " AND CodEmpresa = dcrCodEmpCargo"

        'Validação da chave do Descritor
        strSql = strSql & " AND CodEmpresa = dcrCodEmpCargo"


        strSql = strSql & " AND CodCargo = pffCodCargo"
        strSql = strSql & " AND dcrCodEmpresa = mteCodEmpresa"


        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)
        If Not tbPrinc.EOF Then

            ' pRet follows the same rule as in CR_f76GetCodCBO: "9" gives CodCBO2002, anything
            ' else gives CodCBO.
            If pRet = "9" Then
                CR_f76GetCodCBOPessoa = Trim("" & tbPrinc.Fields("CodCBO2002").Value)
            Else
                CR_f76GetCodCBOPessoa = Trim("" & tbPrinc.Fields("codCBO").Value)
            End If

        End If

CR_Exit:
        'Descarrega o recordset
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:
        CR_f76GetCodCBOPessoa = ""
        Resume CR_Exit
    End Function

    Function CR_f76GetCodGrupoBanco(pCodBanco As String, ByRef pCodGrupoBanco As Short,
                                ByRef pNomeGrupoBanco As String) As Short
        '---------------------------------------------------------------------------------------
        ' Procedure : CR_f76GetCodGrupoBanco
        ' Date      : Desconhecido
        ' Purpose   : Verifica se o banco escolhido é pertencente a um grupo
        '
        '           - Rais 2007
        '           Adequação na Query de Leitura da Tabela de BANCO_AGRUPAMENTO para
        '           Integridade Referencial e buscar Denominação corretamente
        '---------------------------------------------------------------------------------------
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset, strSql As String, TotReg As Short
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetCodGrupoBanco = 0

        TotReg = 0
        pCodGrupoBanco = 0
        pNomeGrupoBanco = ""
        'Seleciona o banco
        strSql = "SELECT * FROM BANCO_GRUPO"

        strSql = strSql & " WHERE "
        strSql = strSql & " bcgCodBancoAgencia ='" & Replace(pCodBanco, "'", "''") & "'"
        ' The rows are sorted by group code, and only the first row's code is kept. When a bank
        ' belongs to several groups, the lowest bcgCodAgrup is the one returned.
        strSql = strSql & " ORDER BY bcgCodAgrup"

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If tbPrinc.EOF Then
            CR_f76GetCodGrupoBanco = 0
            ' Jumping straight to the exit keeps the outputs at the 0 and "" set above, and skips
            ' the name lookup.
            GoTo CR_Exit
        End If

        Do While Not tbPrinc.EOF
            If TotReg = 0 Then
                pCodGrupoBanco = tbPrinc.Fields("bcgCodAgrup").Value
            End If
            TotReg = TotReg + 1
            tbPrinc.MoveNext()
        Loop

        strSql = "SELECT * FROM BANCO_AGRUPAMENTO"
        strSql = strSql & " WHERE "
        strSql = strSql & " bcaCodAgrup =" & CStr(pCodGrupoBanco)
        tbPrinc.Close()
        tbPrinc = Nothing
        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)
        ' The name is only filled when the chosen group exists in BANCO_AGRUPAMENTO. Otherwise
        ' pCodGrupoBanco is set while pNomeGrupoBanco stays "".
        If Not tbPrinc.EOF Then
            pNomeGrupoBanco = tbPrinc.Fields("bcaDenominacao").Value
        End If


        ' Return values: 0 when the bank is in no group or the read fails, 1 when it is in exactly
        ' one group, and 2 when it is in more than one. In the last case the group reported is
        ' still only the lowest code.
        If TotReg > 1 Then
            CR_f76GetCodGrupoBanco = 2
        Else
            CR_f76GetCodGrupoBanco = 1
        End If


CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:

        CR_f76GetCodGrupoBanco = 0

        Resume CR_Exit

    End Function

    Function CR_f76GetCodGrupoHorario(pEmp As String, pCodHor As String) As String
        'PROPÓSITO:  Retorna o código grupo
        '
        'PARAMETROS: CodHorário
        '
        'RETORNO:    Código do Grupo
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar o código grupo e retornar.
        '             caso não encontre código grupo retorna um brancos.
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset, strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetCodGrupoHorario = ""

        'Seleciona o código de Horário
        strSql = "SELECT * FROM RGL_HORARIO WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        CR_f76GetCodGrupoHorario = ""
        strSql = strSql & " AND CodHorario='" & Replace(pCodHor, "'", "''") & "'"
        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If Not tbPrinc.EOF Then
            CR_f76GetCodGrupoHorario = "" & tbPrinc.Fields("CodGrupo").Value
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Grupo Horário", 0)
        CR_f76GetCodGrupoHorario = ""
        Resume CR_Exit
    End Function

    Function CR_f76GetCodHorario(pCodPessoa As Integer) As String
        'PROPÓSITO:  Retorna o código do horário da pessoa
        '
        'PARAMETROS: pCodPessoa
        '
        'RETORNO:    Código do horário
        '
        'OBSERVAÇÕES: Esta função tem como objetivo verificar o código horário e retornar.
        '             caso não encontre código horário retorna um brancos.
        '            
        'ALTERAÇÕES: 
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset, strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f76GetCodHorario = ""

        'Seleciona o código de horário
        strSql = "SELECT pffCodHorario FROM PESSOA_FIS_FUNC"
        strSql = strSql & " WHERE pffCodPessoa=" & CStr(pCodPessoa)

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If Not tbPrinc.EOF Then
            ' A Null schedule on the person returns "", the same as a missing person.
            CR_f76GetCodHorario = "" & tbPrinc.Fields("pffCodHorario").Value
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:
        ' On failure the message is shown and the "" set at the start is returned.
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cód. Horário", 0)

        Resume CR_Exit
    End Function

    Function CR_f77GetTpRegJor(pCodPessoa As Integer) As Short
        'PROPÓSITO: Retorna o tipo de regime de jornada da 
        '           pessoa, de acordo com o conteúdo da view
        '           EXP_EVENTOS_ESPEC de T:\SGH\FUN\HSISFUN.FUN
        '           Lista de valores retornados:
        '           0 - Jornada Normal de Trabalho
        '           1 - Turno Ininterrupto de 6 horas
        '           2 - Jornada de 12x36 horas
        '
        'PARAMETROS: pCodPessoa
        '
        'RETORNO:    Tipo de Jornada
        '
        '
        'OBSERVAÇÕES: 
        '
        'ALTERAÇÕES: 
        ' 19/08/2016 - Banco de Horas - #1538
        '              - Correção de query para ler Tipo de jornada
        '                Pessoal - incluídas chaves para correta validação.
        ' 16/02/2012 - Automatização - #296 - Erro ao gerar automatizações
        '            - Adequação do FieldCampo "pffESTpRegimeJor", para
        '              apenas "PFFESTpRegimeJor"
        '*****************************************************************
        On Error GoTo CR_Err
        Dim tbPrinc As ADODB.Recordset, strSql As String
        'Limpa a variável de retorno - início otimização/agilidade
        CR_f77GetTpRegJor = 0

        'Seleciona o tipo de regime de jornada
        strSql = "SELECT pffESTpRegimeJor FROM PESSOA_FIS_FUNC"
        strSql = strSql & " WHERE pffCodPessoa=" & CStr(pCodPessoa)

        tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)

        If Not tbPrinc.EOF Then
            ' The & here concatenates the text "0" with the field, and the result is then
            ' converted to Short. A stored 2 gives "02", which becomes 2. A Null field gives "0",
            ' which becomes 0, so a person with no regime of their own is treated as 0.
            CR_f77GetTpRegJor = 0 & tbPrinc.Fields("PFFESTpRegimeJor").Value
            ' The schedule group's regime is only consulted when the person's own regime is 0. Any
            ' nonzero personal value, including 2, is returned as stored.
            If CR_f77GetTpRegJor = 0 Then
                strSql = "SELECT pffCodHorario FROM PESSOA_FIS_FUNC"
                strSql = strSql & " WHERE pffCodPessoa=" & CStr(pCodPessoa)

                tbPrinc.Close()
                tbPrinc = Nothing
                tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)
                If Not tbPrinc.EOF Then
                    ' Adequação para pegar o tipo de jornada do horário
                    strSql = "SELECT RGL_HORARIO.CodHorario, " & vbCrLf &
                              "RGL_HORARIO.CodGrupo, " & vbCrLf &
                              "( " & vbCrLf &
                              "  select tbl_valor.vlrValor " & vbCrLf &
                              "  from tabela tbl_valor, " & vbCrLf &
                              "       tabela_valor " & vbCrLf &
                              "  where tbl_valor.vlrNumTabela = 83 " & vbCrLf &
                              "    and tbl_valor.vlrCodLiteral = 22 " & vbCrLf &
                              "    and 83 = tabela_valor.vlrNumTabela " & vbCrLf &
                              "    and RGL_GRUPO.ESTpRegimeJor = tabela_valor.vlrCodValor " & vbCrLf &
                              ") as 'RegimeJornada' " & vbCrLf &
                              "FROM RGL_GRUPO RGL_GRUPO, " & vbCrLf &
                              "RGL_HORARIO RGL_HORARIO " & vbCrLf &
                              "WHERE ( " & vbCrLf &
                              "RGL_GRUPO.CodEmpresa=RGL_HORARIO.CodEmpresa AND " & vbCrLf &
                              "RGL_GRUPO.CodGrupo=RGL_HORARIO.CodGrupo ) " & vbCrLf
                    strSql = strSql & " and RGL_HORARIO.CodEmpresa='" & Replace(mvarCodEmpresa, "'", "''") & "'"
                    strSql = strSql & " AND RGL_HORARIO.CodHorario='" & Replace("" & tbPrinc.Fields("pffCodHorario").Value, "'", "''") & "'"
                    tbPrinc.Close()
                    tbPrinc = Nothing
                    tbPrinc = CR77LibLogin.HSIS.BDConexao.Execute(strSql)
                    If Not tbPrinc.EOF Then
                        ' A blank RegimeJornada leaves the result at 0. Only the text "0" keeps it
                        ' at 0. Any other value from the group lookup becomes 1, so this branch
                        ' never returns 2.
                        If Not Trim(tbPrinc.Fields("RegimeJornada").Value) = "" Then
                            If (tbPrinc.Fields("RegimeJornada").Value & "" = "0") Then
                                CR_f77GetTpRegJor = 0
                            Else
                                CR_f77GetTpRegJor = 1
                            End If
                        End If
                    End If
                End If
            End If
        End If

CR_Exit:
        If tbPrinc IsNot Nothing Then tbPrinc.Close()
        tbPrinc = Nothing

        Exit Function

CR_Err:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Tipo de Jornada", 0)
        CR_f77GetTpRegJor = 0

        Resume CR_Exit
    End Function

End Class
