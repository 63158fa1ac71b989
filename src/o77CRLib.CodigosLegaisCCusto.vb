' Reads single rows from reference and company tables through the shared connection
' CR77LibLogin.HSIS.BDConexao and returns one or a few of their columns. These columns include
' legal codes for admission, leave and termination, cost-center codes mapped from LOTACAO codes,
' registration numbers of a branch or union, and the name of a responsible person. Each function
' builds its SQL by concatenation, doubling single quotes in text arguments, executes it, and
' reads only the first row returned. Errors jump to a label that closes the recordset and keeps
' the defaults set before the query, so callers get empty strings, zero or False instead of an
' exception. The functions do not call each other; the state they share is the connection and, in
' one function, the class field mvarCodEmpresa.
Partial Class o77CRLib


    ''' <summary>
    ''' Looks up pCodAssunto in the cadCausaRescMitadex column of TPRSESOC and copies the first
    ''' matching row's cadCodDetAssunto and cadDenominacao into the ByRef outputs.
    ''' </summary>
    Public Function CR_fGetCausaESocial(ByVal pCodAssunto As String, ByRef pCodAssuntoRet As String, ByRef pDenominacaoRet As String) As Boolean

        Dim gRs As ADODB.Recordset
        Dim gSQL As String = ""

        On Error GoTo pTrata

        ' The outputs are cleared first, so they come back empty both when no row matches and when
        ' an error occurs. The return value is True only when a row matches.
        pCodAssuntoRet = ""
        pDenominacaoRet = ""

        gSQL = "SELECT * FROM TPRSESOC"
        ' Doubling each single quote keeps a code such as O'B inside the literal as 'O''B', so the
        ' WHERE clause stays a single comparison.
        gSQL = gSQL & " WHERE cadCausaRescMitadex='" & Replace(pCodAssunto, "'", "''") & "'"

        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If Not gRs.EOF Then
            ' Prefixing "" turns a DBNull column into an empty string instead of raising an error
            ' on the assignment.
            pCodAssuntoRet = "" & gRs("cadCodDetAssunto").Value
            pDenominacaoRet = "" & gRs("cadDenominacao").Value
            CR_fGetCausaESocial = True
        End If

pSai:

        ' The Is Nothing check matters when Execute itself failed, because gRs was then never
        ' assigned.
        If Not gRs Is Nothing Then gRs.Close()
        gRs = Nothing

        Exit Function

pTrata:
        ' Resume clears the error and runs the same cleanup as the success path; the return value
        ' stays False because it is set only after the row has been read.
        Resume pSai

    End Function

    ''' <summary>
    ''' Same lookup as CR_fGetCausaESocial, keyed by the same cadCausaRescMitadex column and reading
    ''' the same two columns, but against TPAFHNET.
    ''' </summary>
    Public Function CR_fGetCausaHomologNet(ByVal pCodAssunto As String, ByRef pCodAssuntoRet As String, ByRef pDenominacaoRet As String) As Boolean

        Dim gRs As ADODB.Recordset
        Dim gSQL As String = ""

        On Error GoTo pTrata

        ' The outputs are cleared first, so they come back empty both when no row matches and when
        ' an error occurs. The return value is True only when a row matches.
        pCodAssuntoRet = ""
        pDenominacaoRet = ""

        gSQL = "SELECT * FROM TPAFHNET"
        gSQL = gSQL & " WHERE cadCausaRescMitadex='" & Replace(pCodAssunto, "'", "''") & "'"

        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If Not gRs.EOF Then
            pCodAssuntoRet = "" & gRs("cadCodDetAssunto").Value
            pDenominacaoRet = "" & gRs("cadDenominacao").Value
            CR_fGetCausaHomologNet = True
        End If

pSai:

        If Not gRs Is Nothing Then gRs.Close()
        gRs = Nothing

        Exit Function

pTrata:
        Resume pSai

    End Function

    ''' <summary>
    ''' Returns True whenever the query runs, even if no FILIAL row matches, so True with both
    ''' outputs empty can mean a missing branch or a branch without these numbers; only an error
    ''' gives False.
    ''' </summary>
    Public Function CR_fGetCgcCEICompleto(ByVal pEmp As String, ByVal pNroFilial As Short, ByRef pCNPJ As String, ByRef pCei As String) As Boolean
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1

        CR_fGetCgcCEICompleto = False
        pCNPJ = ""
        pCei = ""

        gSQL = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
        ' pNroFilial is a Short, so it is appended unquoted as a number and needs no quote
        ' escaping.
        gSQL = gSQL & " AND filNroFilial = " & pNroFilial
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If Not gRs.EOF Then
            ' DBNull is tested before Trim so that a missing value becomes an empty output rather
            ' than an error.
            If IsDBNull(gRs("filCGCCompleto").Value) Then
                pCNPJ = ""
            Else
                pCNPJ = Trim(gRs("filCGCCompleto").Value)
            End If

            If IsDBNull(gRs("filCEINumero").Value) Then
                pCei = ""
            Else
                pCei = Trim(gRs("filCEINumero").Value)
            End If
        End If
        CR_fGetCgcCEICompleto = True
L0:
        If Not (gRs Is Nothing) Then gRs.Close()

        gRs = Nothing

        Exit Function
L1:

        Resume L0
    End Function

    ''' <summary>
    ''' Returns the branch's filCGCCompleto when it has one, otherwise its filCPFNumero; both are
    ''' trimmed.
    ''' </summary>
    Public Function CR_fGetCgcCpfEmpresa(ByVal pEmp As String, ByVal pNroFilial As Short) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1

        ' This empty default is what callers receive when no row matches or when any step raises
        ' an error, because L1 resumes at L0 without changing it.
        CR_fGetCgcCpfEmpresa = ""

        gSQL = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
        gSQL = gSQL & " AND filNroFilial = " & pNroFilial
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If Not gRs.EOF Then
            If Not IsDBNull(gRs("filCGCCompleto").Value) Then
                ' A value made only of spaces counts as empty: "   " trims to "", so the CPF
                ' column is returned instead.
                If Trim(gRs("filCGCCompleto").Value) <> "" Then
                    CR_fGetCgcCpfEmpresa = Trim(gRs("filCGCCompleto").Value)
                Else
                    CR_fGetCgcCpfEmpresa = Trim(gRs("filCPFNumero").Value)
                End If
            Else
                CR_fGetCgcCpfEmpresa = Trim(gRs("filCPFNumero").Value)
            End If
        End If

L0:
        If Not (gRs Is Nothing) Then gRs.Close()

        gRs = Nothing

        Exit Function
L1:

        Resume L0
    End Function

    ''' <summary>
    ''' Chooses one of three FILIAL columns by pTpEmp: "1" returns filCGCCompleto, "2" returns
    ''' filCPFNumero, and any other value, including an empty string, returns filCEINumero.
    ''' </summary>
    Public Function CR_fGetCgcCpfCompleto(ByVal pTpEmp As String, ByVal pNroFilial As Short) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1
        CR_fGetCgcCpfCompleto = ""

        ' The company comes from the class field mvarCodEmpresa rather than from an argument, so
        ' that field must hold the intended company on this instance before the call.
        gSQL = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "' "
        gSQL = gSQL & " AND filNroFilial = " & pNroFilial
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetCgcCpfCompleto = ""
        Else
            If pTpEmp = "1" Then
                CR_fGetCgcCpfCompleto = Trim(gRs("filCGCCompleto").Value)
            ElseIf pTpEmp = "2" Then
                CR_fGetCgcCpfCompleto = Trim(gRs("filCPFNumero").Value)
            Else
                CR_fGetCgcCpfCompleto = Trim(gRs("filCEINumero").Value)
            End If
        End If

L0:
        If Not (gRs Is Nothing) Then gRs.Close()
        gRs = Nothing

        Exit Function

L1:
        CR_fGetCgcCpfCompleto = ""
        Resume L0

    End Function

    ''' <summary>
    ''' Joins LOTACAO to PESSOA_PESS through lotCodResponsavel to return the full name of the person
    ''' responsible for pCdLotac in company pEmp; returns "" when nothing matches or on error.
    ''' </summary>
    Public Function CR_fGetChefeLotacao(ByVal pEmp As String, ByVal pCdLotac As String) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1
        gSQL = "SELECT pesNomeExtenso FROM LOTACAO, PESSOA_PESS "
        gSQL = gSQL & " WHERE lotCodResponsavel=pesCodPessoa"
        gSQL = gSQL & " AND lotCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        gSQL = gSQL & " AND lotCodLotacao = '" & Replace(pCdLotac, "'", "''") & "'"
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetChefeLotacao = ""
        Else
            CR_fGetChefeLotacao = "" & gRs("pesNomeExtenso").Value
        End If
L0:
        If Not (gRs Is Nothing) Then gRs.Close()
        gRs = Nothing

        Exit Function

L1:
        CR_fGetChefeLotacao = ""
        Resume L0
    End Function


    ''' <summary>
    ''' Resolves a person's responsible in three hops: PESSOA_FUNC gives the person's pfuCodLotacao,
    ''' LOTACAO for that code in pEmp gives lotCodResponsavel, and PESSOA_PESS gives that
    ''' responsible's full name.
    ''' </summary>
    Public Function CR_fGetChefePessoa(ByVal pEmp As String, ByVal pCdPessoa As Integer) As String
        On Error GoTo L1
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        gSQL = "SELECT pesNomeExtenso FROM PESSOA_FUNC,PESSOA_PESS,LOTACAO "
        gSQL = gSQL & " WHERE pfuCodLotacao=lotCodLotacao"
        gSQL = gSQL & " AND lotCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        gSQL = gSQL & " AND pesCodPessoa=lotCodResponsavel"
        ' pCdPessoa is an Integer, so it is appended unquoted, like the branch number in the
        ' FILIAL lookups.
        gSQL = gSQL & " AND pfuCodPessoa =" & pCdPessoa
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetChefePessoa = ""
        Else
            CR_fGetChefePessoa = "" & gRs("pesNomeExtenso").Value
        End If

L0:
        If Not (gRs Is Nothing) Then gRs.Close()
        gRs = Nothing

        Exit Function

L1:
        CR_fGetChefePessoa = ""
        Resume L0
    End Function

    ''' <summary>
    ''' Selects the CONTA_CONTABIL row matching company, chart of accounts, master account and
    ''' pCodMDO, and returns its ccoReserva column as text, or "" when there is no row or an error
    ''' occurs.
    ''' </summary>
    Public Function CR_fGetClasseMDO(ByVal pEmpCtbl As String, ByVal pCodPlano As String, ByVal pContaMestra As String, ByVal pCodMDO As String) As String
        On Error GoTo L1
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        gSQL = "SELECT * FROM CONTA_CONTABIL"
        gSQL = gSQL & " WHERE ccoCodEmpresa ='" & Replace(pEmpCtbl, "'", "''") & "'"
        gSQL = gSQL & " AND ccoCodPlanoContas ='" & Replace(pCodPlano, "'", "''") & "'"
        gSQL = gSQL & " AND ccoCodContaEstrutMestra ='" & Replace(pContaMestra, "'", "''") & "'"
        gSQL = gSQL & " AND ccoCaracFuncCodMaoObra ='" & Replace(pCodMDO, "'", "''") & "'"
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetClasseMDO = ""
        Else
            CR_fGetClasseMDO = "" & gRs("ccoReserva").Value
        End If
L0:
        If Not (gRs Is Nothing) Then gRs.Close()
        gRs = Nothing

        Exit Function

L1:
        CR_fGetClasseMDO = ""
        Resume L0
    End Function
    ''' <summary>
    ''' This function uses On Error Resume Next instead of a handler label, so a failing statement
    ''' is skipped and execution continues; the result keeps "" unless the assignment from
    ''' sinCGCCompleto succeeds.
    ''' </summary>
    Public Function CR_fGetCNPJSind(ByVal pCodSind As String) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error Resume Next

        CR_fGetCNPJSind = ""
        gSQL = "SELECT * FROM SINDICATO WHERE sinCodSindicato = '" & Replace(pCodSind, "'", "''") & "'"
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If Not gRs.EOF Then
            If Not IsDBNull(gRs("sinCGCCompleto").Value) Then
                ' The union's value is returned as stored, without the Trim applied by the branch
                ' lookups.
                CR_fGetCNPJSind = gRs("sinCGCCompleto").Value
            End If
        End If
        gRs.Close()
        gRs = Nothing
        gSQL = ""

    End Function

    ''' <summary>
    ''' Maps a LOTACAO code within a company to its mapCodCentroCusto in MAPA_CUSTO, trimmed;
    ''' returns "" when the code is unmapped or an error occurs.
    ''' </summary>
    Public Function CR_fGetCodCCusto(ByVal pEmpLotac As String, ByVal pCodLotac As String) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1

        gSQL = "SELECT mapCodCentroCusto FROM MAPA_CUSTO"
        gSQL = gSQL & " WHERE mapCodEmpresa = '" & Replace(pEmpLotac, "'", "''") & "' "
        gSQL = gSQL & " AND mapCodLotacao = '" & Replace(pCodLotac, "'", "''") & "' "
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetCodCCusto = ""
        Else
            CR_fGetCodCCusto = Trim(gRs("mapCodCentroCusto").Value)
        End If

L0:
        If Not (gRs Is Nothing) Then gRs.Close()

        gRs = Nothing

        Exit Function
L1:
        CR_fGetCodCCusto = ""
        Resume L0
    End Function

    ''' <summary>
    ''' Identical to CR_fGetCodCCusto except that it reads MAPA_CUSTOALT, so the same LOTACAO code
    ''' can resolve to a different cost center here.
    ''' </summary>
    Public Function CR_fGetCodCCustoAlt(ByVal pEmpLotac As String, ByVal pCodLotac As String) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1

        gSQL = "SELECT mapCodCentroCusto FROM MAPA_CUSTOALT"
        gSQL = gSQL & " WHERE mapCodEmpresa = '" & Replace(pEmpLotac, "'", "''") & "' "
        gSQL = gSQL & " AND mapCodLotacao = '" & Replace(pCodLotac, "'", "''") & "' "
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetCodCCustoAlt = ""
        Else
            CR_fGetCodCCustoAlt = Trim(gRs("mapCodCentroCusto").Value)
        End If

L0:
        If Not (gRs Is Nothing) Then gRs.Close()

        gRs = Nothing

        Exit Function
L1:
        CR_fGetCodCCustoAlt = ""
        Resume L0
    End Function
    ''' <summary>
    ''' Returns the CCUCODCENTROCUSTOMEGA column of the CENTRO_CUSTO row for a company and
    ''' cost-center code, trimmed; returns "" when there is no row or an error occurs.
    ''' </summary>
    Public Function CR_fGetCodCCustoMega(ByVal pEmpCCus As String, ByVal pCodCCus As String) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1

        gSQL = "select CCUCODCENTROCUSTOMEGA from CENTRO_CUSTO"
        gSQL = gSQL & " WHERE ccuCodEmpresa = '" & Replace(pEmpCCus, "'", "''") & "' "
        gSQL = gSQL & " AND CCUCODCENTROCUSTO = '" & Replace(pCodCCus, "'", "''") & "' "
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetCodCCustoMega = ""
        Else
            CR_fGetCodCCustoMega = Trim(gRs("CCUCODCENTROCUSTOMEGA").Value) & ""
        End If

L0:
        If Not (gRs Is Nothing) Then gRs.Close()

        gRs = Nothing

        Exit Function
L1:
        CR_fGetCodCCustoMega = ""
        Resume L0
    End Function
    ''' <summary>
    ''' Same pattern as the cost-center lookup above, applied to LOTACAO and returning its
    ''' LOTCODLOTACAOMEGA column.
    ''' </summary>
    Public Function CR_fGetCodLotacaoMega(ByVal pEmpLotac As String, ByVal pCodLot As String) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1

        gSQL = "select LOTCODLOTACAOMEGA from LOTACAO"
        gSQL = gSQL & " WHERE lotCodEmpresa = '" & Replace(pEmpLotac, "'", "''") & "' "
        gSQL = gSQL & " AND lotCodLotacao = '" & Replace(pCodLot, "'", "''") & "' "
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetCodLotacaoMega = ""
        Else
            CR_fGetCodLotacaoMega = Trim(gRs("lotCodLotacaoMega").Value) & ""
        End If

L0:
        If Not (gRs Is Nothing) Then gRs.Close()

        gRs = Nothing

        Exit Function
L1:
        CR_fGetCodLotacaoMega = ""
        Resume L0
    End Function

    ''' <summary>
    ''' Unlike CR_fGetCodCCusto, pEmp is not matched against MAPA_CUSTO directly: EMPRESA_DESCRITOR
    ''' first translates it into the company whose mapping rows are searched.
    ''' </summary>
    Public Function CR_f77GetCodCCusto(ByVal pEmp As String, ByVal pCodLotac As String) As String
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        On Error GoTo L1

        gSQL = "SELECT mapCodCentroCusto FROM MAPA_CUSTO, EMPRESA_DESCRITOR"
        gSQL = gSQL & " WHERE dcrCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        ' For example, if company "A" has dcrCodEmpLotac "B", the cost center is read from
        ' MAPA_CUSTO rows with mapCodEmpresa "B" and the given LOTACAO code.
        gSQL = gSQL & " And dcrCodEmpLotac = mapCodEmpresa"
        gSQL = gSQL & " AND mapCodLotacao = '" & Replace(pCodLotac, "'", "''") & "' "
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_f77GetCodCCusto = ""
        Else
            CR_f77GetCodCCusto = Trim(gRs("mapCodCentroCusto").Value)
        End If

L0:
        If Not (gRs Is Nothing) Then gRs.Close()

        gRs = Nothing

        Exit Function
L1:
        CR_f77GetCodCCusto = ""
        Resume L0
    End Function

    ''' <summary>
    ''' Uses the same row selection as CR_fGetClasseMDO but returns ccoCodHistorico as a Short; 0
    ''' stands for no row, a null column or an error alike, so callers cannot tell these cases
    ''' apart.
    ''' </summary>
    Public Function CR_fGetCodHistMDO(ByVal pEmpCtbl As String, ByVal pCodPlano As String, ByVal pContaMestra As String, ByVal pCodMDO As String) As Short
        On Error GoTo L1
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        gSQL = "SELECT * FROM CONTA_CONTABIL"
        gSQL = gSQL & " WHERE ccoCodEmpresa ='" & Replace(pEmpCtbl, "'", "''") & "'"
        gSQL = gSQL & " AND ccoCodPlanoContas ='" & Replace(pCodPlano, "'", "''") & "'"
        gSQL = gSQL & " AND ccoCodContaEstrutMestra ='" & Replace(pContaMestra, "'", "''") & "'"
        gSQL = gSQL & " AND ccoCaracFuncCodMaoObra ='" & Replace(pCodMDO, "'", "''") & "'"
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If gRs.EOF Then
            CR_fGetCodHistMDO = 0
        Else
            If Not IsDBNull(gRs("ccoCodHistorico").Value) Then
                ' The column value is converted to Short on assignment; if that conversion fails,
                ' L1 sets the result to 0.
                CR_fGetCodHistMDO = gRs("ccoCodHistorico").Value
            Else
                CR_fGetCodHistMDO = 0
            End If
        End If
L0:
        If Not (gRs Is Nothing) Then gRs.Close()
        gRs = Nothing

        Exit Function

L1:
        CR_fGetCodHistMDO = 0
        Resume L0
    End Function

    ''' <summary>
    ''' Fills three legal codes from one of three tables chosen by pTpTab, matched on
    ''' cadCodDetAssunto; each output stays "" when its column is null or no row matches.
    ''' </summary>
    Public Function CR_fGetCodLegalAdm(ByVal pTpTab As String, ByVal pCod As String, ByRef pCodFGTS As String, ByRef pCodRAIS As String, ByRef pCodCAGED As String) As Boolean
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset
        Dim gTab As String = ""

        On Error GoTo L1

        CR_fGetCodLegalAdm = False
        pCodFGTS = ""
        pCodRAIS = ""
        pCodCAGED = ""

        ' pTpTab is a String compared with numbers, so it is converted numerically: "1" selects
        ' TPADCAGE, "2" selects TPADFGTS, and any other number selects TPADRAIS. A value that
        ' cannot be converted raises an error, so the function returns False.
        If pTpTab = 1 Then
            gTab = "TPADCAGE"
        ElseIf pTpTab = 2 Then
            gTab = "TPADFGTS"
        Else
            gTab = "TPADRAIS"
        End If

        ' The table name comes only from the three fixed choices above, never from caller input,
        ' so it is concatenated without escaping.
        gSQL = "SELECT * FROM " & gTab
        gSQL = gSQL & " WHERE cadCodDetAssunto ='" & Replace(pCod, "'", "''") & "'"
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If Not gRs.EOF Then
            If Not IsDBNull(gRs("cadCodAdmFGTS").Value) Then
                pCodFGTS = gRs("cadCodAdmFGTS").Value
            End If
            If Not IsDBNull(gRs("cadCodAdmRAIS").Value) Then
                pCodRAIS = gRs("cadCodAdmRAIS").Value
            End If
            If Not IsDBNull(gRs("cadCodAdmCAGED").Value) Then
                pCodCAGED = gRs("cadCodAdmCAGED").Value
            End If
        End If
        ' True means the query ran, not that a row was found; a missing code returns True with all
        ' three outputs empty.
        CR_fGetCodLegalAdm = True
L0:
        If Not (gRs Is Nothing) Then gRs.Close()
        gRs = Nothing

        Exit Function

L1:
        CR_fGetCodLegalAdm = False
        Resume L0
    End Function
    ''' <summary>
    ''' Reads the three legal codes of a TIPO_AFASTAMENTO row, choosing between two sets of columns
    ''' with pTipo.
    ''' </summary>
    Public Function CR_fGetCodLegalAfast(ByVal pCod As String, ByRef pCodFGTS As String, ByRef pCodRAIS As String, ByRef pCodCAGED As String, ByVal pTipo As Short) As Boolean
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset

        On Error GoTo L1

        CR_fGetCodLegalAfast = False
        pCodFGTS = ""
        pCodRAIS = ""
        pCodCAGED = ""
        gSQL = "SELECT * FROM TIPO_AFASTAMENTO "
        gSQL = gSQL & " WHERE tafTipoAfastamento ='" & Replace(pCod, "'", "''") & "'"
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If Not gRs.EOF Then
            ' pTipo 1 reads tafCodFGTS, tafCodRAIS and tafCodCAGED; any other value, such as 2 or
            ' 0, reads the tafRet columns instead.
            If pTipo = 1 Then
                If Not IsDBNull(gRs("tafCodFGTS").Value) Then
                    pCodFGTS = gRs("tafCodFGTS").Value
                End If
                If Not IsDBNull(gRs("tafCodRAIS").Value) Then
                    pCodRAIS = gRs("tafCodRAIS").Value
                End If
                If Not IsDBNull(gRs("tafCodCAGED").Value) Then
                    pCodCAGED = gRs("tafCodCAGED").Value
                End If
            Else
                If Not IsDBNull(gRs("tafRetCodFGTS").Value) Then
                    pCodFGTS = gRs("tafRetCodFGTS").Value
                End If
                If Not IsDBNull(gRs("tafRetCodRAIS").Value) Then
                    pCodRAIS = gRs("tafRetCodRAIS").Value
                End If
                If Not IsDBNull(gRs("tafRetCodCAGED").Value) Then
                    pCodCAGED = gRs("tafRetCodCAGED").Value
                End If
            End If
        End If
        ' As in CR_fGetCodLegalAdm, True is set whether or not a row matched; only an error path
        ' returns False.
        CR_fGetCodLegalAfast = True
L0:
        If Not (gRs Is Nothing) Then gRs.Close()
        gRs = Nothing

        Exit Function

L1:
        CR_fGetCodLegalAfast = False
        Resume L0
    End Function

    ''' <summary>
    ''' Reads the termination codes cadCodRsFGTS, cadCodRsRAIS and cadCodRsCAGED from the CAUSARES
    ''' row for pCod, leaving each output "" when its column is null.
    ''' </summary>
    Public Function CR_fGetCodLegalResc(ByVal pCod As String, ByRef pCodFGTS As String, ByRef pCodRAIS As String, ByRef pCodCAGED As String) As Boolean
        Dim gSQL As String = ""
        Dim gRs As ADODB.Recordset

        On Error GoTo L1

        CR_fGetCodLegalResc = False
        pCodFGTS = ""
        pCodRAIS = ""
        pCodCAGED = ""
        gSQL = "SELECT * FROM CAUSARES "
        gSQL = gSQL & " WHERE cadCodDetAssunto ='" & Replace(pCod, "'", "''") & "'"
        gRs = CR77LibLogin.HSIS.BDConexao.Execute(gSQL)
        If Not gRs.EOF Then
            If Not IsDBNull(gRs("cadCodRsFGTS").Value) Then
                pCodFGTS = gRs("cadCodRsFGTS").Value
            End If
            If Not IsDBNull(gRs("cadCodRsRAIS").Value) Then
                pCodRAIS = gRs("cadCodRsRAIS").Value
            End If
            If Not IsDBNull(gRs("cadCodRsCAGED").Value) Then
                pCodCAGED = gRs("cadCodRsCAGED").Value
            End If
        End If
        ' True only reports that the query ran; a code with no CAUSARES row also returns True with
        ' all outputs empty.
        CR_fGetCodLegalResc = True
L0:
        If Not (gRs Is Nothing) Then gRs.Close()
        gRs = Nothing

        Exit Function

L1:
        CR_fGetCodLegalResc = False
        Resume L0
    End Function

End Class
