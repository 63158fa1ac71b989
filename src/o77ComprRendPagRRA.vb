''' <summary>
''' Maps one row of COMPR_REND_PAGOS_RRA onto properties and moves it to and from the database over
''' an ADODB connection that the caller supplies. A caller assigns BDConexao and BDClasse and fills
''' the key properties. To read, it calls MontaSet and then LeProximo, walking matching rows into
''' the properties. To write, it calls BuscaChave and then Salva, which inserts or updates the row
''' with that five-column key. Select and save statements use $[..], % and # value markers and go
''' through oSQL.CR_Traduz before running, while the delete methods build quoted literals directly.
''' MontaSet, LeProximo, Salva and the delete methods report through Retorno: 0 for success, 1 for
''' no row, 2 for failure.
''' </summary>
Friend Class o77ComprRendPagRRA
    Implements System.IDisposable

    Const ctObj As String = "o77ComprRendPagRRA"

    ''' <summary>
    ''' Result of the last completed BuscaChave: True when a row with all five key values was found.
    ''' Salva reads it to choose between insert and update.
    ''' </summary>
    Private mChaveExiste As Boolean = False
    ''' <summary>
    ''' True only after BuscaChave has run its query to the end. Salva refuses to run while it is
    ''' False, so BuscaChave must come first.
    ''' </summary>
    Private mBuscaChave As Boolean = False

    Private mCnx As ADODB.Connection = Nothing
    ''' <summary>
    ''' Recordset opened by MontaSet and advanced by LeProximo, and the source that sMoveDados
    ''' copies into the fields. It stays open until the next MontaSet or disposal.
    ''' </summary>
    Private mDset As ADODB.Recordset = Nothing
    ''' <summary>
    ''' Status of the last operation: 0 for success, 1 when there is no row or no more rows, 2 for
    ''' an error. BuscaChave never sets it.
    ''' </summary>
    Private mRetorno As Short

    ''' <summary>
    ''' When True, MontaSet filters by company only and returns every branch, retention code and
    ''' CPF. When False it also filters on those three values.
    ''' </summary>
    Private mTotalSet As Boolean
    Private mOrdemSet As Short

    ''' <summary>
    ''' -1 means not yet set. MontaSet and BuscaChave both refuse to run until BDClasse stores
    ''' another value, but no other method checks it.
    ''' </summary>
    Private mTipoBanco As Short = -1

    ''' <summary>
    ''' mcprCodEmpresa, mcprNroFilial, mcprCodRetencao, mcprCPF and mcprNrRRA together identify one
    ''' row. That is the key used by BuscaChave, by Salva's update and by Exclui with pModo 1.
    ''' </summary>
    Private mcprCodEmpresa As String = ""
    Private mcprNroFilial As Short
    Private mcprCodRetencao As String = ""
    Private mcprCPF As String = ""
    Private mcprCodPessoa As Integer
    Private mcprNomeBenef As String = ""
    Private mcprNrRRA As Short
    Private mcprDeclPagador As Short
    Private mcprNroProcesso As String = ""
    Private mcprIdTpAdv As Short
    Private mcprInscrAdv As String = ""
    Private mcprNomeAdv As String = ""
    Private mcprNatureza As String = ""
    Private mcprObservacao As String = ""
    ''' <summary>
    ''' The Double amounts from here down are written with the # marker on save and read back
    ''' through CR_fFormataValor.
    ''' </summary>
    Private mcprRTRT As Double
    Private mcprRTPO As Double
    Private mcprRTPA As Double
    Private mcprRTIRF As Double
    Private mcprRIMOG As Double
    Private mcprRIP65 As Double
    Private mcprDAJUD As Double
    Private mcprQTMESES As Double
    Private mcprNroFilialCentral As Short

    Public Property RIP65() As Double
        Get
            RIP65 = mcprRIP65
        End Get
        Set(ByVal Value As Double)
            mcprRIP65 = Value
        End Set
    End Property


    Public Property Natureza() As String
        Get
            Natureza = mcprNatureza
        End Get
        Set(ByVal Value As String)
            mcprNatureza = Value
        End Set
    End Property

    Public Property Observacao() As String
        Get
            Observacao = mcprObservacao
        End Get
        Set(ByVal Value As String)
            mcprObservacao = Value
        End Set
    End Property

    Public Property CodEmpresa() As String
        Get
            CodEmpresa = mcprCodEmpresa
        End Get
        Set(ByVal Value As String)
            mcprCodEmpresa = Value
        End Set
    End Property


    Public Property NroFilial() As Short
        Get
            NroFilial = mcprNroFilial
        End Get
        Set(ByVal Value As Short)
            mcprNroFilial = Value
        End Set
    End Property


    Public Property CodRetencao() As String
        Get
            CodRetencao = mcprCodRetencao
        End Get
        Set(ByVal Value As String)
            mcprCodRetencao = Value
        End Set
    End Property


    Public Property CPF() As String
        Get
            CPF = mcprCPF
        End Get
        Set(ByVal Value As String)
            mcprCPF = Value
        End Set
    End Property

    Public Property CodPessoa() As Integer
        Get
            CodPessoa = mcprCodPessoa
        End Get
        Set(ByVal Value As Integer)
            mcprCodPessoa = Value
        End Set
    End Property


    Public Property NomeBenef() As String
        Get
            NomeBenef = mcprNomeBenef
        End Get
        Set(ByVal Value As String)
            mcprNomeBenef = Value
        End Set
    End Property


    Public Property NrRRA() As Short
        Get
            NrRRA = mcprNrRRA
        End Get
        Set(ByVal Value As Short)
            mcprNrRRA = Value
        End Set
    End Property

    Public Property DeclPagador() As Short
        Get
            DeclPagador = mcprDeclPagador
        End Get
        Set(ByVal Value As Short)
            mcprDeclPagador = Value
        End Set
    End Property

    Public Property NroProcesso() As String
        Get
            NroProcesso = mcprNroProcesso
        End Get
        Set(ByVal Value As String)
            mcprNroProcesso = Value
        End Set
    End Property


    Public Property IdTpAdv() As Short
        Get
            IdTpAdv = mcprIdTpAdv
        End Get
        Set(ByVal Value As Short)
            mcprIdTpAdv = Value
        End Set
    End Property

    Public Property InscrAdv() As String
        Get
            InscrAdv = mcprInscrAdv
        End Get
        Set(ByVal Value As String)
            mcprInscrAdv = Value
        End Set
    End Property

    Public Property NomeAdv() As String
        Get
            NomeAdv = mcprNomeAdv
        End Get
        Set(ByVal Value As String)
            mcprNomeAdv = Value
        End Set
    End Property

    Public Property RTRT() As Double
        Get
            RTRT = mcprRTRT
        End Get
        Set(ByVal Value As Double)
            mcprRTRT = Value
        End Set
    End Property


    Public Property RTPO() As Double
        Get
            RTPO = mcprRTPO
        End Get
        Set(ByVal Value As Double)
            mcprRTPO = Value
        End Set
    End Property


    Public Property RTPA() As Double
        Get
            RTPA = mcprRTPA
        End Get
        Set(ByVal Value As Double)
            mcprRTPA = Value
        End Set
    End Property

    Public Property RTIRF() As Double
        Get
            RTIRF = mcprRTIRF
        End Get
        Set(ByVal Value As Double)
            mcprRTIRF = Value
        End Set
    End Property

    Public Property RIMOG() As Double
        Get
            RIMOG = mcprRIMOG
        End Get
        Set(ByVal Value As Double)
            mcprRIMOG = Value
        End Set
    End Property

    Public Property DAJUD() As Double
        Get
            DAJUD = mcprDAJUD
        End Get
        Set(ByVal Value As Double)
            mcprDAJUD = Value
        End Set
    End Property

    Public Property QTMESES() As Double
        Get
            QTMESES = mcprQTMESES
        End Get
        Set(ByVal Value As Double)
            mcprQTMESES = Value
        End Set
    End Property

    Public Property NroFilialCentral() As Short
        Get
            NroFilialCentral = mcprNroFilialCentral
        End Get
        Set(ByVal Value As Short)
            mcprNroFilialCentral = Value
        End Set
    End Property


    Public Property BDConexao() As ADODB.Connection
        Get
            BDConexao = mCnx
        End Get
        Set(ByVal Value As ADODB.Connection)
            mCnx = New ADODB.Connection
            mCnx = Value
            ' Assigning a connection also turns on total mode. A caller that wants the filtered
            ' MontaSet must set TotalSet to False after BDConexao, not before, or the setting is
            ' overwritten.
            mTotalSet = True
        End Set
    End Property

    ''' <summary>
    ''' Read this after each call to tell success (0), no row (1) and failure (2) apart, since the
    ''' methods themselves return nothing.
    ''' </summary>
    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mRetorno
        End Get
    End Property


    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            mTotalSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Any value other than -1 unlocks MontaSet and BuscaChave. The value itself is not passed to
    ''' CR_Traduz here.
    ''' </summary>
    Public WriteOnly Property BDClasse() As Short
        Set(ByVal Value As Short)
            mTipoBanco = Value
        End Set
    End Property

    Public WriteOnly Property OrdemSet() As Short
        Set(ByVal Value As Short)
            mOrdemSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Opens mDset over the table and copies its first row into the properties, so a read loop is
    ''' MontaSet followed by LeProximo until Retorno becomes 1.
    ''' </summary>
    Public Sub MontaSet()
        On Error GoTo Trata_Erro
        Dim xSQL As String = ""

        If mCnx Is Nothing Then
            Call oErr.CR_ExibeErros(1002, "", e_Verbete.cr77sys, "Método: MontaSet", e_Severidade.cr77SeveridadeAvisoSistema)
            mRetorno = 2
            Exit Sub
        End If


        If mTipoBanco = -1 Then
            Call oErr.CR_ExibeErros(1020, "", e_Verbete.cr77sys, "Método: MontaSet", e_Severidade.cr77SeveridadeAvisoSistema)
            mRetorno = 2
            Exit Sub
        End If

        ' Closes any recordset left by an earlier MontaSet before replacing it, so repeated calls
        ' don't keep earlier cursors open.
        If Not mDset Is Nothing Then
            If (mDset.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then mDset.Close()
        End If
        mDset = Nothing
        mDset = New ADODB.Recordset
        xSQL = "SELECT * FROM COMPR_REND_PAGOS_RRA"

        xSQL = xSQL & " WHERE "
        ' The company filter always applies. In filtered mode the next three conditions narrow the
        ' result to one branch, retention code and CPF, which can still hold several RRA numbers,
        ' returned in ascending order.
        xSQL = xSQL & " cprCodEmpresa =$[" & mcprCodEmpresa & "]"

        If Not mTotalSet Then

            xSQL = xSQL & " AND cprNroFilial = %" & CStr(mcprNroFilial)
            xSQL = xSQL & " AND cprCodRetencao =$[" & mcprCodRetencao & "]"
            xSQL = xSQL & " AND cprCPF =$[" & mcprCPF & "]"
            xSQL = xSQL & " ORDER BY cprCPF, cprNrRRA  ASC"
        Else
            xSQL = xSQL & " ORDER BY cprNroFilial, cprCodRetencao, cprCPF, cprNrRRA   ASC"
        End If


        With oSQL
            ' Only when CR_Traduz returns True is its CR_SQLGerado text executed. Otherwise its
            ' message and the generated text are shown, and Retorno becomes 2 with no query run.
            If .CR_Traduz(xSQL, False) Then
                mDset = mCnx.Execute(.CR_SQLGerado, , 0)
            Else
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, e_Verbete.cr77sys, "Método: MontaSet", e_Severidade.cr77SeveridadeErroFatal)
                mRetorno = 2
                Exit Sub
            End If
        End With

        ' With no matching row, Retorno is 1 and the properties keep their current values,
        ' including the filter values just used.
        If mDset.EOF Then
            mRetorno = 1
            Exit Sub
        End If

        ' Loading the first row overwrites the key properties with that row's values. In total
        ' mode with company "01", for example, NroFilial, CodRetencao and CPF afterwards hold the
        ' row with the lowest branch number, not whatever the caller set.
        Call sMoveDados()
        Exit Sub

Trata_Erro:

        ' Any runtime error, including a failed Execute, is shown as fatal and Retorno becomes 2.
        ' mDset is left in whatever state it reached.
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, e_Verbete.cr77sys, "Método: MontaSet", e_Severidade.cr77SeveridadeErroFatal)
        mRetorno = 2

    End Sub

    ''' <summary>
    ''' Checks whether a row exists with all five key values and records the answer in mChaveExiste
    ''' and the return value. It uses its own recordset, so the position of mDset and any MontaSet
    ''' loop are not disturbed.
    ''' </summary>
    Public Function BuscaChave() As Boolean
        On Error GoTo Trata_Erro

        Dim xr As ADODB.Recordset
        Dim xSQL As String = ""

        ' Clearing both flags first means every early exit (no connection, no database type,
        ' translation failure or runtime error) leaves Salva blocked.
        mBuscaChave = False
        BuscaChave = False

        If mCnx Is Nothing Then
            Call oErr.CR_ExibeErros(1002, "", e_Verbete.cr77sys, "Método: BuscaChave", e_Severidade.cr77SeveridadeAvisoSistema)
            Exit Function
        End If


        If mTipoBanco = -1 Then
            Call oErr.CR_ExibeErros(1020, "", e_Verbete.cr77sys, "Método: BuscaChave", e_Severidade.cr77SeveridadeAvisoSistema)
            Exit Function
        End If


        xSQL = "SELECT * FROM COMPR_REND_PAGOS_RRA"
        xSQL = xSQL & " WHERE "
        xSQL = xSQL & " cprCodEmpresa =$[" & mcprCodEmpresa & "]"
        xSQL = xSQL & " AND cprNroFilial = %" & CStr(mcprNroFilial)
        xSQL = xSQL & " AND cprCodRetencao =$[" & mcprCodRetencao & "]"
        xSQL = xSQL & " AND cprCPF =$[" & mcprCPF & "]"
        ' All five key columns are compared, so a row that differs only in NrRRA, for example 2
        ' instead of 1, counts as not found and Salva will want to insert.
        xSQL = xSQL & " AND cprNrRRA = %" & CStr(mcprNrRRA)

        With oSQL
            If .CR_Traduz(xSQL, False) Then
                xr = mCnx.Execute(.CR_SQLGerado, , 0)
            Else
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, e_Verbete.cr77sys, "Método: BuscaChave", e_Severidade.cr77SeveridadeErroFatal)
                GoTo Sai_Funcao
            End If
        End With

        ' Any row at all means the key exists. The row's contents are not loaded into the
        ' properties.
        If xr.EOF Then
            mChaveExiste = False
            BuscaChave = False
        Else
            mChaveExiste = True
            BuscaChave = True
        End If

        ' Set only when the lookup really ran, which is the condition Salva checks.
        mBuscaChave = True

Sai_Funcao:
        ' Cleanup runs on every path after the query, including the error path through Resume.
        ' Errors are ignored here, so a failed Close cannot re-enter the handler.
        On Error Resume Next
        If Not xr Is Nothing Then
            If (xr.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then xr.Close()
        End If
        xr = Nothing
        Exit Function

Trata_Erro:

        Call oErr.CR_ExibeErros(Err.Number, Err.Description, e_Verbete.cr77sys, "Método: BuscaChave", e_Severidade.cr77SeveridadeErroFatal)
        mBuscaChave = False
        BuscaChave = False
        Resume Sai_Funcao

    End Function

    ''' <summary>
    ''' Writes the current property values. pModo 1 asks for an insert, and any other value asks for
    ''' an update of the row with the current key. The request must match the last BuscaChave
    ''' result.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)
        On Error GoTo Trata_Erro
        Dim xSQL As String = ""
        Dim xModo As Short

        ' Refuses with message 1024 and Retorno 2 unless BuscaChave completed since the object was
        ' created.
        If Not mBuscaChave Then
            Call oErr.CR_ExibeErros(1024, "", e_Verbete.cr77sys, "Método: Salva", e_Severidade.cr77SeveridadeAvisoSistema)
            mRetorno = 2
            Exit Sub
        End If

        ' Missing key with pModo 1 inserts, and existing key with any other pModo updates. A
        ' missing key with pModo 0 gives message 45, and an existing key with pModo 1 gives
        ' message 15. Both mismatches set Retorno 2 and write nothing.
        If Not mChaveExiste Then
            If pModo = 1 Then
                xModo = 1
            Else
                Call oErr.CR_ExibeErros(45, "", e_Verbete.cr77sys, "Método: Salva", e_Severidade.cr77SeveridadeErroTratado)
                mRetorno = 2
                Exit Sub
            End If
        Else
            If pModo <> 1 Then
                xModo = 0
            Else
                Call oErr.CR_ExibeErros(15, "", e_Verbete.cr77sys, "Método: Salva", e_Severidade.cr77SeveridadeErroTratado)
                mRetorno = 2
                Exit Sub
            End If
        End If

' Retry point for the error handler. The statement is rebuilt from the current field values each
' time control passes here.
Recomeca:

        If xModo = 1 Then
            ' The insert writes all 23 columns. The column list below and the value list that
            ' follows must stay in the same order and have the same count.
            xSQL = "INSERT INTO COMPR_REND_PAGOS_RRA("

            xSQL = xSQL & "cprCodEmpresa,"
            xSQL = xSQL & "cprNroFilial,"
            xSQL = xSQL & "cprCodRetencao,"
            xSQL = xSQL & "cprCPF,"
            xSQL = xSQL & "cprCodPessoa,"
            xSQL = xSQL & "cprNomeBenef,"
            xSQL = xSQL & "cprNrRRA,"
            xSQL = xSQL & "cprDeclPagador,"
            xSQL = xSQL & "cprNroProcesso,"
            xSQL = xSQL & "cprIdTpAdv,"
            xSQL = xSQL & "cprInscrAdv,"
            xSQL = xSQL & "cprNomeAdv,"
            xSQL = xSQL & "cprNatureza,"
            xSQL = xSQL & "cprObservacao,"
            xSQL = xSQL & "cprRTRT,"
            xSQL = xSQL & "cprRTPO,"
            xSQL = xSQL & "cprRTPA,"
            xSQL = xSQL & "cprRTIRF,"
            xSQL = xSQL & "cprRIMOG,"
            xSQL = xSQL & "cprRIP65,"
            xSQL = xSQL & "cprDAJUD,"
            xSQL = xSQL & "cprQTMESES,"
            xSQL = xSQL & "cprNroFilialCentral)"

            xSQL = xSQL & " VALUES ("

            xSQL = xSQL & "$[" & mcprCodEmpresa & "],"
            xSQL = xSQL & "%" & CStr(mcprNroFilial) & ","
            xSQL = xSQL & "$[" & mcprCodRetencao & "],"
            xSQL = xSQL & "$[" & mcprCPF & "],"
            xSQL = xSQL & "%" & CStr(mcprCodPessoa) & ","
            xSQL = xSQL & "$[" & mcprNomeBenef & "],"
            xSQL = xSQL & "%" & CStr(mcprNrRRA) & ","
            xSQL = xSQL & "%" & CStr(mcprDeclPagador) & ","
            xSQL = xSQL & "$[" & mcprNroProcesso & "],"
            xSQL = xSQL & "%" & CStr(mcprIdTpAdv) & ","
            xSQL = xSQL & "$[" & mcprInscrAdv & "],"
            xSQL = xSQL & "$[" & mcprNomeAdv & "],"
            xSQL = xSQL & "$[" & mcprNatureza & "],"
            xSQL = xSQL & "$[" & mcprObservacao & "],"
            xSQL = xSQL & "#" & CStr(mcprRTRT) & ","
            xSQL = xSQL & "#" & CStr(mcprRTPO) & ","
            xSQL = xSQL & "#" & CStr(mcprRTPA) & ","
            xSQL = xSQL & "#" & CStr(mcprRTIRF) & ","
            xSQL = xSQL & "#" & CStr(mcprRIMOG) & ","
            xSQL = xSQL & "#" & CStr(mcprRIP65) & ","
            xSQL = xSQL & "#" & CStr(mcprDAJUD) & ","
            xSQL = xSQL & "#" & CStr(mcprQTMESES) & ","
            xSQL = xSQL & "%" & CStr(mcprNroFilialCentral) & ")"


        Else
            ' The update rewrites every non-key column and finds the row by the five key values.
            ' Key columns are never changed here, so an update cannot move a row to another key.
            xSQL = "UPDATE COMPR_REND_PAGOS_RRA SET "

            xSQL = xSQL & "cprCodPessoa = %" & CStr(mcprCodPessoa) & ","
            xSQL = xSQL & "cprNomeBenef =$[" & mcprNomeBenef & "],"
            xSQL = xSQL & "cprDeclPagador = %" & CStr(mcprDeclPagador) & ","
            xSQL = xSQL & "cprNroProcesso =$[" & mcprNroProcesso & "],"
            xSQL = xSQL & "cprIdTpAdv = %" & CStr(mcprIdTpAdv) & ","
            xSQL = xSQL & "cprInscrAdv =$[" & mcprInscrAdv & "],"
            xSQL = xSQL & "cprNomeAdv =$[" & mcprNomeAdv & "],"
            xSQL = xSQL & "cprNatureza =$[" & mcprNatureza & "],"
            xSQL = xSQL & "cprObservacao =$[" & mcprObservacao & "],"
            xSQL = xSQL & "cprRTRT = #" & CStr(mcprRTRT) & ","
            xSQL = xSQL & "cprRTPO = #" & CStr(mcprRTPO) & ","
            xSQL = xSQL & "cprRTPA = #" & CStr(mcprRTPA) & ","
            xSQL = xSQL & "cprRTIRF = #" & CStr(mcprRTIRF) & ","
            xSQL = xSQL & "cprRIMOG = #" & CStr(mcprRIMOG) & ","
            xSQL = xSQL & "cprRIP65 = #" & CStr(mcprRIP65) & ","
            xSQL = xSQL & "cprDAJUD = #" & CStr(mcprDAJUD) & ","
            xSQL = xSQL & "cprQTMESES = #" & CStr(mcprQTMESES) & ","
            xSQL = xSQL & "cprNroFilialCentral = %" & CStr(mcprNroFilialCentral)
            xSQL = xSQL & " WHERE "
            xSQL = xSQL & " cprCodEmpresa =$[" & mcprCodEmpresa & "]"
            xSQL = xSQL & " AND cprNroFilial = %" & CStr(mcprNroFilial)
            xSQL = xSQL & " AND cprCodRetencao =$[" & mcprCodRetencao & "]"
            xSQL = xSQL & " AND cprCPF =$[" & mcprCPF & "]"
            xSQL = xSQL & " AND cprNrRRA = %" & CStr(mcprNrRRA)

        End If

        With oSQL
            If .CR_Traduz(xSQL, False) Then
                ' The affected-row count is not checked, so an update whose key matches no row
                ' still ends with Retorno 0.
                mCnx.Execute(.CR_SQLGerado, , -1)
            Else
                Call oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, e_Verbete.cr77sys, "Método: Salva", e_Severidade.cr77SeveridadeErroFatal)
                mRetorno = 2
                Exit Sub
            End If
        End With

        ' The lookup flags are left as they are, so a later Salva relies on the last BuscaChave
        ' result unless BuscaChave runs again.
        mRetorno = 0

Sai_Funcao:

        Exit Sub

Trata_Erro:
        ' When CR_ExibeErros returns 4, control goes back to Recomeca to rebuild and re-execute
        ' the statement. Any other answer ends with Retorno 2.
        If oErr.CR_ExibeErros(Err.Number, Err.Description, e_Verbete.cr77sys, "Método: Salva", e_Severidade.cr77SeveridadeErroFatal) = 4 Then
            Resume Recomeca
        End If

        mRetorno = 2
        Resume Sai_Funcao

    End Sub

    ''' <summary>
    ''' Copies the current row of mDset into the fields. Null columns become "" for text, 0 for
    ''' integers and 0.0 for amounts, so after a load a Null cannot be told apart from a stored zero
    ''' or empty string.
    ''' </summary>
    Private Sub sMoveDados()
        On Error GoTo Trata_Erro

        ' Returns 1 without touching any field when there is no recordset or it is past the last
        ' row.
        If mDset Is Nothing Then
            mRetorno = 1
            Exit Sub
        End If

        If mDset.EOF Then
            mRetorno = 1
            Exit Sub
        End If


        '********************************************************************
        'Leitura de dados
        If IsDBNull(mDset.Fields("cprCodEmpresa").Value) Then
            mcprCodEmpresa = ""
        Else
            mcprCodEmpresa = mDset.Fields("cprCodEmpresa").Value
        End If

        If IsDBNull(mDset.Fields("cprNroFilial").Value) Then
            mcprNroFilial = 0
        Else
            ' Non-null values are converted implicitly to the field's type. A stored value outside
            ' the Short range, such as 40000, raises an error that the handler at the end turns
            ' into Retorno 2.
            mcprNroFilial = mDset.Fields("cprNroFilial").Value
        End If

        If IsDBNull(mDset.Fields("cprCodRetencao").Value) Then
            mcprCodRetencao = ""
        Else
            mcprCodRetencao = mDset.Fields("cprCodRetencao").Value
        End If

        If IsDBNull(mDset.Fields("cprCPF").Value) Then
            mcprCPF = ""
        Else
            mcprCPF = mDset.Fields("cprCPF").Value
        End If

        If IsDBNull(mDset.Fields("cprCodPessoa").Value) Then
            mcprCodPessoa = 0
        Else
            mcprCodPessoa = mDset.Fields("cprCodPessoa").Value
        End If

        If IsDBNull(mDset.Fields("cprNomeBenef").Value) Then
            mcprNomeBenef = ""
        Else
            mcprNomeBenef = mDset.Fields("cprNomeBenef").Value
        End If

        If IsDBNull(mDset.Fields("cprNrRRA").Value) Then
            mcprNrRRA = 0
        Else
            mcprNrRRA = mDset.Fields("cprNrRRA").Value
        End If

        If IsDBNull(mDset.Fields("cprDeclPagador").Value) Then
            mcprDeclPagador = 0
        Else
            mcprDeclPagador = mDset.Fields("cprDeclPagador").Value
        End If

        If IsDBNull(mDset.Fields("cprNroProcesso").Value) Then
            mcprNroProcesso = ""
        Else
            mcprNroProcesso = mDset.Fields("cprNroProcesso").Value
        End If

        If IsDBNull(mDset.Fields("cprIdTpAdv").Value) Then
            mcprIdTpAdv = 0
        Else
            mcprIdTpAdv = mDset.Fields("cprIdTpAdv").Value
        End If

        If IsDBNull(mDset.Fields("cprInscrAdv").Value) Then
            mcprInscrAdv = ""
        Else
            mcprInscrAdv = mDset.Fields("cprInscrAdv").Value
        End If

        If IsDBNull(mDset.Fields("cprNomeAdv").Value) Then
            mcprNomeAdv = ""
        Else
            mcprNomeAdv = mDset.Fields("cprNomeAdv").Value
        End If

        If IsDBNull(mDset.Fields("cprNatureza").Value) Then
            mcprNatureza = ""
        Else
            mcprNatureza = mDset.Fields("cprNatureza").Value
        End If

        If IsDBNull(mDset.Fields("cprObservacao").Value) Then
            mcprObservacao = ""
        Else
            mcprObservacao = mDset.Fields("cprObservacao").Value
        End If

        If IsDBNull(mDset.Fields("cprRTRT").Value) Then
            mcprRTRT = 0.0#
        Else
            ' Amounts pass through CR_fFormataValor before they are stored, unlike the text and
            ' integer columns, which are assigned as read.
            mcprRTRT = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("cprRTRT").Value)
        End If

        If IsDBNull(mDset.Fields("cprRTPO").Value) Then
            mcprRTPO = 0.0#
        Else
            mcprRTPO = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("cprRTPO").Value)
        End If

        If IsDBNull(mDset.Fields("cprRTPA").Value) Then
            mcprRTPA = 0.0#
        Else
            mcprRTPA = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("cprRTPA").Value)
        End If

        If IsDBNull(mDset.Fields("cprRTIRF").Value) Then
            mcprRTIRF = 0.0#
        Else
            mcprRTIRF = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("cprRTIRF").Value)
        End If

        If IsDBNull(mDset.Fields("cprRIMOG").Value) Then
            mcprRIMOG = 0.0#
        Else
            mcprRIMOG = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("cprRIMOG").Value)
        End If

        If IsDBNull(mDset.Fields("cprRIP65").Value) Then
            mcprRIP65 = 0.0#
        Else
            mcprRIP65 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("cprRIP65").Value)
        End If

        If IsDBNull(mDset.Fields("cprDAJUD").Value) Then
            mcprDAJUD = 0.0#
        Else
            mcprDAJUD = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("cprDAJUD").Value)
        End If

        If IsDBNull(mDset.Fields("cprQTMESES").Value) Then
            mcprQTMESES = 0.0#
        Else
            mcprQTMESES = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("cprQTMESES").Value)
        End If

        If IsDBNull(mDset.Fields("cprNroFilialCentral").Value) Then
            mcprNroFilialCentral = 0
        Else
            ' Retorno 0 is set only after all 23 columns have loaded.
            mcprNroFilialCentral = mDset.Fields("cprNroFilialCentral").Value
        End If
        '********************************************************************
        mRetorno = 0
        Exit Sub

Trata_Erro:
        ' An error partway through leaves earlier fields holding the new row and later fields
        ' holding the previous values, with Retorno 2.
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, e_Verbete.cr77sys, "Método: MoveDados", e_Severidade.cr77SeveridadeErroFatal)
        mRetorno = 2
    End Sub

    ''' <summary>
    ''' Deletes by company with pModo other than 1, or one row by the full key with pModo 1. The SQL
    ''' is built without CR_Traduz.
    ''' </summary>
    Public Sub Exclui(ByVal pModo As Short)
        Dim xSQL As String = ""

        On Error GoTo Trata_Erro


        xSQL = "DELETE FROM COMPR_REND_PAGOS_RRA"

        xSQL = xSQL & " WHERE "
        ' Apostrophes are doubled inside the quoted literal, so a company code O'B is sent as
        ' 'O''B'.
        xSQL = xSQL & " cprCodEmpresa ='" & Replace(mcprCodEmpresa, "'", "''") & "'"

        ' Only pModo 1 adds the other four key columns. Any other value, 0 included, deletes every
        ' row of the company.
        If pModo = 1 Then
            xSQL = xSQL & " AND cprNroFilial = " & CStr(mcprNroFilial)
            xSQL = xSQL & " AND cprCodRetencao ='" & Replace(mcprCodRetencao, "'", "''") & "'"
            xSQL = xSQL & " AND cprCPF ='" & Replace(mcprCPF, "'", "''") & "'"
            xSQL = xSQL & " AND cprNrRRA = " & CStr(mcprNrRRA)
        End If

        ' Neither the connection nor BDClasse is checked first. A missing connection raises an
        ' error that the handler turns into Retorno 2.
        mCnx.Execute(xSQL, , -1)
        mRetorno = 0
        Exit Sub

Trata_Erro:
        ' Deletes report through CR_TrataErros at the handled severity, not the fatal
        ' CR_ExibeErros path used by reads and saves.
        Call oErr.CR_TrataErros(Err.Number, Err.Description, e_Severidade.cr77SeveridadeErroTratado, "Método: Exclui")
        mRetorno = 2
    End Sub

    ''' <summary>
    ''' Deletes every row with the current retention code, across all companies and branches.
    ''' </summary>
    Public Sub ExcluiGeral()
        Dim xSQL As String = ""

        On Error GoTo Trata_Erro
        xSQL = "DELETE FROM COMPR_REND_PAGOS_RRA"

        xSQL = xSQL & " WHERE cprCodRetencao ='" & Replace(mcprCodRetencao, "'", "''") & "'"
        mCnx.Execute(xSQL, , -1)
        mRetorno = 0
        Exit Sub

Trata_Erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, e_Severidade.cr77SeveridadeErroTratado, "Método: ExcluiGeral")
        mRetorno = 2
    End Sub


    ''' <summary>
    ''' Deletes rows for the current retention code, further narrowed by pModo.
    ''' </summary>
    Public Sub Limpa(ByVal pModo As Short)

        Dim xSQL As String = ""
        On Error GoTo Trata_Erro
        xSQL = "DELETE FROM COMPR_REND_PAGOS_RRA "
        xSQL = xSQL & " WHERE cprCodRetencao ='" & Replace(mcprCodRetencao, "'", "''") & "'"

        ' pModo 0 adds the company, and pModo 2 adds the company plus a person-or-CPF condition.
        ' Any other value, such as 1, keeps only the retention filter and so spans all companies.
        If pModo = 0 Then
            xSQL = xSQL & " AND cprCodEmpresa ='" & Replace(mcprCodEmpresa, "'", "''") & "'"
        End If


        If pModo = 2 Then
            xSQL = xSQL & " AND cprCodEmpresa ='" & Replace(mcprCodEmpresa, "'", "''") & "'"
            ' The parentheses keep the OR inside the company filter. CodPessoa 123 with CPF 111
            ' gives "AND (cprCodPessoa =123 OR cprCPF = '111')", which removes rows matching
            ' either value.
            xSQL = xSQL & " AND (cprCodPessoa =" & mcprCodPessoa
            xSQL = xSQL & " OR cprCPF = '" & Replace(mcprCPF, "'", "''") & "')"
        End If

        mCnx.Execute(xSQL, , -1)
        mRetorno = 0
        Exit Sub

Trata_Erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, e_Severidade.cr77SeveridadeErroTratado, "Método: Limpa")
        mRetorno = 2
    End Sub


    ''' <summary>
    ''' Advances mDset and loads the next row. The first row was already loaded by MontaSet, so the
    ''' move comes before the load.
    ''' </summary>
    Public Sub LeProximo()
        ' Errors from MoveNext are skipped here. sMoveDados has its own handler, which sets
        ' Retorno 2 on a failed load.
        On Error Resume Next
        ' Called before any MontaSet, it just reports 1.
        If mDset Is Nothing Then
            mRetorno = 1
            Exit Sub
        End If
        mDset.MoveNext()
        ' Reaching the end gives Retorno 1 and leaves the properties holding the last row read.
        If mDset.EOF Then
            mRetorno = 1
        Else
            Call sMoveDados()
        End If

    End Sub

#Region "Construtor/Destrutor"
    '---------------------------------------------------------------
    Private Sub Class_Initialize_VB6()
        'Nada 
    End Sub
    '---------------------------------------------------------------
    Private Sub Class_Terminate_VB6()
        ' The recordset is closed here. The connection reference is only dropped, not closed.
        On Error Resume Next
        If Not mDset Is Nothing Then
            If (mDset.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then mDset.Close()
        End If
        mDset = Nothing
        mCnx = Nothing
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_VB6()
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        ' The object is marked as needing no finalization once Dispose has run.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The disposing flag is not consulted. Both paths run the same terminate routine, which closes
    ''' mDset and drops mCnx.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub
#End Region

End Class
