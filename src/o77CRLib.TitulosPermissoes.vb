' Database lookup helpers that each run one SQL statement on the shared connection
' CR77LibLogin.HSIS.BDConexao, read at most the first returned row and then close the recordset.
' Text arguments have their single quotes doubled before being embedded, while numeric arguments
' are concatenated as they are. Each function sets a default result first (empty string, 0, -1,
' False or True), so a missing row or a trapped error returns that default, and most error
' handlers jump back to the shared close step at L0. The checks CR_fNaoPodeDesabilitar,
' CR_fPodeHabilitar and CR_fNaoPodeExcluir run a query the caller supplies and treat any returned
' row as blocking, showing a message. Parameter and holiday lookups read the class state
' mvarCodEmpresa and mvarTipoBanco, and CR_fGetUsrNivel also writes mvarUsrNivel.
Partial Friend Class o77CRLib

  ''' <summary>
  ''' Returns cadTipoSalESocial of the TIPOSAL row whose cadCodDetAssunto matches the code, or 0
  ''' when no row matches or the column is null. On Error Resume Next skips a failing statement
  ''' instead of raising it, so this function never throws to its caller.
  ''' </summary>
  Public Function CR_fGetTipoSalESocial(ByVal pCodTipoSAl As String) As Integer

    On Error Resume Next

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = "SELECT * FROM TIPOSAL WHERE "

    CR_fGetTipoSalESocial = 0

    ' Doubling quotes keeps a code such as O'X as the literal 'O''X' inside the SQL text.
    lSql = lSql & " cadCodDetAssunto = '" & Replace(pCodTipoSAl, "'", "''") & "'"

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    ' If several rows share the code, only the first one returned is used.
    If Not RdoBco.EOF Then
      If IsDBNull(RdoBco("cadTipoSalESocial").Value) Then
        CR_fGetTipoSalESocial = 0
      Else
        CR_fGetTipoSalESocial = RdoBco("cadTipoSalESocial").Value
      End If
    Else
      CR_fGetTipoSalESocial = 0
    End If

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

  End Function

  ''' <summary>
  ''' Same TIPOSAL lookup as CR_fGetTipoSalESocial, but returns cadTipoSalHmlg as text; no Else
  ''' branch is needed because the empty-string default is set before the query.
  ''' </summary>
  Public Function CR_fGetTipoSalHmlg(ByVal pCodTipoSAl As String) As String

    On Error Resume Next

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = "SELECT * FROM TIPOSAL WHERE "

    CR_fGetTipoSalHmlg = ""

    lSql = lSql & " cadCodDetAssunto = '" & Replace(pCodTipoSAl, "'", "''") & "'"

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If Not RdoBco.EOF Then
      If IsDBNull(RdoBco("cadTipoSalHmlg").Value) Then
        CR_fGetTipoSalHmlg = ""
      Else
        CR_fGetTipoSalHmlg = RdoBco("cadTipoSalHmlg").Value
      End If
    End If

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

  End Function

  ''' <summary>
  ''' Returns rldDenominacao of the RELDOC_DETAL row matching both the identifier and the detail
  ''' code, or "" when no row matches or an error is trapped.
  ''' </summary>
  Public Function CR_fGetTituloRel(ByVal pCodIdent As String, ByVal pCodRelat As String) As String

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""

    On Error GoTo L1

    CR_fGetTituloRel = ""

    lSql = "SELECT * FROM RELDOC_DETAL "

    lSql = lSql & " WHERE rldCodIdent = '" & Replace(pCodIdent, "'", "''") & "'"
    lSql = lSql & " AND  rldCodDetal = '" & Replace(pCodRelat, "'", "''") & "'"

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If Not RdoBco.EOF Then
      CR_fGetTituloRel = RdoBco("rldDenominacao").Value
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

' Resets the result and resumes at L0, so the recordset is still closed after a failure; no error
' is reported.
L1:
    CR_fGetTituloRel = ""
    Resume L0
  End Function

  ''' <summary>
  ''' Returns the column title stored for a question type and answer order in
  ''' CRL_TPQUESTAOADM_TITCOL. Errors are reported through oErr.CR_TrataErros, and the function then
  ''' returns "".
  ''' </summary>
  Public Function CR_fGetTituloResp(ByVal pTpQuestao As Short, ByVal pResp As Short) As String

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT * FROM CRL_TPQUESTAOADM_TITCOL"
    lSql = lSql & " WHERE "
    ' The Short arguments are appended as numbers, so pTpQuestao 3 and pResp 2 give
    ' "etcTipoQuestao = 3 AND etcNroOrdem = 2".
    lSql = lSql & " etcTipoQuestao = " & pTpQuestao
    lSql = lSql & " AND etcNroOrdem = " & pResp

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If RdoBco.EOF Then
      CR_fGetTituloResp = ""
    Else
      CR_fGetTituloResp = RdoBco("etcTituloColuna").Value
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

L1:
    Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Título Coluna")
    CR_fGetTituloResp = ""
    Resume L0

  End Function

  ''' <summary>
  ''' Same lookup as CR_fGetTituloResp, but read from TRN_TPQUESTAOAVAL_TITCOL.
  ''' </summary>
  Public Function CR_fGetTituloRespAvalEfic(ByVal pTpQuestao As Short, ByVal pResp As Short) As String

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT * FROM TRN_TPQUESTAOAVAL_TITCOL"
    lSql = lSql & " WHERE "
    lSql = lSql & " etcTipoQuestao = " & pTpQuestao
    lSql = lSql & " AND etcNroOrdem = " & pResp

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If RdoBco.EOF Then
      CR_fGetTituloRespAvalEfic = ""
    Else
      CR_fGetTituloRespAvalEfic = RdoBco("etcTituloColuna").Value
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing
    Exit Function

L1:
    Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Título Coluna")
    CR_fGetTituloRespAvalEfic = ""
    Resume L0

  End Function

  ''' <summary>
  ''' Same lookup as CR_fGetTituloResp, but read from RES_TPQUESTAO_TITCOL.
  ''' </summary>
  Public Function CR_fGetTituloRespEntrDesl(ByVal pTpQuestao As Short, ByVal pResp As Short) As String

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT * FROM RES_TPQUESTAO_TITCOL"
    lSql = lSql & " WHERE "
    lSql = lSql & " etcTipoQuestao = " & pTpQuestao
    lSql = lSql & " AND etcNroOrdem = " & pResp

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If RdoBco.EOF Then
      CR_fGetTituloRespEntrDesl = ""
    Else
      CR_fGetTituloRespEntrDesl = RdoBco("etcTituloColuna").Value
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing
    Exit Function

L1:

    Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Título Coluna")
    CR_fGetTituloRespEntrDesl = ""
    Resume L0

  End Function

  ''' <summary>
  ''' Maps a dependant type to its TPDPESOC entry by joining on tdpESTpDepESocial =
  ''' cadCodDetAssunto. It returns True and fills both ByRef outputs from the first match; otherwise
  ''' it returns False, the Boolean default, because the function is never set to False.
  ''' </summary>
  Public Function CR_fGetTpDepESocial(ByVal pCodAssunto As String, ByRef pCodAssuntoRet As String, ByRef pDenominacaoRet As String) As Boolean

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""

    On Error GoTo L1

    ' The outputs are cleared before the query, so callers see empty strings whenever the result
    ' is False, including after an error.
    pCodAssuntoRet = ""
    pDenominacaoRet = ""

    lSql = "SELECT * FROM TIPO_DEPEND, TPDPESOC"
    lSql = lSql & " WHERE tdpTipoDepend='" & Replace(pCodAssunto, "'", "''") & "'"
    lSql = lSql & " AND tdpESTpDepESocial=cadCodDetAssunto"

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If Not RdoBco.EOF Then
      ' Prefixing "" turns a null column into an empty string instead of failing the assignment.
      pCodAssuntoRet = "" & RdoBco("cadCodDetAssunto").Value
      pDenominacaoRet = "" & RdoBco("cadDenominacao").Value
      CR_fGetTpDepESocial = True
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

' Errors are swallowed without a report; the result stays False and the recordset is closed at L0.
L1:
    Resume L0

  End Function

  ''' <summary>
  ''' Returns the last situation stored in MATRICULA_EXTERNA for the person as a two-character code.
  ''' A person with no row, or with two spaces stored, gets "01". A trapped error returns ""
  ''' instead.
  ''' </summary>
  Public Function CR_fGetUltSitPessoa(ByVal pCodPessoa As Long) As String

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT * FROM MATRICULA_EXTERNA WHERE"
    lSql = lSql & " mteCodPessoa=" & pCodPessoa
    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
    If Not RdoBco.EOF Then
      If RdoBco("mteUltSituacao").Value = Space(2) Then
        CR_fGetUltSitPessoa = "01"
      Else
        ' The mask "0#" forces at least two digits in the returned code.
        CR_fGetUltSitPessoa = VBLibrary.VB6Methods.Format6(RdoBco("mteUltSituacao").Value, "0#", 0, 0)
      End If
    Else
      CR_fGetUltSitPessoa = "01"
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

L1:
    CR_fGetUltSitPessoa = ""
    Resume L0
  End Function

  ''' <summary>
  ''' Returns the access level of the user from SIS_USUARIO and also stores it in mvarUsrNivel. It
  ''' returns -1 when the user is not found. The user code is upper-cased before matching, so a
  ''' lower-case ID finds an upper-case usrCodigo.
  ''' </summary>
  Public Function CR_fGetUsrNivel(ByVal pUsrID As String) As Short

    On Error Resume Next

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""
    CR_fGetUsrNivel = -1

    lSql = "SELECT usrNvlAcesso FROM SIS_USUARIO WHERE "
    lSql = lSql & "usrCodigo = '" & Replace(UCase(pUsrID), "'", "''") & "'"


    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If Not RdoBco.EOF Then
      CR_fGetUsrNivel = RdoBco("usrNvlAcesso").Value
      mvarUsrNivel = RdoBco("usrNvlAcesso").Value
    End If

    ' Under Resume Next the recordset is closed without the Nothing check that the other functions
    ' use.
    RdoBco.Close()

    RdoBco = Nothing

  End Function

  ''' <summary>
  ''' Runs the caller's SQL as given; any returned row means the record is still referenced
  ''' elsewhere. In that case a critical message naming pOnde is shown and the function returns
  ''' True, which blocks disabling. A failed query also returns True, so disabling is blocked
  ''' whenever the check cannot finish.
  ''' </summary>
  Public Function CR_fNaoPodeDesabilitar(ByVal pSql As String, ByVal pOnde As String) As Boolean

    Dim RdoBco As ADODB.Recordset

    On Error GoTo L1

    CR_fNaoPodeDesabilitar = False

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(pSql)
    If Not RdoBco.EOF Then
      Call VBLibrary.VB6Methods.MsgBox6("Registro não pode ser desabilitado! Possui referência em outras tabelas!", MsgBoxStyle.Critical, "Onde: " & pOnde)
      CR_fNaoPodeDesabilitar = True
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

L1:
    Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verificação de Desabilitação")
    CR_fNaoPodeDesabilitar = True
    Resume L0
  End Function

  ''' <summary>
  ''' Opposite polarity to CR_fNaoPodeDesabilitar: True means the record may be enabled. Any row
  ''' returned by the caller's SQL, such as a linked schedule group that is disabled, shows a
  ''' message and returns False. An error also returns False.
  ''' </summary>
  Public Function CR_fPodeHabilitar(ByVal pSql As String, ByVal pOnde As String) As Boolean

    Dim RdoBco As ADODB.Recordset

    On Error GoTo L1

    CR_fPodeHabilitar = True

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(pSql)
    If Not RdoBco.EOF Then
      Call VBLibrary.VB6Methods.MsgBox6("Horário vinculado a um grupo de horário desabilitado, Habilite o Grupo de Horário antes.", MsgBoxStyle.Critical, "Onde: " & pOnde)
      CR_fPodeHabilitar = False
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

L1:
    Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verificação de Desabilitação")
    CR_fPodeHabilitar = False
    Resume L0
  End Function


  ''' <summary>
  ''' Returns 0 when the caller's SQL finds no referencing rows and -1 when it finds some or fails.
  ''' The blocking message comes from oErr.CR_Msg code 309.
  ''' </summary>
  Public Function CR_fNaoPodeExcluir(ByVal pSql As String, ByVal pOnde As String) As Short

    Dim RdoBco As ADODB.Recordset

    On Error GoTo L1

    CR_fNaoPodeExcluir = 0

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(pSql)
    If Not RdoBco.EOF Then
      oErr.CR_Msg(309, vbCritical, "Onde: " & pOnde)
      CR_fNaoPodeExcluir = -1
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

L1:
    Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verificação de Exclusão")
    CR_fNaoPodeExcluir = -1
    Resume L0


  End Function

  ''' <summary>
  ''' Returns the last character position of the cost-centre level pNroParam: start position plus
  ''' length minus 1. For example, a start of 4 and 3 positions give 6. It returns 0 when the level
  ''' is missing or on error.
  ''' </summary>
  Public Function CR_fNroPosCCu(ByVal pNroParam As Short) As Short

    Dim RdoBco As ADODB.Recordset
    Dim lSql As String

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT * FROM ESTRUTURA_CENTRO_CUSTO "
    lSql = lSql & " WHERE escCentrCusNroSeql=" & pNroParam
    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
    If RdoBco.EOF Then
      CR_fNroPosCCu = 0
    Else
      CR_fNroPosCCu = RdoBco("escCentrCusPosInic").Value + (RdoBco("escCentrCusQtdePos").Value - 1)
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If
    RdoBco = Nothing
    Exit Function
L1:
    CR_fNroPosCCu = 0
    Resume L0

  End Function

  ''' <summary>
  ''' Same calculation as CR_fNroPosCCu, applied to ESTRUTURA_LOTACAO. For example, a start of 1 and
  ''' 2 positions give 2.
  ''' </summary>
  Public Function CR_fNroPosLot(ByVal pNroParam As Short) As Short

    Dim RdoBco As ADODB.Recordset
    Dim lSql As String

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT * FROM ESTRUTURA_LOTACAO "
    lSql = lSql & " WHERE eslLotacaoNroSeql=" & pNroParam
    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
    If RdoBco.EOF Then
      CR_fNroPosLot = 0
    Else
      CR_fNroPosLot = RdoBco("eslLotacaoPosInic").Value + (RdoBco("eslLotacaoQtdePos").Value - 1)
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

L1:
    CR_fNroPosLot = 0
    Resume L0

  End Function

  ''' <summary>
  ''' The descending sort puts the highest eslLotacaoNroSeql first, so the first row is the number
  ''' of lotação levels in use; an empty table gives 0.
  ''' </summary>
  Public Function CR_fNroQbrLot() As Short

    Dim RdoBco As ADODB.Recordset
    Dim lSql As String

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT * FROM ESTRUTURA_LOTACAO "
    lSql = lSql & " ORDER BY eslLotacaoNroSeql DESC"

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
    If RdoBco.EOF Then
      CR_fNroQbrLot = 0
    Else
      CR_fNroQbrLot = RdoBco("eslLotacaoNroSeql").Value
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

L1:
    CR_fNroQbrLot = 0
    Resume L0

  End Function


  ''' <summary>
  ''' Returns the trimmed content of parameter pNroPar for filial pNroFilial in the current company
  ''' (mvarCodEmpresa), or "" when it is not set.
  ''' </summary>
  Public Function CR_fPesqPrFil(ByVal pNroFilial As Integer, ByVal pNroPar As Short) As String

    Dim RdoBco As ADODB.Recordset
    Dim lSql As String
    Dim lRet As Short

    On Error GoTo L1

    lSql = "SELECT * FROM PARAMETRO_FILIAL "
    lSql = lSql & " WHERE parFilCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
    lSql = lSql & " AND parFilNroFilial = " & Val(pNroFilial)
    lSql = lSql & " AND parFilNroSequencial= " & pNroPar

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
    If Not RdoBco.EOF Then
      CR_fPesqPrFil = Trim(RdoBco("parFilConteudoParam").Value)
    Else
      CR_fPesqPrFil = ""
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

' The result is reset before error handling. If CR_TrataErros returns 4, Resume retries the
' failing statement; if it returns 5, Resume Next skips it. Any other value closes the recordset
' and exits at L0.
L1:
    CR_fPesqPrFil = ""
    lRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Parâmetro de Filial")
    Select Case lRet
      Case 4
        Resume
      Case 5
        Resume Next
    End Select
    Resume L0

  End Function

  ''' <summary>
  ''' Returns the trimmed parameter content for GRPS pCodGRPS in the current company. Prefixing ""
  ''' maps a null value to "". Errors are reported and then return "".
  ''' </summary>
  Public Function CR_fPesqPrGrp(ByVal pCodGRPS As Short, ByVal pNroPar As Short) As String

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT * FROM PARAMETRO_GRPS "
    lSql = lSql & " WHERE parGrpCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
    lSql = lSql & " AND parGrpCodGrps = " & Val(pCodGRPS)
    lSql = lSql & " AND parGrpNroSequencial= " & pNroPar

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)
    If Not RdoBco.EOF Then
      CR_fPesqPrGrp = Trim("" & RdoBco("parGrpConteudoParametro").Value)
    Else
      CR_fPesqPrGrp = ""
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing

    Exit Function

L1:
    CR_fPesqPrGrp = ""
    Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Parâmetro de Grps")
    Resume L0

  End Function

  ''' <summary>
  ''' True when the person has another holiday schedule whose use period overlaps pDataInicio to
  ''' pDataTermino. The schedule identified by the same acquisition start and the same period number
  ''' pNroPeriodo is excluded, so a record being edited does not clash with itself. Dates are
  ''' formatted for the database type in mvarTipoBanco.
  ''' </summary>
  Public Function CR_fPessoaComFerias(ByVal pCPess As Integer, _
                                      ByVal pDataInicio As String, _
                                      ByVal pDataTermino As String, _
                                      ByVal pDataPerAqs As String, ByVal pNroPeriodo As Short) As Boolean

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""

    On Error GoTo L1

    lSql = "SELECT prfCodPessoa FROM PROGRAMACAO_FERIAS WHERE "
    lSql = lSql & " prfCodPessoa=" & pCPess
    ' Two periods overlap when each starts before the other ends. For example, an existing 10 to
    ' 20 and a checked 15 to 25 give 10 <= 25 and 20 >= 15, so they overlap.
    lSql = lSql & " AND prfInicUsofruicao <=" & CR77Lib.oLib.CR_FormatData(pDataTermino, mvarTipoBanco)
    lSql = lSql & " AND prfFimUsofruicao >=" & CR77Lib.oLib.CR_FormatData(pDataInicio, mvarTipoBanco)
    lSql = lSql & " AND (prfInicPerAquisitivo <>" & CR77Lib.oLib.CR_FormatData(pDataPerAqs, mvarTipoBanco)
    lSql = lSql & " OR (prfInicPerAquisitivo =" & CR77Lib.oLib.CR_FormatData(pDataPerAqs, mvarTipoBanco)
    lSql = lSql & " AND prfNroPeriodoGozo <>" & pNroPeriodo & "))"

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If RdoBco.EOF Then
      CR_fPessoaComFerias = False
    Else
      CR_fPessoaComFerias = True
    End If

L0:

    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If

    RdoBco = Nothing
    Exit Function

L1:

    ' An error returns False, which reports no overlap.
    CR_fPessoaComFerias = False
    Resume L0


  End Function

  ''' <summary>
  ''' Finds the holiday schedule with exactly this person, competence and use dates, and returns its
  ''' acquisition period start and end through the ByRef arguments. Both outputs are "" when the
  ''' result is False.
  ''' </summary>
  Public Function CR_f77BuscaPAqsProgFer(ByVal pCodPessoa As Integer, _
                                         ByVal pCompet As Integer, _
                                         ByVal pDataInicio As String, _
                                         ByVal pDataTermino As String, _
                                         ByRef pDtIniPerAqs As String, _
                                         ByRef pDtFimPerAqs As String) As Boolean

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""
    On Error GoTo L1


    pDtIniPerAqs = ""
    pDtFimPerAqs = ""

    lSql = "SELECT * FROM PROGRAMACAO_FERIAS WHERE "
    lSql = lSql & " prfCodPessoa=" & pCodPessoa
    lSql = lSql & " AND prfCompetFerias =" & pCompet
    lSql = lSql & " AND prfInicUsofruicao =" & CR77Lib.oLib.CR_FormatData(pDataInicio, mvarTipoBanco)
    lSql = lSql & " AND prfFimUsofruicao =" & CR77Lib.oLib.CR_FormatData(pDataTermino, mvarTipoBanco)

    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If RdoBco.EOF Then
      CR_f77BuscaPAqsProgFer = False
    Else
      CR_f77BuscaPAqsProgFer = True
      pDtIniPerAqs = RdoBco("prfInicPerAquisitivo").Value
      pDtFimPerAqs = RdoBco("prfFimPerAquisitivo").Value
    End If

L0:
    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If
    RdoBco = Nothing
    Exit Function

L1:

    CR_f77BuscaPAqsProgFer = False
    Resume L0

  End Function

  ''' <summary>
  ''' Reads the termination selection for the person and competence, and returns the acquisition
  ''' start together with the due and proportional holiday avos. The outputs stay "" and 0 when no
  ''' row is found or an error is trapped.
  ''' </summary>
  Public Function CR_f77BuscaPAqsSelResc(ByVal pCodPessoa As Integer, _
                                         ByVal pCompet As Integer, _
                                         ByRef pDtIniPerAqs As String, _
                                         ByRef pNroAvosVenc As Short, _
                                         ByRef pNroAvosprop As Short) As Boolean

    Dim lSql As String
    Dim RdoBco As ADODB.Recordset

    lSql = ""
    On Error GoTo L1


    pDtIniPerAqs = ""
    pNroAvosVenc = 0
    pNroAvosprop = 0

    lSql = "SELECT * FROM SELECAO_RESCISAO WHERE"
    lSql = lSql & " rscCodPessoa=" & pCodPessoa
    lSql = lSql & " AND rscCompetRescisao =" & pCompet


    RdoBco = CR77LibLogin.HSIS.BDConexao.Execute(lSql)

    If RdoBco.EOF Then
      CR_f77BuscaPAqsSelResc = False
    Else
      CR_f77BuscaPAqsSelResc = True
      pDtIniPerAqs = RdoBco("rscDtInicPerAquisitivo").Value
      pNroAvosVenc = RdoBco("rscAvosFeriasVenc").Value
      pNroAvosprop = RdoBco("rscAvosFeriasProp").Value
    End If

L0:
    If Not RdoBco Is Nothing Then
      RdoBco.Close()
    End If
    RdoBco = Nothing

    Exit Function

L1:

    CR_f77BuscaPAqsSelResc = False
    Resume L0

  End Function

End Class
