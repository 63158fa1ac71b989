' Wraps the LOTACAO table, which holds each company's lotações with a parent node and an access
' key, and the ESTRUTURA_LOTACAO table of key segments, over an ADODB connection the caller
' assigns through BD. A caller sets the key properties (CodEmpresa, CodLotacao, LotacaoNroSeql,
' TotalSet and the ordering flags) and calls BuscaOrganograma, BuscaSubordinados or MontaSet. That
' call opens a recordset in mvarDset and copies its first row into the private fields, and
' LeProximo advances through the rest. Salva, SalvaEstrutura, SalvaSubDv and the Exclui methods
' write the fields back keyed on the same values. MontaChaveAcesso rebuilds every access key by
' walking parent links through the recursive sBuscaPai, while VerificaNodos,
' ExisteReferenciaCircular and EstruturaEstaCorreta check the tree and the segment layout. Most
' methods report through Retorno: 0 for success, 1 for no row, 2 for an error.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Friend Class o76Lotacao
    Implements System.IDisposable

    'Variaveis para acesso as propriedades
    'através de Get e Let
    Private mvarCn                  As ADODB.Connection
    ''' <summary>
    ''' The open recordset shared by BuscaOrganograma, BuscaSubordinados, MontaSet and LeProximo;
    ''' each search discards the previous one, and LeProximo moves this same cursor, so only one
    ''' listing can be walked at a time per instance.
    ''' </summary>
    Private mvarDset                As ADODB.Recordset
    ''' <summary>
    ''' Status read by callers through Retorno: 0 after a successful read or write, 1 when a search
    ''' finds no row (or VerificaCompatibilidade meets a non-numeric code), 2 after any error or a
    ''' failed existence check in Salva/SalvaEstrutura.
    ''' </summary>
    Private mvarRetorno             As Short
    Private mvarNroRegs             As Integer
    ''' <summary>
    ''' In MontaSet, True lists every row of the company (or every structure segment) with ordering;
    ''' False restricts the select to the single key held in CodLotacao or LotacaoNroSeql.
    ''' </summary>
    Private mvarTotalSet            As Boolean
    Private mTipoBanco              As Short
    ''' <summary>
    ''' Ordering choice for MontaSet's full LOTACAO listing: 0 orders by code or access key
    ''' depending on mOrdemChave, any other value orders by denomination.
    ''' </summary>
    Private mOrdemSet               As Short
    ''' <summary>
    ''' Only consulted when mOrdemSet is 0: 0 orders by lotCodLotacao, any other value by
    ''' lotChaveAcesso.
    ''' </summary>
    Private mOrdemChave             As Short

    Private mlotCodEmpresa          As String      'LOTACAO.LOTCODEMPRESA%TYPE;
    Private mlotCodlotacao          As String      'LOTACAO.LOTCODLOTACAO%TYPE;
    Private mlotDenominacao         As String      'LOTACAO.LOTDENOMINACAO%TYPE;
    ''' <summary>
    ''' The ten position/name subdivision pairs are written to the database only by SalvaSubDv;
    ''' sMoveDados does not read them back, so they hold whatever the caller last set through the
    ''' properties.
    ''' </summary>
    Private mlotNroPosSubDv1        As Short       'LOTACAO.LOTNROPOSSUBDV1%TYPE;
    Private mlotDenomSubDv1         As String      'LOTACAO.LOTDENOMSUBDV1%TYPE;
    Private mlotNroPosSubDv2        As Short       'LOTACAO.LOTNROPOSSUBDV2%TYPE;
    Private mlotDenomSubDv2         As String      'LOTACAO.LOTDENOMSUBDV2%TYPE;
    Private mlotNroPosSubDv3        As Short       'LOTACAO.LOTNROPOSSUBDV3%TYPE;
    Private mlotDenomSubDv3         As String      'LOTACAO.LOTDENOMSUBDV3%TYPE;
    Private mlotNroPosSubDv4        As Short       'LOTACAO.LOTNROPOSSUBDV4%TYPE;
    Private mlotDenomSubDv4         As String      'LOTACAO.LOTDENOMSUBDV4%TYPE;
    Private mlotNroPosSubDv5        As Short       'LOTACAO.LOTNROPOSSUBDV5%TYPE;
    Private mlotDenomSubDv5         As String      'LOTACAO.LOTDENOMSUBDV5%TYPE;
    Private mlotNroPosSubDv6        As Short       'LOTACAO.LOTNROPOSSUBDV6%TYPE;
    Private mlotDenomSubDv6         As String      'LOTACAO.LOTDENOMSUBDV6%TYPE;
    Private mlotNroPosSubDv7        As Short       'LOTACAO.LOTNROPOSSUBDV7%TYPE;
    Private mlotDenomSubDv7         As String      'LOTACAO.LOTDENOMSUBDV7%TYPE;
    Private mlotNroPosSubDv8        As Short       'LOTACAO.LOTNROPOSSUBDV8%TYPE;
    Private mlotDenomSubDv8         As String      'LOTACAO.LOTDENOMSUBDV8%TYPE;
    Private mlotNroPosSubDv9        As Short       'LOTACAO.LOTNROPOSSUBDV9%TYPE;
    Private mlotDenomSubDv9         As String      'LOTACAO.LOTDENOMSUBDV9%TYPE;
    Private mlotNroPosSubDv10       As Short       'LOTACAO.LOTNROPOSSUBDV10%TYPE;
    Private mlotDenomSubDv10        As String      'LOTACAO.LOTDENOMSUBDV10%TYPE;
    Private mlotHabilitado          As Short       'LOTACAO.LOTHABILITADO%TYPE;
    Private mlotTipoLotacao         As Short       'LOTACAO.LOTTIPOLOTACAO%TYPE;
    Private mlotNodoPai             As String      'LOTACAO.LOTNODOPAI%TYPE;
    ''' <summary>
    ''' Built by MontaChaveAcesso as the chain of ancestor codes, each right-padded with zeros to 17
    ''' characters, root first; MontaChaveAcesso overwrites this field while it loops, so after that
    ''' call it holds the key of the last row processed.
    ''' </summary>
    Private mlotChaveAcesso         As String      'LOTACAO.LOTCHAVEACESSO%TYPE;

    ''' <summary>
    ''' Filled by sMoveDadosSub from the rows returned by BuscaSubordinados; only the name is
    ''' exposed, through NomeResponsavel.
    ''' </summary>
    Private mmteCodPessoa           As Integer     'VB... = MATRICULA_EXTERNA.MTECODPESSOA%TYPE;
    Private mmteNroMatrExterno      As Integer     'VB... = MATRICULA_EXTERNA.MTENROMATREXTERNO%TYPE;
    Private mmteNomeExtenso         As String      'VB... = MATRICULA_EXTERNA.MTENOMEEXTENSO%TYPE;

    ''' <summary>
    ''' Filled by sMoveDadosEstrut from ESTRUTURA_LOTACAO and written by SalvaEstrutura; the
    ''' sequence number is the row key for select, update and delete.
    ''' </summary>
    Private meslLotacaoNroSeql      As Short       'ESTRUTURA_LOTACAO.ESLLOTACAONROSEQL%TYPE;
    Private meslLotacaoPosInic      As Short       'ESTRUTURA_LOTACAO.ESLLOTACAOPOSINIC%TYPE;
    Private meslLotacaoQtdePos      As Short       'ESTRUTURA_LOTACAO.ESLLOTACAOQTDEPOS%TYPE;
    Private meslLotacaoDenominacao  As String      'ESTRUTURA_LOTACAO.ESLLOTACAODENOMINACAO%TYPE;

    Private mNroFilial              As Short
    Private mQtdeExistente          As Short
    Private mQtdePlanejada          As Short
    ''' <summary>
    ''' Used by BuscaSubordinados as the supervisor code to filter on, and exposed by Responsavel
    ''' after narrowing to Short.
    ''' </summary>
    Private mCodResponsavel         As Integer

    Private mNroNiveis              As Short
    Private mGeraNomeNiveis         As Boolean

    Private mDescrGeral             As String

    ''' <summary>
    ''' When 1, MontaSet's full listing keeps only rows whose lotHabilitado is 0; any other value
    ''' leaves the filter off.
    ''' </summary>
    Private mLotAtiva               As Short

    Private mlotVincProjeto         As Short    ' COM VINCULO DO PROJETO NA LOTACAO ( 0 = NAO  ,  1 = SIM)
    Private mlotCodLotacaoReduzido  As String     'LOTACAO.LOTCODLOTACAOREDUZIDO%TYPE;

    Private mlotCodlotacaoMega      As String      'LOTACAO - Campo para vinculo com o sistema MEGA
    ''' <summary>
    ''' Decided once in New by asking whether Lotacao has a lotCodLotacaoMega column; it gates that
    ''' column in Salva's INSERT and UPDATE and in sMoveDados, so the same class works against
    ''' databases with or without it.
    ''' </summary>
    Private bUsaMega                As Boolean

    Public Property NroPosSubDv1() As Short
        Get
            NroPosSubDv1 = mlotNroPosSubDv1
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv1 = Value
        End Set
    End Property

    Public Property DenomSubDv1() As String
        Get
            DenomSubDv1 = mlotDenomSubDv1
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv1 = Value
        End Set
    End Property

    Public Property NroPosSubDv2() As Short
        Get
            NroPosSubDv2 = mlotNroPosSubDv2
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv2 = Value
        End Set
    End Property

    Public Property DenomSubDv2() As String
        Get
            DenomSubDv2 = mlotDenomSubDv2
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv2 = Value
        End Set
    End Property

    Public Property NroPosSubDv3() As Short
        Get
            NroPosSubDv3 = mlotNroPosSubDv3
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv3 = Value
        End Set
    End Property

    Public Property DenomSubDv3() As String
        Get
            DenomSubDv3 = mlotDenomSubDv3
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv3 = Value
        End Set
    End Property

    Public Property NroPosSubDv4() As Short
        Get
            NroPosSubDv4 = mlotNroPosSubDv4
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv4 = Value
        End Set
    End Property

    Public Property DenomSubDv4() As String
        Get
            DenomSubDv4 = mlotDenomSubDv4
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv4 = Value
        End Set
    End Property

    Public Property NroPosSubDv5() As Short
        Get
            NroPosSubDv5 = mlotNroPosSubDv5
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv5 = Value
        End Set
    End Property

    Public Property DenomSubDv5() As String
        Get
            DenomSubDv5 = mlotDenomSubDv5
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv5 = Value
        End Set
    End Property

    Public Property NroPosSubDv6() As Short
        Get
            NroPosSubDv6 = mlotNroPosSubDv6
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv6 = Value
        End Set
    End Property

    Public Property DenomSubDv6() As String
        Get
            DenomSubDv6 = mlotDenomSubDv6
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv6 = Value
        End Set
    End Property

    Public Property NroPosSubDv7() As Short
        Get
            NroPosSubDv7 = mlotNroPosSubDv7
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv7 = Value
        End Set
    End Property

    Public Property DenomSubDv7() As String
        Get
            DenomSubDv7 = mlotDenomSubDv7
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv7 = Value
        End Set
    End Property

    Public Property NroPosSubDv8() As Short
        Get
            NroPosSubDv8 = mlotNroPosSubDv8
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv8 = Value
        End Set
    End Property

    Public Property DenomSubDv8() As String
        Get
            DenomSubDv8 = mlotDenomSubDv8
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv8 = Value
        End Set
    End Property

    Public Property NroPosSubDv9() As Short
        Get
            NroPosSubDv9 = mlotNroPosSubDv9
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv9 = Value
        End Set
    End Property

    Public Property DenomSubDv9() As String
        Get
            DenomSubDv9 = mlotDenomSubDv9
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv9 = Value
        End Set
    End Property

    Public Property NroPosSubDv10() As Short
        Get
            NroPosSubDv10 = mlotNroPosSubDv10
        End Get
        Set(ByVal Value As Short)
            mlotNroPosSubDv10 = Value
        End Set
    End Property

    Public Property DenomSubDv10() As String
        Get
            DenomSubDv10 = mlotDenomSubDv10
        End Get
        Set(ByVal Value As String)
            mlotDenomSubDv10 = Value
        End Set
    End Property

    Public Property Habilitado() As Short
        Get
            Habilitado = mlotHabilitado
        End Get
        Set(ByVal Value As Short)
            mlotHabilitado = Value
        End Set
    End Property

    Public Property VincProjeto() As Short
        Get
            VincProjeto = mlotVincProjeto
        End Get
        Set(ByVal Value As Short)
            mlotVincProjeto = Value
        End Set
    End Property

    Public Property CodEmpresa() As String
        Get
            CodEmpresa = mlotCodEmpresa
        End Get
        Set(ByVal Value As String)
            mlotCodEmpresa = Value
        End Set
    End Property

    Public Property CodLotacaoReduzido() As String
        Get
            CodLotacaoReduzido = mlotCodLotacaoReduzido
        End Get
        Set(ByVal Value As String)
            mlotCodLotacaoReduzido = Value
        End Set
    End Property

    Public Property LotacaoNroSeql() As Short
        Get
            LotacaoNroSeql = meslLotacaoNroSeql
        End Get
        Set(ByVal Value As Short)
            meslLotacaoNroSeql = Value
        End Set
    End Property

    Public Property LotacaoPosInic() As Short
        Get
            LotacaoPosInic = meslLotacaoPosInic
        End Get
        Set(ByVal Value As Short)
            meslLotacaoPosInic = Value
        End Set
    End Property

    Public Property LotacaoQtdePos() As Short
        Get
            LotacaoQtdePos = meslLotacaoQtdePos
        End Get
        Set(ByVal Value As Short)
            meslLotacaoQtdePos = Value
        End Set
    End Property

    Public Property LotacaoDenominacao() As String
        Get
            LotacaoDenominacao = meslLotacaoDenominacao
        End Get
        Set(ByVal Value As String)
            meslLotacaoDenominacao = Value
        End Set
    End Property

    Public Property TipoLotacao() As Short
        Get
            TipoLotacao = mlotTipoLotacao
        End Get
        Set(ByVal Value As Short)
            mlotTipoLotacao = Value
        End Set
    End Property

    Public Property NodoPai() As String
        Get
            NodoPai = mlotNodoPai
        End Get
        Set(ByVal Value As String)
            mlotNodoPai = Value
        End Set
    End Property

    Public Property ChaveAcesso() As String
        Get
            ChaveAcesso = mlotChaveAcesso
        End Get
        Set(ByVal Value As String)
            mlotChaveAcesso = Value
        End Set
    End Property

    Public WriteOnly Property BDClasse() As Short
        Set(ByVal Value As Short)
            mTipoBanco = Value
        End Set
    End Property

    Public Property CodLotacao() As String
        Get
            CodLotacao = mlotCodlotacao
        End Get
        Set(ByVal Value As String)
            mlotCodlotacao = Value
        End Set
    End Property

    Public Property Denominacao() As String
        Get
            Denominacao = mlotDenominacao
        End Get
        Set(ByVal Value As String)
            mlotDenominacao = Value
        End Set
    End Property

    ''' <summary>
    ''' CShort converts the Integer code, so a value outside the Short range (-32768 to 32767)
    ''' raises an overflow error on read.
    ''' </summary>
    Public ReadOnly Property Responsavel() As Short
        Get
            Responsavel = CShort(mCodResponsavel)
        End Get
    End Property

    Public ReadOnly Property NomeResponsavel() As String
        Get
            NomeResponsavel = mmteNomeExtenso
        End Get
    End Property

    Public Property NroFilial() As Short
        Get
            NroFilial = mNroFilial
        End Get
        Set(ByVal pVlr As Short)
            mNroFilial = pVlr
        End Set
    End Property

    Public ReadOnly Property QuantidadeExistente() As Short
        Get
            QuantidadeExistente = mQtdeExistente
        End Get
    End Property

    Public ReadOnly Property QuantidadePlanejada() As Short
        Get
            QuantidadePlanejada = mQtdePlanejada
        End Get
    End Property

    ' Campo para controle integrado ao Sistema Mega
    Public Property CodLotacaoMega() As String
        Get
            CodLotacaoMega = mlotCodlotacaoMega
        End Get
        Set(ByVal Value As String)
            mlotCodlotacaoMega = Value
        End Set
    End Property

    ''' <summary>
    ''' Connection used by every data method except sIncluiLotacaoWEB; it must be set before any
    ''' search, and BuscaOrganograma, BuscaSubordinados and MontaSet report error 1002 with Retorno
    ''' 2 when it is Nothing. Dispose does not close it, so the caller keeps ownership.
    ''' </summary>
    Public Property BD() As ADODB.Connection
        Get
            BD = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            mvarCn = Value
        End Set
    End Property

    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property

    ''' <summary>
    ''' Takes effect on the next MontaSet with TotalSet True; see mOrdemSet for the values.
    ''' </summary>
    Public WriteOnly Property OrdemSet() As Short
        Set(ByVal Value As Short)
            mOrdemSet = Value
        End Set
    End Property

    Public WriteOnly Property OrdemChave() As Short
        Set(ByVal Value As Short)
            mOrdemChave = Value
        End Set
    End Property

    Public WriteOnly Property LotAtiva() As Short
        Set(ByVal Value As Short)
            mLotAtiva = Value
        End Set
    End Property

    ''' <summary>
    ''' Counts the lotações of CodEmpresa; on any error it returns 0 without a message, so a 0
    ''' result can mean either no rows or a failure. It does not touch Retorno.
    ''' </summary>
    Public Function NroRegs() As Integer

        Dim xSQL As String
        Dim xRs  As ADODB.Recordset

        On Error GoTo TrataErro

        NroRegs = 0

        mvarNroRegs = 0

        xSQL = "SELECT Count(lotCodLotacao) as C FROM LOTACAO"

        xSQL = xSQL & " WHERE lotCodEmpresa='" & fTextoSQL(mlotCodEmpresa) & "'"

        ' The aggregate always returns one row; the alias C is read as "c" because ADO field
        ' lookup by name ignores case.
        xRs = mvarCn.Execute(xSQL, , 0)

        mvarNroRegs = xRs.Fields("c").Value

Fim:

        NroRegs = mvarNroRegs

        ' Reached on both the normal and the error path, so the recordset reference is released
        ' either way.
        xRs = Nothing

        Exit Function

TrataErro:

        mvarNroRegs = 0

        Resume Fim

    End Function

    ''' <summary>
    ''' Writes only the twenty subdivision columns of an existing row keyed by CodEmpresa and
    ''' CodLotacao; when no such row exists it returns without changing Retorno, so callers should
    ''' not read a stale Retorno as success.
    ''' </summary>
    Public Sub SalvaSubDv()

        Dim xSQL     As String
        Dim rsGeral  As ADODB.Recordset

        On Error GoTo TrataErro

        xSQL = "SELECT * FROM LOTACAO"

        xSQL = xSQL & " WHERE "

        xSQL = xSQL & " lotCodEmpresa ='" & fTextoSQL(mlotCodEmpresa) & "'"

        xSQL = xSQL & " AND lotCodlotacao ='" & fTextoSQL(mlotCodlotacao) & "'"

        ' Existence check only; the recordset is not kept, and the UPDATE below uses the same
        ' WHERE clause.
        If mvarCn.Execute(xSQL, , 0).EOF Then
            Exit Sub
        End If

        xSQL = "UPDATE LOTACAO SET "

        xSQL = xSQL & "lotNroPosSubDv1 = " & mlotNroPosSubDv1 & ","

        xSQL = xSQL & "lotDenomSubDv1 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv1) & "',"

        xSQL = xSQL & "lotNroPosSubDv2 = " & mlotNroPosSubDv2 & ","

        xSQL = xSQL & "lotDenomSubDv2 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv2) & "',"

        xSQL = xSQL & "lotNroPosSubDv3 = " & mlotNroPosSubDv3 & ","

        xSQL = xSQL & "lotDenomSubDv3 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv3) & "',"

        xSQL = xSQL & "lotNroPosSubDv4 = " & mlotNroPosSubDv4 & ","

        xSQL = xSQL & "lotDenomSubDv4 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv4) & "',"

        xSQL = xSQL & "lotNroPosSubDv5 = " & mlotNroPosSubDv5 & ","

        xSQL = xSQL & "lotDenomSubDv5 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv5) & "',"

        xSQL = xSQL & "lotNroPosSubDv6 = " & mlotNroPosSubDv6 & ","

        xSQL = xSQL & "lotDenomSubDv6 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv6) & "',"

        xSQL = xSQL & "lotNroPosSubDv7 = " & mlotNroPosSubDv7 & ","

        xSQL = xSQL & "lotDenomSubDv7 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv7) & "',"

        xSQL = xSQL & "lotNroPosSubDv8 = " & mlotNroPosSubDv8 & ","

        xSQL = xSQL & "lotDenomSubDv8 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv8) & "',"

        xSQL = xSQL & "lotNroPosSubDv9 = " & mlotNroPosSubDv9 & ","

        xSQL = xSQL & "lotDenomSubDv9 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv9) & "',"

        xSQL = xSQL & "lotNroPosSubDv10 = " & mlotNroPosSubDv10 & ","

        xSQL = xSQL & "lotDenomSubDv10 ='" & oLib.CR_fCheckTexto(mlotDenomSubDv10) & "'"

        xSQL = xSQL & " WHERE "
        xSQL = xSQL & " lotCodEmpresa ='" & fTextoSQL(mlotCodEmpresa) & "'"
        xSQL = xSQL & " AND lotCodlotacao ='" & fTextoSQL(mlotCodlotacao) & "'"

        ' The SET list ends without a trailing comma after lotDenomSubDv10, which is why that line
        ' differs from the nine before it.
        mvarCn.Execute(xSQL, , -1)

        mvarRetorno = 0

Fim:

        Exit Sub

TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: Salva", 0)

        ' Any failure in the SELECT or UPDATE lands here with Retorno 2; the caption passed says
        ' Salva rather than SalvaSubDv.
        mvarRetorno = 2

        Resume Fim

    End Sub

    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            mvarTotalSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Lists code, name and parent of every lotação of CodEmpresa, copies the first row through
    ''' sMoveDadosOrg, and leaves the cursor in mvarDset for LeProximo with cr2Organograma. The
    ''' parameters are not used by the query.
    ''' </summary>
    Public Sub BuscaOrganograma(ByVal pCompet As Integer, ByVal pFilial As Short)

        Dim xSQL  As String

        Dim nRet  As Short


        On Error GoTo TrataErro

        xSQL = ""

        If mvarCn Is Nothing Then

            'Erro 1002
            nRet = oErr.CR_ExibeErros(1002, "", 16, "Método: BuscaOrganograma", 1)

            mvarRetorno = 2

            Exit Sub

        End If

        ' Drops the previous listing before the new one, so a failure below leaves mvarDset empty
        ' and LeProximo returns 1 instead of walking old rows.
        mvarDset = Nothing

        xSQL = "SELECT  L.lotCodLotacao,L.lotDenominacao,L.lotNodoPai"

        xSQL = xSQL & " FROM LOTACAO L"

        xSQL = xSQL & " WHERE L.lotCodEmpresa='" & fTextoSQL(mlotCodEmpresa) & "'"

        ' Because MontaChaveAcesso builds each child key as its parent's key plus its own padded
        ' code, sorting by key puts every parent before its descendants: with root "1" and child
        ' "12", the child's key begins with the root's full 34-character key.
        xSQL = xSQL & " ORDER BY L.lotChaveAcesso"

        mvarDset = mvarCn.Execute(xSQL, , 0)

        If mvarDset.EOF Then

            ' An empty company gives Retorno 1 with the object's lotação fields left unchanged.
            mvarRetorno = 1

            Exit Sub

        End If

        ' Sets Retorno to 0 on success, or 2 if a field read fails.
        sMoveDadosOrg()

        Exit Sub


        'TRATAMENTO DE ERRO
TrataErro:

        nRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: BuscaOrganograma", 0)

        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Lists the MATRICULA_EXTERNA rows of everyone whose supervisor (pfuCodPessoaSuperv) equals
    ''' mCodResponsavel, ordered by external registration number; the first row is copied by
    ''' sMoveDadosSub and LeProximo with cr1Subordinados continues.
    ''' </summary>
    Public Sub BuscaSubordinados()

        Dim xSQL  As String

        Dim nRet  As Short


        On Error GoTo TrataErro

        xSQL = ""

        If mvarCn Is Nothing Then

            'Erro 1002
            nRet = oErr.CR_ExibeErros(1002, "", 16, "Método: BuscaSubordinados", 1)

            mvarRetorno = 2

            Exit Sub

        End If

        mvarDset = Nothing

        xSQL = "SELECT MATRICULA_EXTERNA.* "

        xSQL = xSQL & " FROM PESSOA_FUNC,MATRICULA_EXTERNA "

        xSQL = xSQL & " WHERE pfuCodPessoa=mteCodPessoa"

        ' The code is concatenated as a number, so no quoting is needed here.
        xSQL = xSQL & " AND pfuCodPessoaSuperv = " & mCodResponsavel

        xSQL = xSQL & " ORDER BY mteNroMatrExterno"

        mvarDset = mvarCn.Execute(xSQL, , 0)

        If mvarDset.EOF Then

            mvarRetorno = 1

            Exit Sub

        End If

        sMoveDadosSub()

        Exit Sub


        'TRATAMENTO DE ERRO
TrataErro:

        nRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: BuscaSubordinados", 0)

        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' With cr0Lotacao the query targets LOTACAO; any other pQual targets ESTRUTURA_LOTACAO. For
    ''' example, TotalSet True, LotAtiva 1, OrdemSet 0 and OrdemChave 1 build "SELECT * FROM LOTACAO
    ''' WHERE lotCodEmpresa = 'X' AND lotHabilitado=0 ORDER BY lotChaveAcesso". The first row is
    ''' copied into the fields, and Retorno is 0, 1 (no row) or 2 (error).
    ''' </summary>
    Public Sub MontaSet(ByVal pQual As crEnumLotSelectSet)

        Dim xSQL  As String

        Dim nRet  As Short


        On Error GoTo TrataErro

        xSQL = ""

        If mvarCn Is Nothing Then

            'Erro 1002
            nRet = oErr.CR_ExibeErros(1002, "", 16, "Método: MontaSet", 1)

            mvarRetorno = 2

            Exit Sub

        End If

        mvarDset = Nothing

        If pQual = crEnumLotSelectSet.cr0Lotacao Then

            xSQL = "SELECT * FROM LOTACAO "

            xSQL = xSQL & " WHERE lotCodEmpresa = '" & fTextoSQL(mlotCodEmpresa) & "'"

            ' A single-row lookup needs both CodEmpresa and CodLotacao set; the ordering and
            ' active filter apply only to the full listing.
            If Not mvarTotalSet Then

                xSQL = xSQL & " AND lotCodLotacao='" & fTextoSQL(mlotCodlotacao) & "'"

            Else

                ' Se pediu para ordenar somente as ativas
                If mLotAtiva = 1 Then
                    xSQL = xSQL & " AND lotHabilitado=0"
                End If

                If mOrdemSet = 0 Then
                    If mOrdemChave = 0 Then
                        xSQL = xSQL & " ORDER BY lotCodLotacao"
                    Else
                        xSQL = xSQL & " ORDER BY lotChaveAcesso"
                    End If
                Else
                    xSQL = xSQL & " ORDER BY lotDenominacao"
                End If

            End If

        Else

            xSQL = "SELECT * FROM ESTRUTURA_LOTACAO "

            ' The structure table has no company column here, so the full listing returns every
            ' segment in sequence order.
            If Not mvarTotalSet Then

                xSQL = xSQL & " WHERE eslLotacaoNroSeql=" & meslLotacaoNroSeql

            Else
                xSQL = xSQL & " ORDER BY eslLotacaoNroSeql ASC"
            End If

        End If

        mvarDset = mvarCn.Execute(xSQL, , 0)

        If mvarDset.EOF Then

            mvarRetorno = 1

            Exit Sub

        End If

        ' The loader must match the table queried, since each one reads different field names;
        ' LeProximo must be called later with the same pQual for the same reason.
        If pQual = crEnumLotSelectSet.cr0Lotacao Then
            sMoveDados()
        Else
            sMoveDadosEstrut()
        End If

        Exit Sub


        'TRATAMENTO DE ERRO
TrataErro:

        nRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MontaSet", 0)

        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Checks the lotações of the company in P_EmpLotac, not CodEmpresa: Retorno stays 0 when every
    ''' code is numeric, becomes 1 at the first non-numeric code, and 2 when translation or the
    ''' query fails. An empty result also gives 0.
    ''' </summary>
    Public Sub VerificaCompatibilidade()

        Dim xSQL  As String
        Dim rsSET As ADODB.Recordset

        On Error GoTo TrataErro

        xSQL = "SELECT  lotCodLotacao"
        xSQL = xSQL & " FROM LOTACAO"
        ' The $[ ] markers are part of the text handed to oSQL.CR_Traduz; only the CR_SQLGerado
        ' text it produces is executed.
        xSQL = xSQL & " WHERE lotCodEmpresa=$[" & P_EmpLotac
        xSQL = xSQL & "] ORDER BY lotCodLotacao"

        With oSQL
            ' When translation fails, the message and the generated text are shown and nothing is
            ' executed, so rsSET stays Nothing and the loop is skipped via GoTo Fim.
            If .CR_Traduz(xSQL, False) Then
                rsSET = mvarCn.Execute(.CR_SQLGerado, , 0)
            Else
                'Erro 1019 - Erro na tradução do select:
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: VerificaCompatibilidade", 0)
                mvarRetorno = 2
                GoTo Fim
            End If
        End With

        mvarRetorno = 0

        Do Until rsSET.EOF

            ' Stops at the first failing code; later rows are not examined.
            If Not VB6Methods.IsNumeric6(rsSET.Fields("lotCodLotacao").Value) Then
                mvarRetorno = 1
                Exit Do
            End If

            rsSET.MoveNext()
            VB6Methods.DoEvents6()

        Loop

Fim:
        rsSET = Nothing
        Exit Sub

TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: VerificaCompatibilidade", 0)

        mvarRetorno = 2

        Resume Fim

    End Sub


    ''' <summary>
    ''' Returns 0 when correct (also when the table is empty), 1 at the first segment out of place,
    ''' and -1 on error. With segments (start 1, length 3), (4, 2), (6, 5), the expected starts are
    ''' 1, 4 and 6 and all match; if the second started at 5, the result would be 1.
    ''' </summary>
    Public Function EstruturaEstaCorreta() As Short

        '**********************************************
        ' Verifica se todas as compontentes da estrutura
        ' de chave de acesso estão definidas e se elas
        ' estão consecutivas.
        '**********************************************

        Dim xSQL            As String
        Dim xRs             As ADODB.Recordset
        Dim iPosAnterior    As Short

        On Error GoTo TrataErro

        xSQL = "SELECT * FROM ESTRUTURA_LOTACAO ORDER BY eslLotacaoNroSeql ASC"

        ' The first segment must begin at position 1.
        iPosAnterior = 1

        xRs = mvarCn.Execute(xSQL, , 0)

        EstruturaEstaCorreta = 0
        If Not xRs.EOF Then
            Do Until xRs.EOF
                If xRs.Fields("eslLotacaoPosInic").Value <> iPosAnterior Then
                    EstruturaEstaCorreta = 1
                    Exit Do
                End If
                ' The next segment must start right after this one ends, so the expected position
                ' is start plus length; gaps and overlaps both fail.
                iPosAnterior = CShort(xRs.Fields("eslLotacaoPosInic").Value + xRs.Fields("eslLotacaoQtdePos").Value)
                xRs.MoveNext()
                VB6Methods.DoEvents6()
            Loop
        End If

Fim:
        xRs = Nothing
        Exit Function

TrataErro:

        'Não tratado
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: EstruturaEstaCorreta")

        EstruturaEstaCorreta = -1

        Resume Fim

    End Function


    ''' <summary>
    ''' Turns every lotação of P_EmpLotac with a null parent into its own root by copying its code
    ''' into lotNodoPai; sBuscaPai treats a row that is its own parent as the top of a chain.
    ''' Returns True only after the UPDATE runs, and False when translation fails or an error
    ''' occurs.
    ''' </summary>
    Public Function VerificaNodos() As Boolean

        Dim xSQL  As String

        On Error GoTo TrataErro

        xSQL = "UPDATE LOTACAO SET lotNodoPai=lotCodLotacao"
        VerificaNodos = False

        xSQL = xSQL & " WHERE lotCodEmpresa=$[" & P_EmpLotac
        xSQL = xSQL & "] AND lotNodoPai IS NULL"

        With oSQL
            If .CR_Traduz(xSQL, False) Then
                mvarCn.Execute(.CR_SQLGerado, , -1)
            Else
                'Erro 1019 - Erro na tradução do select:
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: VerificaNodos", 0)
                Exit Function
            End If
        End With

        VerificaNodos = True

Fim:

        Exit Function

TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: VerificaNodos", 0)

        Resume Fim

    End Function


    ''' <summary>
    ''' Returns the company's highest lotNroNodo plus 1, 1 when there are no rows or the maximum is
    ''' null or zero, and -1 when translation fails or an error occurs.
    ''' </summary>
    Public Function GetProximoNodo() As Short

        Dim xSQL  As String
        Dim rsSET As ADODB.Recordset

        On Error GoTo TrataErro

        xSQL = "SELECT  MAX(lotNroNodo) AS N"
        GetProximoNodo = -1

        xSQL = xSQL & " FROM LOTACAO"
        xSQL = xSQL & " WHERE lotCodEmpresa=$[" & P_EmpLotac & "]"

        With oSQL
            If .CR_Traduz(xSQL, False) Then
                rsSET = mvarCn.Execute(.CR_SQLGerado, , 0)
            Else
                'Erro 1019 - Erro na tradução do select:
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: GetProximoNodo", 0)
                GoTo Fim
            End If
        End With

        If Not rsSET.EOF Then
            ' Prefixing "0" turns a null maximum into "0" and, for example, 7 into "07"; with
            ' Option Strict Off the comparison converts back to a number, so only a null or zero
            ' maximum yields 1, and 7 yields 8 below.
            If (0 & rsSET.Fields("n").Value) = 0 Then
                GetProximoNodo = 1
            Else
                GetProximoNodo = CShort(rsSET.Fields("n").Value + 1)
            End If
        Else
            GetProximoNodo = 1
        End If

Fim:
        rsSET = Nothing
        Exit Function

TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: GetProximoNodo", 0)

        Resume Fim

    End Function


    ''' <summary>
    ''' Looks for two rows that name each other as parent, excluding rows that are their own parent;
    ''' it shows error 719 with the first such code and returns True. It returns False when none is
    ''' found, when translation fails, or on an error. The join matches pairs only, not longer
    ''' loops.
    ''' </summary>
    Public Function ExisteReferenciaCircular() As Boolean

        Dim xSQL  As String
        Dim rsSET As ADODB.Recordset

        On Error GoTo TrataErro

        xSQL = "SELECT A.lotCodLotacao"
        ExisteReferenciaCircular = False

        xSQL = xSQL & " FROM LOTACAO A, LOTACAO B"

        xSQL = xSQL & " WHERE A.lotCodLotacao = B.lotNodoPai"

        xSQL = xSQL & " AND A.lotNodoPai = B.lotCodLotacao"

        xSQL = xSQL & " AND A.lotCodLotacao<>A.lotNodoPai"

        With oSQL
            If .CR_Traduz(xSQL, False) Then
                rsSET = mvarCn.Execute(.CR_SQLGerado, , 0)
            Else
                'Erro 1019 - Erro na tradução do select:
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: ExisteReferenciaCircular", 0)
                GoTo Fim
            End If
        End With

        If Not rsSET.EOF Then
            Call oErr.CR_ExibeErros(719, "", 16, "Lotacao: " & rsSET.Fields("lotCodLotacao").Value, 1)
            ExisteReferenciaCircular = True
        End If

Fim:

        rsSET = Nothing
        Exit Function


TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: ExisteReferenciaCircular", 0)

        Resume Fim

    End Function


    ''' <summary>
    ''' Rebuilds lotChaveAcesso for every lotação of P_EmpLotac: it first resets all keys to the
    ''' value written as $[0], then for each code in order builds the key from the code and its
    ''' ancestors and writes it. An overlong key or any failure stops with Retorno 2, leaving the
    ''' rows not yet reached at the reset value. Retorno becomes 0 only after the whole loop.
    ''' </summary>
    Public Sub MontaChaveAcesso()

        Dim xSQL    As String
        Dim rsSET   As ADODB.Recordset

        On Error GoTo TrataErro

        xSQL = "UPDATE LOTACAO SET lotChaveAcesso=$[0]"

        xSQL = xSQL & " WHERE lotCodEmpresa=$[" & P_EmpLotac & "]"

        With oSQL
            If .CR_Traduz(xSQL, False) Then
                mvarCn.Execute(.CR_SQLGerado, , -1)
            Else
                'Erro 1019 - Erro na tradução do select:
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: MontaChaveAcesso", 0)
                mvarRetorno = 2
                GoTo Fim
            End If
        End With

        xSQL = "SELECT lotCodLotacao"

        xSQL = xSQL & " FROM LOTACAO"

        xSQL = xSQL & " WHERE lotCodEmpresa=$[" & P_EmpLotac

        xSQL = xSQL & "] ORDER BY lotCodLotacao"

        With oSQL
            If .CR_Traduz(xSQL, False) Then
                rsSET = mvarCn.Execute(.CR_SQLGerado, , 0)
            Else
                'Erro 1019 - Erro na tradução do select:
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: MontaChaveAcesso", 0)
                mvarRetorno = 2
                GoTo Fim
            End If
        End With

        Do Until rsSET.EOF

            ' The lotação's own code is right-padded with zeros to 17 characters: "12" becomes
            ' "12" followed by 15 zeros, so every segment has the same width and keys sort level
            ' by level.
            mlotChaveAcesso = rsSET.Fields("lotCodLotacao").Value & VB6Methods.String6(17 - VB6Methods.Len6(rsSET.Fields("lotCodLotacao").Value), "0")

            ' sBuscaPai prepends the padded ancestor codes to mlotChaveAcesso and signals failure
            ' through Retorno 2, which is checked right after.
            sBuscaPai(rsSET.Fields("lotCodLotacao").Value)
            If mvarRetorno = 2 Then GoTo Fim

            ' 221 characters is 13 segments of 17. Because the root segment appears twice, a
            ' lotação at depth d (root = 1) has a key of 17 × (d + 1) characters, so chains deeper
            ' than 12 levels are rejected with error 721.
            If VB6Methods.Len6(mlotChaveAcesso) > 221 Then

                Call oErr.CR_ExibeErros(721, "", 16, "Método: MontaChaveAcesso", 1)

                mvarRetorno = 2

                GoTo Fim

            End If

            If mlotChaveAcesso <> "" Then

                xSQL = "UPDATE LOTACAO SET lotChaveAcesso=$[" & mlotChaveAcesso
                xSQL = xSQL & "] WHERE lotCodEmpresa=$[" & P_EmpLotac
                xSQL = xSQL & "] AND lotCodLotacao=$[" & rsSET.Fields("lotCodLotacao").Value & "]"

                With oSQL
                    If .CR_Traduz(xSQL, False) Then
                        mvarCn.Execute(.CR_SQLGerado, , -1)
                    Else
                        'Erro 1019 - Erro na tradução do select:
                        Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: MontaChaveAcesso", 0)
                        mvarRetorno = 2
                        GoTo Fim
                    End If
                End With

            End If

            rsSET.MoveNext()
            VB6Methods.DoEvents6()

        Loop

        mvarRetorno = 0

Fim:
        rsSET = Nothing
        Exit Sub

TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MontaChaveAcesso", 0)

        mvarRetorno = 2

        Resume Fim

    End Sub


    ''' <summary>
    ''' Recursive step of MontaChaveAcesso: it reads pCodLotacao's parent, prepends the parent's
    ''' code padded to 17 characters to mlotChaveAcesso, and recurses on the parent until it reaches
    ''' a row whose parent is itself. That root is still prepended once more, so for root "1" and
    ''' child "12" the child's key is the root segment twice followed by "12" padded to 17 (51
    ''' characters). When the row is missing, the key is left as is and the chain stops with Retorno
    ''' 0.
    ''' </summary>
    Private Sub sBuscaPai(ByVal pCodLotacao As String)


        Dim xSQL    As String
        Dim rsNodo  As ADODB.Recordset
        Dim xNodo   As String


        On Error GoTo TrataErro

        xSQL = "SELECT lotCodLotacao,lotNodoPai"

        xNodo = ""

        xSQL = xSQL & " FROM LOTACAO"

        xSQL = xSQL & " WHERE lotCodEmpresa=$[" & P_EmpLotac

        xSQL = xSQL & "] AND lotCodLotacao=$[" & pCodLotacao & "]"

        With oSQL
            If .CR_Traduz(xSQL, False) Then
                rsNodo = mvarCn.Execute(.CR_SQLGerado, , 0)
            Else
                'Erro 1019 - Erro na tradução do select:
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: BuscaPai", 0)
                mvarRetorno = 2
                GoTo Fim
            End If
        End With

        If Not rsNodo.EOF Then

            xNodo = rsNodo.Fields("lotNodoPai").Value & VB6Methods.String6(17 - VB6Methods.Len6(rsNodo.Fields("lotNodoPai").Value), "0")

            ' A row whose parent equals its own code is a root; stopping here ends the recursion.
            If rsNodo.Fields("lotNodoPai").Value <> rsNodo.Fields("lotCodLotacao").Value Then
                mlotChaveAcesso = xNodo & mlotChaveAcesso
                sBuscaPai(rsNodo.Fields("lotNodoPai").Value)
                ' Retorno 2 from a deeper call is passed up unchanged instead of being overwritten
                ' with 0 below.
                If mvarRetorno = 2 Then GoTo Fim
            Else
                mlotChaveAcesso = xNodo & mlotChaveAcesso
            End If

        End If

        mvarRetorno = 0

Fim:
        rsNodo = Nothing

        Exit Sub

TrataErro:

        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: BuscaPai", 0)

        mvarRetorno = 2

        Resume Fim

    End Sub


    ''' <summary>
    ''' pModo 1 inserts and requires that no row with CodEmpresa and CodLotacao exists yet
    ''' (otherwise error 15); any other pModo updates and requires the row to exist (otherwise error
    ''' 45). Both failures end with Retorno 2. The subdivision columns are not written here;
    ''' SalvaSubDv handles them.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)

        Dim xSQL     As String
        Dim bExiste  As Short

        On Error GoTo TrataErro

        xSQL = "SELECT * FROM LOTACAO"

        xSQL = xSQL & " WHERE "

        xSQL = xSQL & " lotCodEmpresa ='" & fTextoSQL(mlotCodEmpresa) & "'"

        xSQL = xSQL & " AND lotCodlotacao ='" & fTextoSQL(mlotCodlotacao) & "'"

        If mvarCn.Execute(xSQL, , 0).EOF Then

            If pModo = 1 Then

                ' bExiste = 1 selects the INSERT branch below and 0 the UPDATE branch, whatever
                ' the name suggests.
                bExiste = 1

            Else

                Call oErr.CR_ExibeErros(45, "", 16, "Método: Salva", 1)

                mvarRetorno = 2

                Exit Sub

            End If

        Else

            If pModo <> 1 Then

                bExiste = 0

            Else

                Call oErr.CR_ExibeErros(15, "", 16, "Método: Salva", 1)

                mvarRetorno = 2

                Exit Sub

            End If

        End If

        If bExiste = 1 Then

            xSQL = "INSERT INTO LOTACAO("

            xSQL = xSQL & " lotCodEmpresa,"

            xSQL = xSQL & " lotCodlotacao,"

            xSQL = xSQL & " lotDenominacao,"

            xSQL = xSQL & " lotHabilitado,"

            xSQL = xSQL & " lotTipoLotacao,"

            xSQL = xSQL & " lotNodoPai,"

            ' The column list and the VALUES list must stay in step: both add lotCodlotacaoMega
            ' only when bUsaMega is True.
            If Not bUsaMega Then

                xSQL = xSQL & " lotChaveAcesso, lotVincProjeto, lotCodLotacaoReduzido)"

            Else

                xSQL = xSQL & " lotChaveAcesso, lotVincProjeto, lotCodLotacaoReduzido,lotCodlotacaoMega)"

            End If

            xSQL = xSQL & " VALUES ("

            xSQL = xSQL & "'" & fTextoSQL(mlotCodEmpresa) & "',"

            xSQL = xSQL & "'" & oLib.CR_fCheckTexto(mlotCodlotacao) & "',"

            xSQL = xSQL & "'" & oLib.CR_fCheckTexto(mlotDenominacao) & "',"

            xSQL = xSQL & mlotHabilitado & ","

            xSQL = xSQL & mlotTipoLotacao & ","

            xSQL = xSQL & "'" & fTextoSQL(mlotNodoPai) & "',"

            xSQL = xSQL & "'" & fTextoSQL(mlotChaveAcesso) & "',"

            xSQL = xSQL & mlotVincProjeto & ","

            xSQL = xSQL & "'" & fTextoSQL(mlotCodLotacaoReduzido) & "'"

            If Not bUsaMega Then

                xSQL = xSQL & ")"

            Else

                xSQL = xSQL & ",'" & fTextoSQL(mlotCodlotacaoMega) & "')"

            End If

            mvarCn.Execute(xSQL, , -1)

            ' Runs only after an insert; errors inside it are absorbed there and do not change
            ' Retorno.
            Call sIncluiLotacaoWEB()

        Else

            xSQL = "UPDATE LOTACAO SET "

            xSQL = xSQL & "lotDenominacao ='" & oLib.CR_fCheckTexto(mlotDenominacao) & "',"

            xSQL = xSQL & "lotHabilitado = " & mlotHabilitado & ","

            xSQL = xSQL & "lotTipoLotacao=" & mlotTipoLotacao & ","

            xSQL = xSQL & "lotNodoPai='" & fTextoSQL(mlotNodoPai) & "',"

            xSQL = xSQL & "lotChaveAcesso='" & fTextoSQL(mlotChaveAcesso) & "',"

            xSQL = xSQL & "lotVincProjeto = " & mlotVincProjeto & ","

            xSQL = xSQL & "lotCodLotacaoReduzido='" & fTextoSQL(mlotCodLotacaoReduzido) & "'"

            'Campo Lotacao Mega
            If bUsaMega Then

                xSQL = xSQL & ",lotCodLotacaoMega='" & fTextoSQL(mlotCodlotacaoMega) & "'"

            End If

            xSQL = xSQL & " WHERE "

            xSQL = xSQL & " lotCodEmpresa ='" & fTextoSQL(mlotCodEmpresa) & "'"

            xSQL = xSQL & " AND lotCodlotacao ='" & fTextoSQL(mlotCodlotacao) & "'"

            mvarCn.Execute(xSQL, , -1)

        End If

        mvarRetorno = 0

Fim:

        Exit Sub

TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: Salva", 0)

        mvarRetorno = 2

        Resume Fim

    End Sub


    ''' <summary>
    ''' Ensures WEB_LOTACAO has a row for this lotação, using HSIS.BDConexao rather than BD. Company
    ''' "000" is copied to every company in EMPRESA whose empReserva is null or not '1'; any other
    ''' company gets a single row. Existing rows are left untouched, so repeating the call adds no
    ''' duplicates.
    ''' </summary>
    Private Sub sIncluiLotacaoWEB()

        Dim rsGeral   As ADODB.Recordset
        Dim rsLocal   As ADODB.Recordset
        Dim xSQL      As String

        ' Any error jumps straight to cleanup with no message, so a failure here is silent to the
        ' caller.
        On Error GoTo Fim

        If Me.mlotCodEmpresa = "000" Then
            xSQL = "SELECT empCodEmpresa FROM EMPRESA "
            xSQL = xSQL & " WHERE (empReserva Is Null Or empReserva <> '1')"
            rsGeral = HSIS.BDConexao.Execute(xSQL, , 0)
            Do Until rsGeral.EOF
                xSQL = "SELECT * FROM WEB_LOTACAO "
                xSQL = xSQL & " WHERE CodEmpresa='" & rsGeral.Fields("EmpCodEmpresa").Value & "'"
                xSQL = xSQL & " AND CodLotacao='" & fTextoSQL(Me.mlotCodlotacao) & "'"
                rsLocal = HSIS.BDConexao.Execute(xSQL, , 0)
                If rsLocal.EOF Then
                    ' The INSERT gives no column list, so the values must follow WEB_LOTACAO's
                    ' column order: company, code, parent, 0, name, 0.
                    xSQL = "INSERT INTO WEB_LOTACAO VALUES ("
                    xSQL = xSQL & "'" & rsGeral.Fields("EmpCodEmpresa").Value
                    xSQL = xSQL & "','" & fTextoSQL(Me.mlotCodlotacao)
                    xSQL = xSQL & "','" & fTextoSQL(Me.mlotNodoPai)
                    xSQL = xSQL & "',0,'" & fTextoSQL(Me.mlotDenominacao)
                    xSQL = xSQL & "',0)"
                    HSIS.BDConexao.Execute(xSQL, , -1)
                End If
                rsGeral.MoveNext()
                VB6Methods.DoEvents6()
            Loop
            rsGeral.Close()
        Else
            xSQL = "SELECT * FROM WEB_LOTACAO "
            xSQL = xSQL & " WHERE CodEmpresa='" & fTextoSQL(Me.mlotCodEmpresa) & "'"
            xSQL = xSQL & " AND CodLotacao='" & fTextoSQL(Me.mlotCodlotacao) & "'"
            rsGeral = HSIS.BDConexao.Execute(xSQL, , 0)
            If rsGeral.EOF Then
                xSQL = "INSERT INTO WEB_LOTACAO VALUES ("
                xSQL = xSQL & "'" & fTextoSQL(Me.mlotCodEmpresa)
                xSQL = xSQL & "','" & fTextoSQL(Me.mlotCodlotacao)
                xSQL = xSQL & "','" & fTextoSQL(Me.mlotNodoPai)
                xSQL = xSQL & "',0,'" & fTextoSQL(Me.mlotDenominacao)
                xSQL = xSQL & "',0)"
                HSIS.BDConexao.Execute(xSQL, , -1)
            End If
            rsGeral.Close()
        End If

Fim:
        rsGeral = Nothing
        rsLocal = Nothing
        Exit Sub

TrataErro:

        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: IncluiLotacaoWEB", 0)

        Resume Fim
        Resume

    End Sub


    ''' <summary>
    ''' Returns the next free segment number: MAX(eslLotacaoNroSeql) + 1, or 1 for an empty table,
    ''' and -1 on error.
    ''' </summary>
    Public Function ProximoSegmento() As Short

        Dim xSQL    As String
        Dim xRs     As ADODB.Recordset

        On Error GoTo TrataErro

        xSQL = "SELECT MAX(eslLotacaoNroSeql) as P FROM ESTRUTURA_LOTACAO"

        xRs = mvarCn.Execute(xSQL, , 0)
        If xRs.EOF Then
            ProximoSegmento = 1
        Else
            ' As in GetProximoNodo, prefixing "0" turns a null maximum into "0" (result 1) and,
            ' for example, 4 into "04" (result 5) through implicit conversion.
            ProximoSegmento = (0 & xRs.Fields("p").Value) + 1
        End If

Fim:
        xRs = Nothing
        Exit Function

TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: ProximoSegmento", 0)

        ProximoSegmento = -1

        Resume Fim

    End Function


    ''' <summary>
    ''' Same insert/update rule as Salva, keyed by LotacaoNroSeql: pModo 1 inserts only when the
    ''' segment is absent (else error 15), other modes update only when it exists (else error 45),
    ''' both failures giving Retorno 2. Contiguity of positions is not checked here;
    ''' EstruturaEstaCorreta does that.
    ''' </summary>
    Public Sub SalvaEstrutura(ByVal pModo As Short)

        Dim xSQL    As String = ""
        Dim bExiste As Short
        Dim rsGeral As ADODB.Recordset

        On Error GoTo TrataErro

        xSQL = "SELECT * FROM ESTRUTURA_LOTACAO"

        xSQL = xSQL & " WHERE "

        xSQL = xSQL & " eslLotacaoNroSeql = " & meslLotacaoNroSeql

        rsGeral = mvarCn.Execute(xSQL, , 0)

        If rsGeral.EOF Then
            If pModo = 1 Then
                bExiste = 1
            Else
                Call oErr.CR_ExibeErros(45, "", 16, "Salva", 1)
                mvarRetorno = 2
                GoTo Fim
            End If
        Else
            If pModo <> 1 Then
                bExiste = 0
            Else
                Call oErr.CR_ExibeErros(15, "", 16, "Salva", 1)
                mvarRetorno = 2
                GoTo Fim
            End If
        End If

        If bExiste = 1 Then

            xSQL = "INSERT INTO ESTRUTURA_LOTACAO("

            xSQL = xSQL & " eslLotacaoNroSeql,"

            xSQL = xSQL & " eslLotacaoPosInic,"

            xSQL = xSQL & " eslLotacaoQtdePos,"

            xSQL = xSQL & " eslLotacaoDenominacao,"

            xSQL = xSQL & "eslReserva)"

            xSQL = xSQL & " VALUES ("

            xSQL = xSQL & meslLotacaoNroSeql & ","

            xSQL = xSQL & meslLotacaoPosInic & ","

            xSQL = xSQL & meslLotacaoQtdePos & ","

            ' eslReserva is always inserted as NULL.
            xSQL = xSQL & "'" & oLib.CR_fCheckTexto(meslLotacaoDenominacao) & "',NULL)"

        Else

            xSQL = "UPDATE ESTRUTURA_LOTACAO SET "

            xSQL = xSQL & "eslLotacaoPosInic = " & meslLotacaoPosInic & ","

            xSQL = xSQL & "eslLotacaoQtdePos = " & meslLotacaoQtdePos & ","

            xSQL = xSQL & "eslLotacaoDenominacao ='" & oLib.CR_fCheckTexto(meslLotacaoDenominacao) & "'"

            xSQL = xSQL & " WHERE "

            xSQL = xSQL & " eslLotacaoNroSeql = " & meslLotacaoNroSeql

        End If

        mvarCn.Execute(xSQL, , -1)

        mvarRetorno = 0

Fim:
        ' The recordset is closed on every exit; when the SELECT itself failed, rsGeral is still
        ' Nothing and the Close is skipped.
        If Not rsGeral Is Nothing Then
            rsGeral.Close()
        End If
        rsGeral = Nothing

        Exit Sub

TrataErro:

        'Não tratado
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")

        mvarRetorno = 2

        Resume Fim

    End Sub

    ''' <summary>
    ''' Copies the current ESTRUTURA_LOTACAO row into the segment fields, turning nulls into 0 or ""
    ''' and trimming the denomination; Retorno becomes 1 with no open or remaining row, 0 after a
    ''' copy, and 2 on error.
    ''' </summary>
    Private Sub sMoveDadosEstrut()

        On Error GoTo TrataErro

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        If IsDBNull(mvarDset.Fields("eslLotacaoNroSeql").Value) Then
            meslLotacaoNroSeql = 0
        Else
            meslLotacaoNroSeql = mvarDset.Fields("eslLotacaoNroSeql").Value
        End If

        If IsDBNull(mvarDset.Fields("eslLotacaoPosInic").Value) Then
            meslLotacaoPosInic = 0
        Else
            meslLotacaoPosInic = mvarDset.Fields("eslLotacaoPosInic").Value
        End If

        If IsDBNull(mvarDset.Fields("eslLotacaoQtdePos").Value) Then
            meslLotacaoQtdePos = 0
        Else
            meslLotacaoQtdePos = mvarDset.Fields("eslLotacaoQtdePos").Value
        End If

        If IsDBNull(mvarDset.Fields("eslLotacaoDenominacao").Value) Then
            meslLotacaoDenominacao = ""
        Else
            meslLotacaoDenominacao = Trim(CStr(mvarDset.Fields("eslLotacaoDenominacao").Value))
        End If

        mvarRetorno = 0

        Exit Sub

TrataErro:

        'Não tratado
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")

        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Copies the current subordinate row with no null handling, so a null in any of the three
    ''' fields raises an error and ends with Retorno 2 after the fields before it were already
    ''' assigned.
    ''' </summary>
    Private Sub sMoveDadosSub()

        On Error GoTo TrataErro

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        mmteCodPessoa = mvarDset.Fields("mteCodPessoa").Value
        mmteNroMatrExterno = mvarDset.Fields("mteNroMatrExterno").Value
        mmteNomeExtenso = mvarDset.Fields("mteNomeExtenso").Value

        mvarRetorno = 0

        Exit Sub

TrataErro:

        'Não tratado
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDadosSub")

        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Copies code, name and parent of the current organogram row; prefixing "" turns a null into
    ''' an empty string instead of raising an error.
    ''' </summary>
    Private Sub sMoveDadosOrg()

        On Error GoTo TrataErro

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        mlotCodlotacao = "" & mvarDset.Fields("lotCodLotacao").Value
        mlotDenominacao = "" & mvarDset.Fields("lotDenominacao").Value
        mlotNodoPai = "" & mvarDset.Fields("lotNodoPai").Value
        mvarRetorno = 0

        Exit Sub

TrataErro:

        'Não tratado
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MoveDadosOrg", 0)

        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Copies the current LOTACAO row. Text columns are prefixed with "" and numeric ones with 0,
    ''' so nulls become "" or 0; lotHabilitado 1 becomes "01" and converts back to 1. The
    ''' subdivision columns are not read.
    ''' </summary>
    Private Sub sMoveDados()

        On Error GoTo TrataErro

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        mlotCodEmpresa = "" & mvarDset.Fields("lotCodEmpresa").Value
        mlotCodlotacao = "" & mvarDset.Fields("lotCodLotacao").Value
        mlotDenominacao = "" & mvarDset.Fields("lotDenominacao").Value
        mlotHabilitado = 0 & mvarDset.Fields("lotHabilitado").Value
        mlotTipoLotacao = 0 & mvarDset.Fields("lotTipoLotacao").Value
        mlotNodoPai = "" & mvarDset.Fields("lotNodoPai").Value
        mlotChaveAcesso = "" & mvarDset.Fields("lotChaveAcesso").Value

        mlotVincProjeto = 0 & mvarDset.Fields("lotVincProjeto").Value

        mlotCodLotacaoReduzido = "" & mvarDset.Fields("lotCodLotacaoReduzido").Value

        'Campo Lotacao Mega
        If bUsaMega Then
            mlotCodlotacaoMega = "" & mvarDset.Fields("lotCodLotacaoMega").Value
        Else
            mlotCodlotacaoMega = ""
        End If

        mvarRetorno = 0

        Exit Sub

TrataErro:

        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MoveDados", 0)

        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Deletes the row keyed by CodEmpresa and CodLotacao without checking that it exists, so
    ''' deleting an absent row still gives Retorno 0. WEB_LOTACAO rows added by sIncluiLotacaoWEB
    ''' are not touched.
    ''' </summary>
    Public Sub Exclui()

        Dim xSQL As String = ""

        On Error GoTo TrataErro

        xSQL = "DELETE FROM LOTACAO WHERE lotCodEmpresa = '" & fTextoSQL(mlotCodEmpresa) & "'"

        xSQL = xSQL & " AND lotCodLotacao = '" & fTextoSQL(mlotCodlotacao) & "'"

        mvarCn.Execute(xSQL, , -1)

        mvarRetorno = 0

        Exit Sub


TrataErro:

        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")

        mvarRetorno = 2

    End Sub

    Public Sub ExcluiEstrutura()

        Dim xSQL As String = ""

        On Error GoTo TrataErro

        xSQL = "DELETE FROM ESTRUTURA_LOTACAO" & " WHERE eslLotacaoNroSeql =" & meslLotacaoNroSeql

        mvarCn.Execute(xSQL, , -1)

        mvarRetorno = 0

        Exit Sub

TrataErro:

        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")

        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Advances the cursor opened by the last search and copies the new row with the loader that
    ''' pQual names: cr0Lotacao, cr1Subordinados, cr2Organograma, and any other value for the
    ''' structure table. pQual must match the search that opened mvarDset. With On Error Resume Next
    ''' a failure raises nothing, and Retorno keeps whatever value was last set.
    ''' </summary>
    Public Sub LeProximo(ByVal pQual As crEnumLotSelectSet)

        On Error Resume Next

        If mvarDset Is Nothing Then

            mvarRetorno = 1

        Else

            mvarDset.MoveNext()

            ' Past the last row Retorno becomes 1, which ends a caller's loop that reads while
            ' Retorno is 0; the fields keep the last row's values.
            If mvarDset.EOF Then

                mvarRetorno = 1

            Else

                If pQual = crEnumLotSelectSet.cr0Lotacao Then

                    Call sMoveDados()

                ElseIf pQual = crEnumLotSelectSet.cr1Subordinados Then

                    Call sMoveDadosSub()

                ElseIf pQual = crEnumLotSelectSet.cr2Organograma Then

                    Call sMoveDadosOrg()

                Else

                    Call sMoveDadosEstrut()

                End If

            End If

        End If

    End Sub

    ' Duplica os apóstrofos de um texto colocado entre aspas simples no SQL
    Private Function fTextoSQL(ByVal pTexto As String) As String
        ' For example, D'Avila becomes D''Avila, so the apostrophe stays inside the quoted
        ' literal.
        fTextoSQL = Replace(pTexto, "'", "''")
    End Function

    Private Sub Class_Initialize_VB6()
    End Sub

    ''' <summary>
    ''' String fields start as "" so the SQL builders and readers never concatenate an unset string.
    ''' bUsaMega is decided once here, so a Mega column added while the instance lives is not seen.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarCn = Nothing
        mvarDset = Nothing
        mlotCodEmpresa = ""
        mlotCodlotacao = ""
        mlotDenominacao = ""
        mlotDenomSubDv1 = ""
        mlotDenomSubDv2 = ""
        mlotDenomSubDv3 = ""
        mlotDenomSubDv4 = ""
        mlotDenomSubDv5 = ""
        mlotDenomSubDv6 = ""
        mlotDenomSubDv7 = ""
        mlotDenomSubDv8 = ""
        mlotDenomSubDv9 = ""
        mlotDenomSubDv10 = ""
        mlotNodoPai = ""
        mlotChaveAcesso = ""
        mmteNomeExtenso = ""
        meslLotacaoDenominacao = ""
        mDescrGeral = ""
        mlotCodlotacaoMega = ""
        ' The column check runs each time an instance is built, before any connection is assigned
        ' through BD.
        bUsaMega = oModObj.CR_f77ExisteColunaTabela("Lotacao", "lotCodLotacaoMega")
        Class_Initialize_VB6()
    End Sub

    Private Sub Class_Terminate_VB6()
        On Error Resume Next
        mvarDset = Nothing
    End Sub

    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Releases only the recordset reference; the connection set through BD stays open, and the
    ''' disposing flag is ignored.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub

End Class
