' Looks up display names and texts in the database for codes supplied by callers, and returns an
' empty string when nothing matches. Each method builds SQL by concatenating its arguments and
' runs it on the shared connection at CR77LibLogin.HSIS.BDConexao. Most methods read one column of
' the first returned row; the meeting methods at the end loop over every row and concatenate. Some
' methods take the company from an argument, and others read class-level state such as
' mvarCodEmpresa, which must be set before the call. Errors are handled either with On Error
' Resume Next or with an L1 handler that returns "" and resumes at the L0 cleanup.
Partial Friend Class o77CRLib

    ''' <summary>
    ''' Returns cstDenominacao from the first CONTA_ESTRUTURA row matching company, plan and
    ''' structure code, or "" when no row matches. Under On Error Resume Next a failing statement
    ''' does not stop the method, so the close step below still runs.
    ''' </summary>
    Public Function CR_fGetNomeCtaEstr(ByVal pEmp As String, ByVal pCodPlContas As String, ByVal pCodCtaEstr As String) As String

        Dim mcusql As String = ""

        On Error Resume Next

        mcusql = "SELECT * FROM CONTA_ESTRUTURA "
        ' Each string argument has its single quotes doubled before it goes inside a quoted
        ' literal. For example, O'B becomes 'O''B', so the quote cannot end the literal early.
        mcusql = mcusql & " WHERE cstCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mcusql = mcusql & " AND cstCodPlanoContas = '" & Replace(pCodPlContas, "'", "''") & "'"
        mcusql = mcusql & " AND cstCodContaEstrutMestra = '" & Replace(pCodCtaEstr, "'", "''") & "'"

        Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcusql)
        If cusrData.EOF Then
            CR_fGetNomeCtaEstr = ""
        Else
            CR_fGetNomeCtaEstr = cusrData("cstDenominacao").Value
        End If

        ' The IsNot Nothing test covers the case where Execute failed and left no recordset.
        ' Closing before dropping the reference releases the cursor on the connection.
        If cusrData IsNot Nothing Then cusrData.Close()
        cusrData = Nothing
   
    End Function


    ''' <summary>
    ''' Numeric arguments are appended without quotes. For example, 123 and 2 give "depCodPessoa=123
    ''' AND depNroDepend=2".
    ''' </summary>
    Public Function CR_fGetNomeDependente(ByVal pCodPessoa As Integer, ByVal pNroDep As Short) As String

        Dim mcusql As String = ""

            On Error GoTo L1
            ' The result is preset to "" because this method's L1 handler does not reset it, so an
            ' error before the read still returns an empty name.
            CR_fGetNomeDependente = ""
            mcusql = "SELECT * FROM DEPENDENTE "
            mcusql = mcusql & " WHERE depCodPessoa=" & pCodPessoa
            mcusql = mcusql & " AND depNroDepend=" & pNroDep

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcusql)
            If Not cusrData.EOF Then
                CR_fGetNomeDependente = cusrData.Fields("depNomeDepend").Value
            End If

' L0 is the shared exit. Control reaches it by falling through after a normal read, or through
' Resume L0 from the handler.
L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
   
            Exit Function
' The handler resumes at L0 so the recordset is still closed after an error.
L1:
            Resume L0
    End Function

    ''' <summary>
    ''' pTpInf is an output parameter that receives exmTipoExame only when a row matches. With no
    ''' match or an error, it keeps whatever value the caller passed in.
    ''' </summary>
    Public Function CR_fGetNomeExame(ByVal pEmp As String, ByVal pCodExame As String, ByRef pTpInf As Short) As String

        Dim mcusql As String = ""

            On Error GoTo L1
            CR_fGetNomeExame = ""
            mcusql = "SELECT * FROM EXAME_MEDICO "
            mcusql = mcusql & " WHERE exmCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            mcusql = mcusql & " AND exmCodExameMedico = '" & Replace(pCodExame, "'", "''") & "'"

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcusql)
            If Not cusrData.EOF Then
                CR_fGetNomeExame = cusrData.Fields("exmDenominacao").Value
                ' The name is assigned first. If reading the type fails, L1 resets the name to "",
                ' so the caller sees "" with pTpInf unchanged.
                pTpInf = cusrData.Fields("exmTipoExame").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing

            Exit Function
L1:

            CR_fGetNomeExame = ""
            Resume L0
    End Function

    ''' <summary>
    ''' Returns feqRazaoSocial for a manufacturer code within the given company, or "" on no match
    ''' or on error.
    ''' </summary>
    Public Function CR_fGetNomeFabrEquip(ByVal pEmp As String, ByVal pCodFabricante As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetNomeFabrEquip = ""
            mcSQL = "SELECT * FROM SAU_FABR_EQUIP"
            mcSQL = mcSQL & " WHERE feqCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            mcSQL = mcSQL & " AND feqCodFabricante = '" & Replace(pCodFabricante, "'", "''") & "'"


            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If Not cusrData.EOF Then
                CR_fGetNomeFabrEquip = cusrData.Fields("feqRazaoSocial").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
        Exit Function
L1:
            CR_fGetNomeFabrEquip = ""
            Resume L0
    End Function


    ''' <summary>
    ''' Returns sfaDenomFicha for a form code within the given company, or "" on no match or on
    ''' error.
    ''' </summary>
    Public Function CR_fGetNomeFichaAval(ByVal pEmp As String, ByVal pCodFicha As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetNomeFichaAval = ""

            mcSQL = "SELECT * FROM SAU_ESTRUT_FICHA_AVAL "
            mcSQL = mcSQL & " WHERE sfaCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            mcSQL = mcSQL & " AND sfaCodFicha = '" & Replace(pCodFicha, "'", "''") & "'"


            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If Not cusrData.EOF Then
                CR_fGetNomeFichaAval = cusrData.Fields("sfaDenomFicha").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
        Exit Function
L1:

            CR_fGetNomeFichaAval = ""
            Resume L0
    End Function

    ''' <summary>
    ''' The company comes from the class field mvarCodEmpresa rather than a parameter, so it must be
    ''' set before the call. The branch number is appended unquoted.
    ''' </summary>
    Public Function CR_fGetNomeFilial(ByVal pNroFilial As Integer) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetNomeFilial = ""
            mcSQL = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "' "
            mcSQL = mcSQL & " AND filNroFilial = " & pNroFilial

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If cusrData.EOF Then
                CR_fGetNomeFilial = ""
            Else
                CR_fGetNomeFilial = cusrData.Fields("filNomeFilial").Value
            End If
L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
        Exit Function
L1:
            CR_fGetNomeFilial = ""
            Resume L0
    End Function

    ''' <summary>
    ''' Returns tflDenominRotina for a TIPOFOLHA code within the company, or "" when no row matches.
    ''' </summary>
    Public Function CR_fGetNomeFolha(ByVal pEmp As String, ByVal pCodFolha As String) As String

        Dim mcusql As String = ""

        On Error Resume Next

        mcusql = "SELECT * FROM TIPOFOLHA "
        mcusql = mcusql & " WHERE tflCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mcusql = mcusql & " AND tflCodFolha = '" & Replace(pCodFolha, "'", "''") & "'"

        Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcusql)
        If cusrData.EOF Then
            CR_fGetNomeFolha = ""
        Else
            CR_fGetNomeFolha = cusrData("tflDenominRotina").Value
        End If

        If cusrData IsNot Nothing Then cusrData.Close()
        cusrData = Nothing
  
    End Function

    ''' <summary>
    ''' Only prsRazaoSocial is selected. There is no preset here, but both branches and the handler
    ''' assign the result.
    ''' </summary>
    Public Function CR_fGetNomeFornecedor(ByVal pEmp As String, ByVal pCodFornec As String) As String
        Dim mcusql As String = ""
            On Error GoTo L1

            mcusql = "SELECT prsRazaoSocial FROM PRESTADOR_BENEFICIO "
            mcusql = mcusql & " WHERE prsCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
            mcusql = mcusql & " AND prsCodPrestador='" & Replace(pCodFornec, "'", "''") & "'"

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcusql)
            If cusrData.EOF Then
                CR_fGetNomeFornecedor = ""
            Else
                CR_fGetNomeFornecedor = cusrData("prsRazaoSocial").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing

            Exit Function
L1:
            CR_fGetNomeFornecedor = ""
            Resume L0
    End Function


    ''' <summary>
    ''' The WHERE clause filters on company and benefit code only.
    ''' </summary>
    Public Function CR_fGetNomeBeneficio(ByVal pEmp As String, ByVal pCodFornec As String, ByVal pCodBenef As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            mcSQL = "SELECT bnfdenominacao FROM BENEFICIO "
            mcSQL = mcSQL & " WHERE bnfCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            mcSQL = mcSQL & " AND bnfCodbeneficio = '" & Replace(pCodBenef, "'", "''") & "'"
            ' Only rows whose bnfHabilitado is 0 or NULL qualify. A benefit with any other value
            ' there yields "" just like a missing one. The + concatenates strings here the same
            ' way & does.
            mcSQL = mcSQL + " AND (bnfHabilitado = 0 OR bnfHabilitado Is Null)"

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If cusrData.EOF Then
                CR_fGetNomeBeneficio = ""
            Else
                CR_fGetNomeBeneficio = cusrData("bnfDenominacao").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
        Exit Function
L1:
            CR_fGetNomeBeneficio = ""
            Resume L0
    End Function

    ''' <summary>
    ''' The function code is a Short and is appended as an unquoted number.
    ''' </summary>
    Public Function CR_fGetNomeFuncao(ByVal pEmp As String, ByVal pCodFuncao As Short) As String
        Dim mcSQL As String = ""

            On Error GoTo L1
            CR_fGetNomeFuncao = ""
            mcSQL = "SELECT * FROM SAU_LOTACAO_CARGO "
            mcSQL = mcSQL & " WHERE slcCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            mcSQL = mcSQL & " AND slcCodFuncao = " & pCodFuncao

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If Not cusrData.EOF Then
                CR_fGetNomeFuncao = cusrData.Fields("slcDenominacaoFuncao").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
        Exit Function
L1:

            CR_fGetNomeFuncao = ""
            Resume L0
    End Function

    ''' <summary>
    ''' Reads grpDenominacao from GPRS with the company passed in, and returns "" on no match.
    ''' Compare CR_fGetNomeGRPS below, which reads the same table but uses mvarCodEmpresa and falls
    ''' back differently.
    ''' </summary>
    Public Function CR_fGetNomeGPS(ByVal pEmp As String, ByVal pCodGPS As Long) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetNomeGPS = ""
            mcSQL = "SELECT * FROM GPRS "
            mcSQL = mcSQL & " WHERE grpCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            mcSQL = mcSQL & " AND grpCodGRPS = " & pCodGPS

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If Not cusrData.EOF Then
                CR_fGetNomeGPS = cusrData.Fields("grpDenominacao").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing

            Exit Function
L1:
            CR_fGetNomeGPS = ""
            Resume L0
    End Function


    Public Function CR_fGetNomeGRPS(ByVal pCodGRPS As Long) As String
        Dim mcSQL As String = ""
        On Error Resume Next

        mcSQL = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "' and  " _
              & "grpCodGRPS = " & pCodGRPS

        Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
        If cusrData.EOF Then
            ' On no match the code itself is returned as text. For example, 42 gives "42", so
            ' callers always have something to display.
            CR_fGetNomeGRPS = CStr(pCodGRPS)
        Else
            CR_fGetNomeGRPS = cusrData.Fields("grpDenominacao").Value
        End If
        If cusrData IsNot Nothing Then cusrData.Close()
        cusrData = Nothing
        mcSQL = ""

    End Function

    ''' <summary>
    ''' Reads grpDenominacao from GRUPO with the given company, and returns "" on no match.
    ''' </summary>
    Public Function CR_fGetNomeGrupo(ByVal pEmp As String, ByVal pCodGrupo As Long) As String
        Dim mcSQL As String = ""
        On Error Resume Next

        mcSQL = "SELECT * FROM GRUPO"
        mcSQL = mcSQL & " WHERE grpCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mcSQL = mcSQL & " AND grpCodGrupo = " & pCodGrupo

        Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
        If cusrData.EOF Then
            CR_fGetNomeGrupo = ""
        Else
            CR_fGetNomeGrupo = cusrData.Fields("grpDenominacao").Value
        End If

        If cusrData IsNot Nothing Then cusrData.Close()
        cusrData = Nothing

    End Function

    ''' <summary>
    ''' Finds the person's cargo in PESSOA_FIS_FUNC, maps the current company through
    ''' EMPRESA_DESCRITOR.dcrCodEmpCargo to the company that owns the cargo table, and reads
    ''' CodGrupo from CES_CLASSE_CARGO. The string it returns fits the parameter of
    ''' CR_fGetNomeGrupoAtividade.
    ''' </summary>
    Public Function CR_fGetCodGrupoAtividade(ByVal pCodPessoa As Integer) As String

        On Error Resume Next
        Dim mcusql As String = "SELECT CA.CodGrupo"
        mcusql = mcusql & " FROM CES_CLASSE_CARGO CA, EMPRESA_DESCRITOR ED, PESSOA_FIS_FUNC PFF"
        mcusql = mcusql & " WHERE CA.CodEmpresa = ED.dcrCodEmpCargo"
        mcusql = mcusql & " AND ED.dcrCodEmpresa='" & Replace(mvarCodEmpresa, "'", "''") & "'"
        mcusql = mcusql & " AND CA.CodCargo = PFF.pffCodCargo "
        mcusql = mcusql & " AND PFF.pffCodPessoa = " & pCodPessoa

        Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcusql)
        If cusrData.EOF Then
            CR_fGetCodGrupoAtividade = ""
        Else
            ' Prefixing with "" makes the & operator yield a string whatever type the field holds.
            CR_fGetCodGrupoAtividade = "" & cusrData.Fields("CodGrupo").Value
        End If

        If cusrData IsNot Nothing Then cusrData.Close()
        cusrData = Nothing

    End Function

    ''' <summary>
    ''' Uses the same EMPRESA_DESCRITOR mapping as CR_fGetCodGrupoAtividade, so a group code from
    ''' that method is resolved against the same owning company.
    ''' </summary>
    Public Function CR_fGetNomeGrupoAtividade(ByVal pCodGrupo As String) As String

        On Error Resume Next
        Dim mcusql As String = "SELECT GA.Denominacao"
        mcusql = mcusql & " FROM CES_GRUPO_ATIVIDADE GA, EMPRESA_DESCRITOR ED"
        mcusql = mcusql & " WHERE GA.CodEmpresa = ED.dcrCodEmpCargo"
        mcusql = mcusql & " AND ED.dcrCodEmpresa='" & Replace(mvarCodEmpresa, "'", "''") & "'"
        mcusql = mcusql & " AND GA.CodGrupo = '" & Replace(pCodGrupo, "'", "''") & "'"

        Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcusql)
        If cusrData.EOF Then
            CR_fGetNomeGrupoAtividade = ""
        Else
            CR_fGetNomeGrupoAtividade = "" & cusrData.Fields("Denominacao").Value
        End If

        If cusrData IsNot Nothing Then cusrData.Close()
        cusrData = Nothing

    End Function
    ''' <summary>
    ''' Looks up by group code alone, with no company filter. Unlike most methods here, its handler
    ''' reports the error before returning "".
    ''' </summary>
    Public Function CR_fGetNomeGrupoQuestao(ByVal pCodGrupo As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            mcSQL = "SELECT * FROM CRL_QUESTAOADM_GRUPO WHERE"
            mcSQL = mcSQL & " egrCodGrupo='" & Replace(pCodGrupo, "'", "''") & "'"

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)

            If cusrData.EOF Then
                CR_fGetNomeGrupoQuestao = ""
            Else
                CR_fGetNomeGrupoQuestao = cusrData.Fields("egrDenominacao").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
            Exit Function
L1:
            ' The error is reported through oErr.CR_TrataErros with the error number, its message
            ' and a context label. The handler then clears the result and resumes at the cleanup.
            oErr.CR_TrataErros(Err.Number, ErrorToString(), 0&, "Nome do Grupo de Questões")
            CR_fGetNomeGrupoQuestao = ""
            Resume L0
    End Function
    ''' <summary>
    ''' Follows the same pattern as CR_fGetNomeGrupoQuestao against AVD_QUESTAOAVAL_GRUPO, and
    ''' reports errors with the same context label.
    ''' </summary>
    Public Function CR_fGetNomeGrupoQuestaoAvalEfic(ByVal pCodGrupo As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            mcSQL = "SELECT * FROM AVD_QUESTAOAVAL_GRUPO WHERE"
            mcSQL = mcSQL & " egrCodGrupo='" & Replace(pCodGrupo, "'", "''") & "'"

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)

            If cusrData.EOF Then
                CR_fGetNomeGrupoQuestaoAvalEfic = ""
            Else
                CR_fGetNomeGrupoQuestaoAvalEfic = cusrData.Fields("egrDenominacao").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
            Exit Function
L1:
            oErr.CR_TrataErros(Err.Number, ErrorToString(), 0&, "Nome do Grupo de Questões")
            CR_fGetNomeGrupoQuestaoAvalEfic = ""
            Resume L0
    End Function
    ''' <summary>
    ''' Returns lotDenominacao for a LOTACAO code within the given company, or "" on no match or on
    ''' error.
    ''' </summary>
    Public Function CR_fGetNomeLotacao(ByVal pEmp As String, ByVal pCodLotacao As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetNomeLotacao = ""
            mcSQL = "SELECT * FROM LOTACAO "
            mcSQL = mcSQL & " WHERE lotCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            mcSQL = mcSQL & " AND lotCodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If Not cusrData.EOF Then
                CR_fGetNomeLotacao = cusrData.Fields("lotDenominacao").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
            Exit Function
L1:
            CR_fGetNomeLotacao = ""
            Resume L0
    End Function

    ''' <summary>
    ''' Translates a DePara code through CPA_LOTACAO to the name in LOTACAO. Two company values are
    ''' used: CR77LibLogin.HSIS.CodEmpresa for the mapping row and CR77Lib.P_EmpLotac for the
    ''' LOTACAO row.
    ''' </summary>
    Public Function CR_fGetNomeLotacaoPonto(ByVal pCodLotDP As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetNomeLotacaoPonto = ""
            mcSQL = "SELECT lotDenominacao FROM LOTACAO, CPA_LOTACAO "
            mcSQL = mcSQL & " WHERE CodEmpresa = '" & CR77LibLogin.HSIS.CodEmpresa & "'"
            mcSQL = mcSQL & " and lotCodEmpresa= '" & CR77Lib.P_EmpLotac & "' "
            ' The unqualified columns CodLotacao and lotCodlotacao join the mapping row to the
            ' LOTACAO row.
            mcSQL = mcSQL & " AND lotCodlotacao=CodLotacao"
            mcSQL = mcSQL & " AND DePara = '" & Replace(pCodLotDP, "'", "''") & "'"

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If Not cusrData.EOF Then
                CR_fGetNomeLotacaoPonto = cusrData.Fields("lotDenominacao").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
            Exit Function
L1:
            CR_fGetNomeLotacaoPonto = ""
            Resume L0
    End Function



    ''' <summary>
    ''' Several responsible-person rows can exist for one branch.
    ''' </summary>
    Public Function CR_fGetResponCipa(ByVal pEmp As String, ByVal pNroFilial As Short) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetResponCipa = ""
            mcSQL = "SELECT * FROM SAU_CIPA_EMPREGADOR_RESP "
            mcSQL = mcSQL & " WHERE crpCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
            mcSQL = mcSQL & " AND crpNroFilial = " & pNroFilial
            ' Descending start date puts the newest record first, and only that first row's
            ' crpNomeResp is returned.
            mcSQL = mcSQL & " ORDER BY crpDataInicio DESC "

            Dim cusrData As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)
            If Not cusrData.EOF Then
                CR_fGetResponCipa = cusrData.Fields("crpNomeResp").Value
            End If

L0:
            If cusrData IsNot Nothing Then cusrData.Close()
            cusrData = Nothing
            Exit Function
L1:
            CR_fGetResponCipa = ""
            Resume L0

    End Function

    ''' <summary>
    ''' Builds a single string of the members marked present at a CIPA meeting, identified by the
    ''' meeting's effective date. If an error happens mid-loop, the handler discards the partial
    ''' list and returns "".
    ''' </summary>
    Public Function CR_fGetPresencaCipa(ByVal pCodEmp As String, ByVal pCodCipa As String, ByVal pDataReu As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1

            CR_fGetPresencaCipa = ""

            mcSQL = ""
            ' DISTINCT collapses repeated name and role pairs that the four joins can produce for
            ' one person.
            mcSQL = mcSQL & " SELECT DISTINCT MATRICULA_EXTERNA.mteNomeExtenso, CARGOCIP.cadDenominacao "
            mcSQL = mcSQL & " FROM ((((SAU_CIPA_REUNIAO_CONVOC SAU_CIPA_REUNIAO_CONVOC"
            mcSQL = mcSQL & " INNER JOIN SAU_CIPA_REUNIAO_ORD SAU_CIPA_REUNIAO_ORD ON SAU_CIPA_REUNIAO_CONVOC.crcDataReuniao = SAU_CIPA_REUNIAO_ORD.croDataReuniao"
            mcSQL = mcSQL & " AND SAU_CIPA_REUNIAO_CONVOC.crcCodEmpresa = SAU_CIPA_REUNIAO_ORD.croCodEmpresa "
            mcSQL = mcSQL & " AND SAU_CIPA_REUNIAO_CONVOC.crcCodCipa = SAU_CIPA_REUNIAO_ORD.croCodCipa)"
            mcSQL = mcSQL & " INNER JOIN SAU_CIPA_MEMBRO SAU_CIPA_MEMBRO ON SAU_CIPA_MEMBRO.cipCodPessoa = SAU_CIPA_REUNIAO_CONVOC.crcCodPessoa"
            mcSQL = mcSQL & " AND SAU_CIPA_MEMBRO.cipCodEmpresa = SAU_CIPA_REUNIAO_ORD.croCodEmpresa "
            mcSQL = mcSQL & " AND SAU_CIPA_MEMBRO.cipCodCipa = SAU_CIPA_REUNIAO_ORD.croCodCipa)"
            mcSQL = mcSQL & " INNER JOIN MATRICULA_EXTERNA MATRICULA_EXTERNA ON SAU_CIPA_REUNIAO_CONVOC.crcCodPessoa = MATRICULA_EXTERNA.mteCodPessoa)"
            mcSQL = mcSQL & " INNER JOIN CARGOCIP CARGOCIP ON SAU_CIPA_MEMBRO.cipCodCargoCIPA = CARGOCIP.cadCodDetAssunto)"
            ' Only convocation rows with crcPresenca = 1 count as attendance.
            mcSQL = mcSQL & " WHERE SAU_CIPA_REUNIAO_CONVOC.crcPresenca = 1 "
            mcSQL = mcSQL & " AND SAU_CIPA_REUNIAO_CONVOC.crcCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "' "
            mcSQL = mcSQL & " AND SAU_CIPA_REUNIAO_CONVOC.crcCodCIPA = '" & Replace(pCodCipa, "'", "''") & "' "
            ' The date string is converted by CR_FormatData for the database type in
            ' mvarTipoBanco, so the comparison literal matches that database's syntax.
            mcSQL = mcSQL & " AND SAU_CIPA_REUNIAO_ORD.croDataReuniaoEfetiva = " & CR77Lib.oLib.CR_FormatData(pDataReu, mvarTipoBanco)
            mcSQL = mcSQL & " ORDER BY CARGOCIP.cadDenominacao ASC "

            Dim cuPresenca As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)

            ' Each row appends "name-role, ", and rows arrive ordered by role. For example, two
            ' rows give "A-X, B-Y, ", with the trailing ", " left in place.
            Do While Not cuPresenca.EOF
                CR_fGetPresencaCipa = CR_fGetPresencaCipa & cuPresenca("mteNomeExtenso").Value _
                                      & "-" & cuPresenca("cadDenominacao").Value & ", "
                cuPresenca.MoveNext()
            Loop

L0:
            If cuPresenca IsNot Nothing Then cuPresenca.Close()
            cuPresenca = Nothing
            Exit Function
L1:
            CR_fGetPresencaCipa = ""
            Resume L0
    End Function


    ''' <summary>
    ''' The minutes of an ordinary meeting are stored in several rows. Their craTextoAta pieces are
    ''' joined in craNroSeql order with no separator to rebuild the full text.
    ''' </summary>
    Public Function CR_fGetTextoAtaCipa(ByVal pCodEmp As String, ByVal pCodCipa As String, ByVal pDataReu As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetTextoAtaCipa = ""

            mcSQL = ""
            mcSQL = mcSQL & " SELECT craTextoAta "
            mcSQL = mcSQL & " FROM SAU_CIPA_REUNIAO_ORD_ATA, SAU_CIPA_REUNIAO_ORD "
            ' The minutes rows are tied to the meeting through its scheduled date, company and
            ' CIPA. The date filter, however, is on croDataReuniaoEfetiva, so callers pass the
            ' effective date.
            mcSQL = mcSQL & " WHERE craDataReuniao = croDataReuniao "
            mcSQL = mcSQL & " AND craCodEmpresa = croCodEmpresa "
            mcSQL = mcSQL & " AND craCodCIPA = croCodCipa "
            mcSQL = mcSQL & " AND croDataReuniaoEfetiva = " & CR77Lib.oLib.CR_FormatData(pDataReu, mvarTipoBanco)
            mcSQL = mcSQL & " AND craCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "' "
            mcSQL = mcSQL & " AND craCodCIPA = '" & Replace(pCodCipa, "'", "''") & "' "
            mcSQL = mcSQL & " ORDER BY craNroSeql ASC "

            Dim cuAtasReuOrd As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)

            ' On an error part-way through, the handler returns "" rather than the pieces read so
            ' far.
            Do While Not cuAtasReuOrd.EOF
                CR_fGetTextoAtaCipa = CR_fGetTextoAtaCipa & cuAtasReuOrd("craTextoAta").Value
                cuAtasReuOrd.MoveNext()
            Loop

L0:
            If cuAtasReuOrd IsNot Nothing Then cuAtasReuOrd.Close()
            cuAtasReuOrd = Nothing
            Exit Function
L1:
            CR_fGetTextoAtaCipa = ""
            Resume L0
    End Function

    ''' <summary>
    ''' Extraordinary minutes have no separate meeting table here, so the date filter applies
    ''' directly to creDataReuniao.
    ''' </summary>
    Public Function CR_fGetTextoAtaCipaExtra(ByVal pCodEmp As String, ByVal pCodCipa As String, ByVal pDataReu As String) As String
        Dim mcSQL As String = ""
            On Error GoTo L1
            CR_fGetTextoAtaCipaExtra = ""

            mcSQL = ""
            mcSQL = mcSQL & " SELECT creTextoAta "
            mcSQL = mcSQL & " FROM SAU_CIPA_REUNIAO_EXTR_ATA "
            mcSQL = mcSQL & " WHERE creDataReuniao = " & CR77Lib.oLib.CR_FormatData(pDataReu, mvarTipoBanco)
            mcSQL = mcSQL & " AND creCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "' "
            mcSQL = mcSQL & " AND creCodCIPA = '" & Replace(pCodCipa, "'", "''") & "' "
            mcSQL = mcSQL & " ORDER BY creNroSeql ASC "

            Dim cuAtasReuExtr As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(mcSQL)

            ' Pieces are concatenated in creNroSeql order with no separator, the same as for
            ' ordinary minutes.
            Do While Not cuAtasReuExtr.EOF
                CR_fGetTextoAtaCipaExtra = CR_fGetTextoAtaCipaExtra & cuAtasReuExtr("creTextoAta").Value
                cuAtasReuExtr.MoveNext()
            Loop

L0:
            If cuAtasReuExtr IsNot Nothing Then cuAtasReuExtr.Close()
            cuAtasReuExtr = Nothing
            Exit Function
L1:
            CR_fGetTextoAtaCipaExtra = ""
            Resume L0
    End Function


End Class
