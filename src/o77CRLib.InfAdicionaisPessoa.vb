Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VB6Methods
Partial Friend Class o77CRLib

    ''' <summary>
    ''' Fills the out parameters from one person's row in PESSOA_FISICA joined to PESSOA_PESS. Every
    ''' output is reset before the query, so a person with no row gives True with 0 and empty
    ''' strings. Only a failure gives False.
    ''' </summary>
    Public Function CR_f77MobilityBusca(ByVal CodPessoa As Integer, ByRef pMobilityId As Short, ByRef pMobilityInicio As String, ByRef pMobilityFinal As String, ByRef pMobilityJob As String, ByRef pMobilityPrograma As String, ByRef pMobilityHome As String, ByRef pMobilityProgr1 As String, ByRef pMobilityProgr2 As String, ByRef pMobilityEmailHome As String, ByRef pMobilityGpid As String, ByRef pMobilitySapid As String, ByRef pMobilityEscaninho As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String
        Dim rs As ADODB.Recordset

        lSql = "SELECT pfiMobilityId, pfiMobilityInicio, pfiMobilityFinal,pfiMobilityJob,pfiMobilityPrograma,"
        pMobilityId = 0
        pMobilityInicio = ""
        pMobilityFinal = ""
        pMobilityJob = ""
        pMobilityPrograma = ""
        pMobilityHome = ""
        pMobilityProgr1 = ""
        pMobilityProgr2 = ""
        pMobilityEmailHome = ""
        pMobilityGpid = ""
        pMobilitySapid = ""
        pMobilityEscaninho = ""

        '10/02 - incluido o e-mail pessoal cf. OS 2888
        lSql = lSql & "pfiMobilityHome,pfiMobilityProgr1,pfiMobilityProgr2, pfiMobilityEmailHome, pesGpid, pesSapid, pfiEscaninho "
        ' The join to PESSOA_PESS is written in the WHERE clause, so both tables must hold a row
        ' for the person. A row in only one of them gives the same empty result as an unknown
        ' code.
        lSql = lSql & "FROM PESSOA_FISICA, PESSOA_PESS WHERE pfiCodPessoa = " & CodPessoa
        lSql = lSql & " AND pfiCodPessoa = pesCodPessoa"

        rs = HSIS.BDConexao.Execute(lSql, , 0)

        If Not rs.EOF Then
            ' Prefixing "0" turns a null id into "0", which converts to 0. For example, an id of 7
            ' becomes "07" and then 7. A value that is not numeric raises an error, so the result
            ' is False with every output still at its reset value.
            pMobilityId = CShort(0) & rs.Fields("pfiMobilityId").Value
            ' Prefixing "" turns each null column into an empty string, the same value a missing
            ' row leaves.
            pMobilityInicio = "" & rs.Fields("pfiMobilityInicio").Value
            pMobilityFinal = "" & rs.Fields("pfiMobilityFinal").Value
            pMobilityJob = "" & rs.Fields("pfiMobilityJob").Value
            pMobilityPrograma = "" & rs.Fields("pfiMobilityPrograma").Value
            pMobilityHome = "" & rs.Fields("pfiMobilityHome").Value
            pMobilityProgr1 = "" & rs.Fields("pfiMobilityProgr1").Value
            pMobilityProgr2 = "" & rs.Fields("pfiMobilityProgr2").Value
            pMobilityEmailHome = "" & rs.Fields("pfiMobilityEmailHome").Value
            pMobilityGpid = "" & rs.Fields("pesgpid").Value
            pMobilitySapid = "" & rs.Fields("pessapid").Value
            pMobilityEscaninho = "" & rs.Fields("pfiEscaninho").Value
        End If

        CR_f77MobilityBusca = True

cr_sai:
        ' rs is still Nothing when the error came before Execute returned, so Close is only called
        ' on a recordset that was opened.
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

cr_trata:
        ' Resume cr_sai clears the error and still closes the recordset. Outputs assigned before
        ' the error keep their new values.
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Mobility", 0)
        CR_f77MobilityBusca = False
        Resume cr_sai

    End Function

    'Mobilidade - Portal - 23/03/2008
    Public Function CR_f77PontoWebBusca(ByVal CodPessoa As Integer, ByRef pAcessaPortal As Short, ByRef pAcessaPontoWeb As Short) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String
        Dim rs As ADODB.Recordset

        lSql = "SELECT pesAcessaPortal, pesAcessaPontoWeb "
        ' Both flags start at 0, so an unknown person gives True with both flags 0.
        pAcessaPortal = 0
        pAcessaPontoWeb = 0

        lSql = lSql & " FROM PESSOA_PESS WHERE pesCodPessoa = " & CodPessoa

        rs = HSIS.BDConexao.Execute(lSql, , 0)

        If Not rs.EOF Then
            ' A null flag becomes "0" and so 0. A stored 1 becomes "01", which converts to 1.
            pAcessaPortal = CShort(0) & rs.Fields("pesAcessaPortal").Value
            pAcessaPontoWeb = CShort(0) & rs.Fields("pesAcessaPontoWeb").Value
        End If

        CR_f77PontoWebBusca = True

cr_sai:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "CR_f77PontoWebBusca", 0)
        CR_f77PontoWebBusca = False
        Resume cr_sai

    End Function

    ''' <summary>
    ''' Returns True with an empty pRacaCor both when the person has no PESSOA_FISICA row and when
    ''' the column is null. Only an error gives False.
    ''' </summary>
    Public Function CR_f77RacaCorBusca(ByVal CodPessoa As Integer, ByRef pRacaCor As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String
        Dim rs As ADODB.Recordset

        lSql = "SELECT pfiRacaCor "
        pRacaCor = ""

        lSql = lSql & "FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa

        rs = HSIS.BDConexao.Execute(lSql, , 0)

        If Not rs.EOF Then
            pRacaCor = "" & rs.Fields("pfiRacaCor").Value
        End If

        CR_f77RacaCorBusca = True

cr_sai:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca RacaCor", 0)
        CR_f77RacaCorBusca = False
        Resume cr_sai

    End Function

    ''' <summary>
    ''' Writes the mobility columns to PESSOA_FISICA and the two identifiers to PESSOA_PESS with two
    ''' separate statements. The result starts False and the handler leaves it, so only a run that
    ''' reaches the end returns True. A code matching no row updates nothing and still returns True.
    ''' </summary>
    Public Function CR_f77MobilitySet(ByVal pCodPessoa As Integer, ByVal pMobilityId As Short, ByVal pMobilityInicio As String, ByVal pMobilityFinal As String, ByVal pMobilityJob As String, ByVal pMobilityPrograma As String, ByVal pMobilityHome As String, ByVal pMobilityProgr1 As String, ByVal pMobilityProgr2 As String, ByVal pMobilityEmailHome As String, ByVal pMobilityGpid As String, ByVal pMobilitySapid As String, ByVal pMobilityEscaninho As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String

        lSql = "UPDATE PESSOA_FISICA"
        CR_f77MobilitySet = False
        lSql = lSql & " SET pfiMobilityId = " & CStr(pMobilityId)
        ' Each date column is written only when IsDate6 accepts the text. An empty or unparseable
        ' string stores NULL instead of raising an error.
        If IsDate6(pMobilityInicio) Then
            lSql = lSql & ",pfiMobilityInicio= " & oLib.CR_FormatDataEdit(pMobilityInicio, mvarTipoBanco, "")
        Else
            lSql = lSql & ",pfiMobilityInicio = NULL"
        End If
        If IsDate6(pMobilityFinal) Then
            lSql = lSql & ",pfiMobilityFinal= " & oLib.CR_FormatDataEdit(pMobilityFinal, mvarTipoBanco, "")
        Else
            lSql = lSql & ",pfiMobilityFinal = NULL"
        End If
        ' Text columns store an empty argument as '' rather than NULL. Single quotes are doubled
        ' so the value stays inside the literal.
        lSql = lSql & ",pfiMobilityJob = '" & Replace(pMobilityJob, "'", "''") & "'"
        lSql = lSql & ",pfiMobilityPrograma = '" & Replace(pMobilityPrograma, "'", "''") & "'"
        lSql = lSql & ",pfiMobilityHome = '" & Replace(pMobilityHome, "'", "''") & "'"

        If IsDate6(pMobilityProgr1) Then
            lSql = lSql & ",pfiMobilityProgr1= " & oLib.CR_FormatDataEdit(pMobilityProgr1, mvarTipoBanco, "")
        Else
            lSql = lSql & ",pfiMobilityProgr1 = NULL"
        End If
        If IsDate6(pMobilityProgr2) Then
            lSql = lSql & ",pfiMobilityProgr2= " & oLib.CR_FormatDataEdit(pMobilityProgr2, mvarTipoBanco, "")
        Else
            lSql = lSql & ",pfiMobilityProgr2 = NULL"
        End If

        lSql = lSql & ",pfiMobilityEmailHome = '" & Replace(pMobilityEmailHome, "'", "''") & "'"
        lSql = lSql & ",pfiEscaninho = '" & Replace(pMobilityEscaninho, "'", "''") & "'"
        lSql = lSql & " WHERE pfiCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(lSql)


        ' The two statements are not grouped here. If this second update fails, the PESSOA_FISICA
        ' changes stay written and the result is False.
        lSql = "UPDATE PESSOA_PESS"
        lSql = lSql & " SET pesGpid = '" & Replace(pMobilityGpid, "'", "''") & "'"
        lSql = lSql & ",pesSapid = '" & Replace(pMobilitySapid, "'", "''") & "'"
        lSql = lSql & " WHERE pesCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(lSql)

        CR_f77MobilitySet = True

cr_sai:

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Mobility", 0)
        Resume cr_sai

    End Function

    'Mobilidade - Portal - 23/03/2008
    Public Function CR_f77PontoWebSet(ByVal pCodPessoa As Integer, ByVal pAcessaPortal As Short, ByVal pAcessPontoWeb As Short) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String

        lSql = "UPDATE PESSOA_PESS"
        ' Set before the update because the handler does not touch the result. A failed update
        ' therefore returns False. The flags are written as bare numbers, exactly as given.
        CR_f77PontoWebSet = False
        lSql = lSql & " SET pesAcessaPortal = " & CStr(pAcessaPortal)
        lSql = lSql & ",pesAcessaPontoWeb = " & CStr(pAcessPontoWeb)
        lSql = lSql & " WHERE pesCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(lSql)

        CR_f77PontoWebSet = True

cr_sai:

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "CR_f77PontoWebSet", 0)
        Resume cr_sai

    End Function

    ''' <summary>
    ''' An empty pRacaCor is stored as '', so CR_f77RacaCorBusca reads it back as the same empty
    ''' string a null column gives.
    ''' </summary>
    Public Function CR_f77RacaCorSet(ByVal pCodPessoa As Integer, ByVal pRacaCor As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String

        lSql = "UPDATE PESSOA_FISICA"
        CR_f77RacaCorSet = False
        lSql = lSql & " SET pfiRacaCor = '" & Replace(pRacaCor, "'", "''") & "'"
        lSql = lSql & " WHERE pfiCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(lSql)

        CR_f77RacaCorSet = True

cr_sai:

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Raça/Cor", 0)
        Resume cr_sai

    End Function

    ''' <summary>
    ''' The value goes in as quoted text with quotes doubled. CR_f77CotaPNEBusca returns it
    ''' unchanged, or "" for null or a missing row.
    ''' </summary>
    Public Function CR_f77CotaPNESet(ByVal pCodPessoa As Integer, ByVal pCotaPNE As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String

        lSql = "UPDATE PESSOA_FISICA"
        CR_f77CotaPNESet = False
        lSql = lSql & " SET pfiCotaPNE = '" & Replace(pCotaPNE, "'", "''") & "'"
        lSql = lSql & " WHERE pfiCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(lSql)

        CR_f77CotaPNESet = True

cr_sai:

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Cota PNE", 0)
        Resume cr_sai

    End Function

    ''' <summary>
    ''' A missing person and a null column both give True with an empty pCotaPNE. Only an error
    ''' gives False.
    ''' </summary>
    Public Function CR_f77CotaPNEBusca(ByVal CodPessoa As Integer, ByRef pCotaPNE As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String
        Dim rs As ADODB.Recordset

        lSql = "SELECT pfiCotaPNE "
        pCotaPNE = ""

        lSql = lSql & "FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa

        rs = HSIS.BDConexao.Execute(lSql, , 0)

        If Not rs.EOF Then
            pCotaPNE = "" & rs.Fields("pfiCotaPNE").Value
        End If

        CR_f77CotaPNEBusca = True

cr_sai:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cota PNE", 0)
        CR_f77CotaPNEBusca = False
        Resume cr_sai

    End Function

    ''' <summary>
    ''' Reads both values from PESSOA_FIS_FUNC. Both start at 0, so a missing row gives True with
    ''' zeros.
    ''' </summary>
    Public Function CR_f77BuscaComplTrabCed(ByVal CodPessoa As Integer, ByRef pTpRegTrab As Short, ByRef pTpRegPrev As Short) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String
        Dim rs As ADODB.Recordset

        lSql = "SELECT pffESTpRegTrabCedente, pffESTpRegPrevCedente "
        CR_f77BuscaComplTrabCed = False
        pTpRegTrab = 0
        pTpRegPrev = 0

        lSql = lSql & "FROM PESSOA_FIS_FUNC WHERE pffCodPessoa = " & CodPessoa

        rs = HSIS.BDConexao.Execute(lSql, , 0)

        If Not rs.EOF Then
            ' A null column becomes "0" and so 0. A value that is not numeric raises an error, and
            ' the result is False.
            pTpRegTrab = CShort(0) & rs.Fields("pffESTpRegTrabCedente").Value
            pTpRegPrev = CShort(0) & rs.Fields("pffESTpRegPrevCedente").Value
        End If

        CR_f77BuscaComplTrabCed = True

cr_sai:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cota PNE", 0)
        CR_f77BuscaComplTrabCed = False
        Resume cr_sai

    End Function

    ''' <summary>
    ''' Same pattern as CR_f77CotaPNESet, writing pfiCotaPNP as quoted text for CR_f77CotaPNPBusca
    ''' to read back.
    ''' </summary>
    Public Function CR_f77CotaPNPSet(ByVal pCodPessoa As Integer, ByVal pCotaPNP As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String

        lSql = "UPDATE PESSOA_FISICA"
        CR_f77CotaPNPSet = False
        lSql = lSql & " SET pfiCotaPNP = '" & Replace(pCotaPNP, "'", "''") & "'"
        lSql = lSql & " WHERE pfiCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(lSql)

        CR_f77CotaPNPSet = True

cr_sai:

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Cota PNP", 0)
        Resume cr_sai

    End Function

    ''' <summary>
    ''' A missing person and a null column both give True with an empty pCotaPNP.
    ''' </summary>
    Public Function CR_f77CotaPNPBusca(ByVal CodPessoa As Integer, ByRef pCotaPNP As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String
        Dim rs As ADODB.Recordset

        lSql = "SELECT pfiCotaPNP "
        pCotaPNP = ""

        lSql = lSql & "FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa

        rs = HSIS.BDConexao.Execute(lSql, , 0)

        If Not rs.EOF Then
            pCotaPNP = "" & rs.Fields("pfiCotaPNP").Value
        End If

        CR_f77CotaPNPBusca = True

cr_sai:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cota PNP", 0)
        CR_f77CotaPNPBusca = False
        Resume cr_sai

    End Function

    ''' <summary>
    ''' Only the two dates fall back to NULL when IsDate6 rejects them. The other four columns are
    ''' always written as quoted text, so an empty argument stores ''.
    ''' </summary>
    Public Function CR_f77OrgaoClasseSet(ByVal pCodPessoa As Integer, ByVal pSigla As String, ByVal pDataEmissao As String, ByVal pDataValidade As String, ByVal pConselho As String, ByVal pEstado As String, ByVal pRegistro As String) As Boolean

        On Error GoTo cr_trata

        Dim lSql As String

        lSql = "UPDATE PESSOA_FISICA"
        CR_f77OrgaoClasseSet = False
        lSql = lSql & " SET pfiProfisSiglaConselho = '" & Replace(pSigla, "'", "''") & "'"
        If IsDate6(pDataEmissao) Then
            lSql = lSql & ",pfiESOCDtExpedicao= " & oLib.CR_FormatDataEdit(pDataEmissao, mvarTipoBanco, "")
        Else
            lSql = lSql & ",pfiESOCDtExpedicao = NULL"
        End If
        If IsDate6(pDataValidade) Then
            lSql = lSql & ",pfiESOCDtValidade= " & oLib.CR_FormatDataEdit(pDataValidade, mvarTipoBanco, "")
        Else
            lSql = lSql & ",pfiESOCDtValidade = NULL"
        End If
        lSql = lSql & ",pfiProfisNomeConselho = '" & Replace(pConselho, "'", "''") & "'"
        lSql = lSql & ",pfiProfisRegiaoConselho = '" & Replace(pEstado, "'", "''") & "'"
        lSql = lSql & ",pfiNroRegProfis = '" & Replace(pRegistro, "'", "''") & "'"
        lSql = lSql & " WHERE pfiCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(lSql)

        CR_f77OrgaoClasseSet = True

cr_sai:

        Exit Function

cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Órgão de Classe", 0)
        Resume cr_sai

    End Function

    'Funcao para realizar pesquisas genericas na base de dados
    Public Function CR_f77GetGenerica(ByVal plTabela As String, ByVal plCampoDescricao As String, ByVal plCampoCod1 As String, ByVal plCampoCod2 As String, ByVal plFiltro As String, ByVal plDistinct As Boolean, ByVal plOrdem As String, ByRef pObjeto As String) As String

        Dim lSql As String = ""

        On Error GoTo cr_trata

        Dim rs As ADODB.Recordset

        CR_f77GetGenerica = ""
        lSql = ""

        ' Every argument except plDistinct is pasted into the SQL as given, with no quote
        ' doubling. Callers must therefore pass valid SQL fragments for the table, columns, filter
        ' and order.
        lSql = lSql & " SELECT "
        If plDistinct Then
            lSql = lSql & " DISTINCT "
        End If
        lSql = lSql & " " & plCampoDescricao & " AS Descricao "

        If plCampoCod1 <> "" Then
            lSql = lSql & " ," & plCampoCod1 & " AS Cod1 "
        End If

        ' Cod2 is only selected together with Cod1, so a plCampoCod2 given without plCampoCod1 is
        ' dropped.
        If plCampoCod1 <> "" And plCampoCod2 <> "" Then
            lSql = lSql & " ," & plCampoCod2 & " AS Cod2 "
        End If

        lSql = lSql & " FROM " & plTabela & " "

        If plFiltro <> "" Then
            lSql = lSql & " WHERE " & plFiltro & " "
        End If

        If plOrdem <> "" Then
            lSql = lSql & " ORDER BY " & plOrdem & " "
        End If

        rs = HSIS.BDConexao.Execute(lSql, , 0)
        ' Only the first row's Descricao is read. When several rows match, plOrdem decides which
        ' one is returned. Cod1 and Cod2 are selected but not read here.
        If Not rs.EOF Then
            CR_f77GetGenerica = rs.Fields("Descricao").Value
            ' pObjeto receives the same text as the return value. No row gives "" for both.
            pObjeto = rs.Fields("Descricao").Value
        Else
            CR_f77GetGenerica = ""
            pObjeto = ""
        End If

        ' The success path closes the recordset and exits here, so cr_sai runs only after an
        ' error.
        rs.Close()
        rs = Nothing

        Exit Function

cr_sai:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

' pObjeto is not reset before the query. An error raised before it is assigned leaves the caller's
' value, while the result stays "".
cr_trata:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga das Empresas GetGenerica", 0)
        Resume cr_sai

    End Function

End Class
