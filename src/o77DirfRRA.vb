''' <summary>
''' Maps rows of the DIRF_RRA table onto one object with a property per column, and moves them
''' between that object and the database over an ADO connection the caller supplies. A caller sets
''' BDConexao and BDClasse and fills the key properties. To read, it calls MontaSet and then
''' LeProximo, which copy each row into the fields through sMoveDados. To write, it calls BuscaChave
''' and then Salva, which picks INSERT or UPDATE from the result of that key check. MontaSet,
''' LeProximo, Salva, Exclui and ExcluiGeral report through Retorno: 0 for success, 1 for no row and
''' 2 for failure. MontaSet, BuscaChave and Salva pass SQL written with $[ ], % and # markers
''' through CR77Lib.oSQL.CR_Traduz, while CalcNroRegs, Exclui and ExcluiGeral build literal SQL
''' themselves.
''' </summary>
Friend Class o77DirfRRA
    Implements IDisposable

    Const ctObj As String = "o77DirfRRA"

    ''' <summary>
    ''' Set by BuscaChave to whether a row with the current five key values exists. Salva reads it
    ''' to choose between INSERT and UPDATE, and to refuse the mode that conflicts with it.
    ''' </summary>
    Private mChaveExiste As Boolean 'local copy
    ''' <summary>
    ''' True only after BuscaChave finished its query without error, and Salva refuses to run while
    ''' it is False. Only the constructor and BuscaChave clear it, so one key check serves every
    ''' later Salva until the next BuscaChave.
    ''' </summary>
    Private mBuscaChave As Boolean 'local copy
    ''' <summary>
    ''' Connection supplied through BDConexao. MontaSet and BuscaChave check it for Nothing before
    ''' use. CalcNroRegs, Exclui and ExcluiGeral call Execute on it directly and rely on their error
    ''' handlers if it is missing.
    ''' </summary>
    Private mCnx As ADODB.Connection
    ''' <summary>
    ''' Recordset opened by MontaSet and kept open between calls so LeProximo can walk through it.
    ''' Its current row is what sMoveDados copies into the fields. The next MontaSet closes and
    ''' replaces it.
    ''' </summary>
    Private mDset As ADODB.Recordset
    ''' <summary>
    ''' Outcome code exposed through Retorno. It is 0 after a row was loaded or a save or delete
    ''' ran, and 1 when MontaSet found nothing or LeProximo passed the last row. It is 2 on a
    ''' validation, translation or database error. It is not reset when a call starts, and
    ''' BuscaChave and CalcNroRegs never touch it.
    ''' </summary>
    Private mRetorno As Short
    ''' <summary>
    ''' Chooses between whole-company mode and single-key mode. True makes MontaSet read every row
    ''' of the company in key order, and makes CalcNroRegs count without the branch, retention and
    ''' identification filters. False restricts both to the current key. Setting BDConexao forces it
    ''' to True, so TotalSet False must be written after the connection is set.
    ''' </summary>
    Private mTotalSet As Boolean
    Private mOrdemSet As Short
    ''' <summary>
    ''' Written through BDClasse. The constructor stores -1, and CalcNroRegs, MontaSet and
    ''' BuscaChave refuse to run while it is still -1. No other value is examined anywhere in the
    ''' class.
    ''' </summary>
    Private mTipoBanco As Short
    'property variables
    Private mdrfCodEmpresa As String
    ''' <summary>
    ''' A row's key is five fields: company code, branch number, retention code, identification and
    ''' RRA number. BuscaChave, the single-key form of MontaSet, the Salva UPDATE and Exclui with
    ''' pModo 1 match all five, while CalcNroRegs matches only the first four.
    ''' </summary>
    Private mdrfNroFilial As Short
    Private mdrfCodRetencao As String
    Private mdrfTipoPessoa As Short
    Private mdrfIdentificacao As String
    Private mdrfNomeBenef As String
    ''' <summary>
    ''' Fifth key field. CalcNroRegs leaves it out of its filter, so its count covers every RRA
    ''' number for the other four key values.
    ''' </summary>
    Private mdrfNrRRA As Short
    Private mdrfDeclPagador As Short
    Private mdrfNroProcesso As String
    Private mdrfIdTpAdv As Short
    Private mdrfInscrAdv As String
    Private mdrfNomeAdv As String
    Private mdrfNatureza As String
    ''' <summary>
    ''' Fourteen groups of eight Double values follow, numbered 01 to 14, and each maps to the
    ''' column of the same name prefixed by drf. sMoveDados reads them through CR_fFormataValor, and
    ''' Salva writes each one after a # marker.
    ''' </summary>
    Private mdrfRTRT01 As Double
    Private mdrfRTPO01 As Double
    Private mdrfRTPA01 As Double
    Private mdrfRTIRF01 As Double
    Private mdrfRIMOG01 As Double
    Private mdrfRIP6501 As Double
    Private mdrfDAJUD01 As Double
    Private mdrfQTMESES01 As Double
    Private mdrfRTRT02 As Double
    Private mdrfRTPO02 As Double
    Private mdrfRTPA02 As Double
    Private mdrfRTIRF02 As Double
    Private mdrfRIMOG02 As Double
    Private mdrfRIP6502 As Double
    Private mdrfDAJUD02 As Double
    Private mdrfQTMESES02 As Double
    Private mdrfRTRT03 As Double
    Private mdrfRTPO03 As Double
    Private mdrfRTPA03 As Double
    Private mdrfRTIRF03 As Double
    Private mdrfRIMOG03 As Double
    Private mdrfRIP6503 As Double
    Private mdrfDAJUD03 As Double
    Private mdrfQTMESES03 As Double
    Private mdrfRTRT04 As Double
    Private mdrfRTPO04 As Double
    Private mdrfRTPA04 As Double
    Private mdrfRTIRF04 As Double
    Private mdrfRIMOG04 As Double
    Private mdrfRIP6504 As Double
    Private mdrfDAJUD04 As Double
    Private mdrfQTMESES04 As Double
    Private mdrfRTRT05 As Double
    Private mdrfRTPO05 As Double
    Private mdrfRTPA05 As Double
    Private mdrfRTIRF05 As Double
    Private mdrfRIMOG05 As Double
    Private mdrfRIP6505 As Double
    Private mdrfDAJUD05 As Double
    Private mdrfQTMESES05 As Double
    Private mdrfRTRT06 As Double
    Private mdrfRTPO06 As Double
    Private mdrfRTPA06 As Double
    Private mdrfRTIRF06 As Double
    Private mdrfRIMOG06 As Double
    Private mdrfRIP6506 As Double
    Private mdrfDAJUD06 As Double
    Private mdrfQTMESES06 As Double
    Private mdrfRTRT07 As Double
    Private mdrfRTPO07 As Double
    Private mdrfRTPA07 As Double
    Private mdrfRTIRF07 As Double
    Private mdrfRIMOG07 As Double
    Private mdrfRIP6507 As Double
    Private mdrfDAJUD07 As Double
    Private mdrfQTMESES07 As Double
    Private mdrfRTRT08 As Double
    Private mdrfRTPO08 As Double
    Private mdrfRTPA08 As Double
    Private mdrfRTIRF08 As Double
    Private mdrfRIMOG08 As Double
    Private mdrfRIP6508 As Double
    Private mdrfDAJUD08 As Double
    Private mdrfQTMESES08 As Double
    Private mdrfRTRT09 As Double
    Private mdrfRTPO09 As Double
    Private mdrfRTPA09 As Double
    Private mdrfRTIRF09 As Double
    Private mdrfRIMOG09 As Double
    Private mdrfRIP6509 As Double
    Private mdrfDAJUD09 As Double
    Private mdrfQTMESES09 As Double
    Private mdrfRTRT10 As Double
    Private mdrfRTPO10 As Double
    Private mdrfRTPA10 As Double
    Private mdrfRTIRF10 As Double
    Private mdrfRIMOG10 As Double
    Private mdrfRIP6510 As Double
    Private mdrfDAJUD10 As Double
    Private mdrfQTMESES10 As Double
    Private mdrfRTRT11 As Double
    Private mdrfRTPO11 As Double
    Private mdrfRTPA11 As Double
    Private mdrfRTIRF11 As Double
    Private mdrfRIMOG11 As Double
    Private mdrfRIP6511 As Double
    Private mdrfDAJUD11 As Double
    Private mdrfQTMESES11 As Double
    Private mdrfRTRT12 As Double
    Private mdrfRTPO12 As Double
    Private mdrfRTPA12 As Double
    Private mdrfRTIRF12 As Double
    Private mdrfRIMOG12 As Double
    Private mdrfRIP6512 As Double
    Private mdrfDAJUD12 As Double
    Private mdrfQTMESES12 As Double
    Private mdrfRTRT13 As Double
    Private mdrfRTPO13 As Double
    Private mdrfRTPA13 As Double
    Private mdrfRTIRF13 As Double
    Private mdrfRIMOG13 As Double
    Private mdrfRIP6513 As Double
    Private mdrfDAJUD13 As Double
    Private mdrfQTMESES13 As Double
    Private mdrfRTRT14 As Double
    Private mdrfRTPO14 As Double
    Private mdrfRTPA14 As Double
    Private mdrfRTIRF14 As Double
    Private mdrfRIMOG14 As Double
    Private mdrfRIP6514 As Double
    Private mdrfDAJUD14 As Double
    Private mdrfQTMESES14 As Double
    ''' <summary>
    ''' Integer columns are written with the same % marker as the Short ones, and sMoveDados copies
    ''' them by implicit conversion without CR_fFormataValor.
    ''' </summary>
    Private mdrfCodPessoa As Integer
    Private mdrfNroMatrExterno As Integer
    ''' <summary>
    ''' The only Double field that sMoveDados assigns straight from the recordset, instead of
    ''' passing it through CR_fFormataValor.
    ''' </summary>
    Private mdrfVrPgAdv As Double

    ''' <summary>
    ''' Counts DIRF_RRA rows with SELECT Count(*) and returns the number. It returns 0 when the
    ''' database type is unset, when no row comes back or when any error occurs. Unlike MontaSet and
    ''' BuscaChave, it builds literal SQL and doubles single quotes itself instead of using
    ''' CR_Traduz. It reports only through its result and never sets Retorno.
    ''' </summary>
    Public Function CalcNroRegs() As Integer
        Dim oDset As ADODB.Recordset
        Dim vSQL As String

        vSQL = ""
        ' -1 is the value the constructor leaves until BDClasse is set. In that case only a
        ' message box appears, and the function returns its default of 0 without running a query.
        If mTipoBanco = -1 Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: CalcNroRegs")
        Else
            ' The error handler and its labels sit inside this Else branch, so the -1 path above
            ' never reaches them.
            On Error GoTo Method_Error

            vSQL = "SELECT Count(*) as C FROM DIRF_RRA"
            ' A company code of exactly "000" drops the company filter, so the count spans every
            ' company. Any other code is matched exactly.
            If Not mdrfCodEmpresa = "000" Then
                vSQL = vSQL & " WHERE "
                vSQL = vSQL & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
            End If
            If Not mTotalSet Then
                ' Whether a company filter came first decides between WHERE and AND. Example:
                ' company "000", mTotalSet False and branch 3 give SELECT Count(*) as C FROM
                ' DIRF_RRA WHERE drfNroFilial = 3 AND drfCodRetencao ='…' AND drfIdentificacao
                ' ='…'. Company "001" gives … WHERE drfCodEmpresa ='001' AND drfNroFilial = 3 AND
                ' … instead.
                vSQL = vSQL & If(mdrfCodEmpresa = "000", " WHERE ", " AND ") & "drfNroFilial = " & CStr(mdrfNroFilial)
                ' Replace doubles any apostrophe inside the value, so ab'c is written as 'ab''c'
                ' and stays one literal.
                vSQL = vSQL & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
                vSQL = vSQL & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
            End If
            oDset = mCnx.Execute(vSQL)
            ' Count(*) without GROUP BY returns a single row, so the EOF branch is only a guard.
            If oDset.EOF Then
                CalcNroRegs = 0
            Else
                ' The literal "0" is put in front of the field value and the resulting string is
                ' converted back to Integer on return. A count of 12 becomes "012" and then 12.
                CalcNroRegs = 0 & oDset.Fields("c").Value
            End If

FuncExit:
            ' Reached both on the normal path and through Resume from the handler. oDset is still
            ' Nothing when Execute failed, so Close is skipped in that case.
            If oDset IsNot Nothing Then oDset.Close()
            oDset = Nothing
            Exit Function

Method_Error:
            ' Errors go to CR_TrataErros rather than CR_ExibeErros, which the other readers use.
            ' The result is forced to 0 before the cleanup runs.
            CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: CalcNroRegs")
            CalcNroRegs = 0
            Resume FuncExit
        End If

    End Function

    ''' <summary>
    ''' The RIP65 properties for all fourteen groups are declared together here. In storage, loading
    ''' and saving they keep their place inside each group, after RIMOG and before DAJUD.
    ''' </summary>
    Property RIP6501() As Double
        Get
            RIP6501 = mdrfRIP6501
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6501 = Value
        End Set
    End Property

    Property RIP6502() As Double
        Get
            RIP6502 = mdrfRIP6502
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6502 = Value
        End Set
    End Property

    Property RIP6503() As Double
        Get
            RIP6503 = mdrfRIP6503
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6503 = Value
        End Set
    End Property

    Property RIP6504() As Double
        Get
            RIP6504 = mdrfRIP6504
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6504 = Value
        End Set
    End Property

    Property RIP6505() As Double
        Get
            RIP6505 = mdrfRIP6505
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6505 = Value
        End Set
    End Property

    Property RIP6506() As Double
        Get
            RIP6506 = mdrfRIP6506
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6506 = Value
        End Set
    End Property

    Property RIP6507() As Double
        Get
            RIP6507 = mdrfRIP6507
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6507 = Value
        End Set
    End Property

    Property RIP6508() As Double
        Get
            RIP6508 = mdrfRIP6508
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6508 = Value
        End Set
    End Property

    Property RIP6509() As Double
        Get
            RIP6509 = mdrfRIP6509
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6509 = Value
        End Set
    End Property

    Property RIP6510() As Double
        Get
            RIP6510 = mdrfRIP6510
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6510 = Value
        End Set
    End Property

    Property RIP6511() As Double
        Get
            RIP6511 = mdrfRIP6511
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6511 = Value
        End Set
    End Property

    Property RIP6512() As Double
        Get
            RIP6512 = mdrfRIP6512
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6512 = Value
        End Set
    End Property

    Property RIP6513() As Double
        Get
            RIP6513 = mdrfRIP6513
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6513 = Value
        End Set
    End Property

    ''' <summary>
    ''' Last of the RIP65 run. The other numbered properties of group 14 come after VrPgAdv further
    ''' down.
    ''' </summary>
    Property RIP6514() As Double
        Get
            RIP6514 = mdrfRIP6514
        End Get
        Set(ByVal Value As Double)
            mdrfRIP6514 = Value
        End Set
    End Property

    ''' <summary>
    ''' Free text stored in drfNatureza. It is saved inside $[ ] like every String field, and
    ''' sMoveDados loads it as an empty string when the column is null.
    ''' </summary>
    Property Natureza() As String
        Get
            Natureza = mdrfNatureza
        End Get
        Set(ByVal Value As String)
            mdrfNatureza = Value
        End Set
    End Property

    ''' <summary>
    ''' First key field. Every WHERE clause built by MontaSet, BuscaChave, the Salva UPDATE and
    ''' Exclui includes it, and only CalcNroRegs gives "000" a special meaning.
    ''' </summary>
    Property CodEmpresa() As String
        Get
            CodEmpresa = mdrfCodEmpresa
        End Get
        Set(ByVal Value As String)
            mdrfCodEmpresa = Value
        End Set
    End Property

    ''' <summary>
    ''' Key field. Changing any key property after BuscaChave leaves mChaveExiste describing the old
    ''' key, while Salva builds its statement from the new values.
    ''' </summary>
    Property NroFilial() As Short
        Get
            NroFilial = mdrfNroFilial
        End Get
        Set(ByVal Value As Short)
            mdrfNroFilial = Value
        End Set
    End Property

    Property CodRetencao() As String
        Get
            CodRetencao = mdrfCodRetencao
        End Get
        Set(ByVal Value As String)
            mdrfCodRetencao = Value
        End Set
    End Property

    ''' <summary>
    ''' Non-key field. The Salva UPDATE rewrites it together with every other non-key column.
    ''' </summary>
    Property TipoPessoa() As Short
        Get
            TipoPessoa = mdrfTipoPessoa
        End Get
        Set(ByVal Value As Short)
            mdrfTipoPessoa = Value
        End Set
    End Property

    ''' <summary>
    ''' Key field, and the last column of the whole-company ORDER BY. Rows with the same company,
    ''' branch, retention code and RRA number therefore come out ordered by identification.
    ''' </summary>
    Property Identificacao() As String
        Get
            Identificacao = mdrfIdentificacao
        End Get
        Set(ByVal Value As String)
            mdrfIdentificacao = Value
        End Set
    End Property

    ''' <summary>
    ''' Non-key text. Like every String field it loads as an empty string from a null column, so
    ''' null and empty columns read back the same.
    ''' </summary>
    Property NomeBenef() As String
        Get
            NomeBenef = mdrfNomeBenef
        End Get
        Set(ByVal Value As String)
            mdrfNomeBenef = Value
        End Set
    End Property

    ''' <summary>
    ''' Fifth key field, held as a Short. Salva, BuscaChave, single-key MontaSet and Exclui with
    ''' pModo 1 filter on it, but CalcNroRegs does not.
    ''' </summary>
    Property NrRRA() As Short
        Get
            NrRRA = mdrfNrRRA
        End Get
        Set(ByVal Value As Short)
            mdrfNrRRA = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Short. Salva writes it with the % marker, and sMoveDados reads it back by
    ''' implicit conversion, which raises an overflow for values outside the Short range.
    ''' </summary>
    Property DeclPagador() As Short
        Get
            DeclPagador = mdrfDeclPagador
        End Get
        Set(ByVal Value As Short)
            mdrfDeclPagador = Value
        End Set
    End Property

    Property NroProcesso() As String
        Get
            NroProcesso = mdrfNroProcesso
        End Get
        Set(ByVal Value As String)
            mdrfNroProcesso = Value
        End Set
    End Property

    ''' <summary>
    ''' IdTpAdv, InscrAdv, NomeAdv and VrPgAdv are saved and loaded like the other non-key columns.
    ''' Nothing in the class checks their values against each other.
    ''' </summary>
    Property IdTpAdv() As Short
        Get
            IdTpAdv = mdrfIdTpAdv
        End Get
        Set(ByVal Value As Short)
            mdrfIdTpAdv = Value
        End Set
    End Property

    Property InscrAdv() As String
        Get
            InscrAdv = mdrfInscrAdv
        End Get
        Set(ByVal Value As String)
            mdrfInscrAdv = Value
        End Set
    End Property

    Property NomeAdv() As String
        Get
            NomeAdv = mdrfNomeAdv
        End Get
        Set(ByVal Value As String)
            mdrfNomeAdv = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 01 starts here. Inside each group the order RTRT, RTPO, RTPA, RTIRF, RIMOG, RIP65,
    ''' DAJUD, QTMESES is the order used by the INSERT column list, its VALUES list, the UPDATE and
    ''' sMoveDados.
    ''' </summary>
    Property RTRT01() As Double
        Get
            RTRT01 = mdrfRTRT01
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT01 = Value
        End Set
    End Property

    Property RTPO01() As Double
        Get
            RTPO01 = mdrfRTPO01
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO01 = Value
        End Set
    End Property

    Property RTPA01() As Double
        Get
            RTPA01 = mdrfRTPA01
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA01 = Value
        End Set
    End Property

    Property RTIRF01() As Double
        Get
            RTIRF01 = mdrfRTIRF01
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF01 = Value
        End Set
    End Property

    ''' <summary>
    ''' In every column list RIMOG is followed by RIP65, whose properties are declared near the top
    ''' of the class.
    ''' </summary>
    Property RIMOG01() As Double
        Get
            RIMOG01 = mdrfRIMOG01
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG01 = Value
        End Set
    End Property

    Property DAJUD01() As Double
        Get
            DAJUD01 = mdrfDAJUD01
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD01 = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as a Double like the rest of the group, and loaded through the same CR_fFormataValor
    ''' call as the other group values.
    ''' </summary>
    Property QTMESES01() As Double
        Get
            QTMESES01 = mdrfQTMESES01
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES01 = Value
        End Set
    End Property

    ''' <summary>
    ''' Groups 02 to 13 repeat group 01 exactly, differing only in the two-digit suffix of the
    ''' field, property and column names.
    ''' </summary>
    Property RTRT02() As Double
        Get
            RTRT02 = mdrfRTRT02
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT02 = Value
        End Set
    End Property

    Property RTPO02() As Double
        Get
            RTPO02 = mdrfRTPO02
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO02 = Value
        End Set
    End Property

    Property RTPA02() As Double
        Get
            RTPA02 = mdrfRTPA02
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA02 = Value
        End Set
    End Property

    Property RTIRF02() As Double
        Get
            RTIRF02 = mdrfRTIRF02
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF02 = Value
        End Set
    End Property

    Property RIMOG02() As Double
        Get
            RIMOG02 = mdrfRIMOG02
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG02 = Value
        End Set
    End Property

    Property DAJUD02() As Double
        Get
            DAJUD02 = mdrfDAJUD02
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD02 = Value
        End Set
    End Property

    Property QTMESES02() As Double
        Get
            QTMESES02 = mdrfQTMESES02
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES02 = Value
        End Set
    End Property

    Property RTRT03() As Double
        Get
            RTRT03 = mdrfRTRT03
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT03 = Value
        End Set
    End Property

    Property RTPO03() As Double
        Get
            RTPO03 = mdrfRTPO03
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO03 = Value
        End Set
    End Property

    Property RTPA03() As Double
        Get
            RTPA03 = mdrfRTPA03
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA03 = Value
        End Set
    End Property

    Property RTIRF03() As Double
        Get
            RTIRF03 = mdrfRTIRF03
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF03 = Value
        End Set
    End Property

    Property RIMOG03() As Double
        Get
            RIMOG03 = mdrfRIMOG03
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG03 = Value
        End Set
    End Property

    Property DAJUD03() As Double
        Get
            DAJUD03 = mdrfDAJUD03
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD03 = Value
        End Set
    End Property

    Property QTMESES03() As Double
        Get
            QTMESES03 = mdrfQTMESES03
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES03 = Value
        End Set
    End Property

    Property RTRT04() As Double
        Get
            RTRT04 = mdrfRTRT04
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT04 = Value
        End Set
    End Property

    Property RTPO04() As Double
        Get
            RTPO04 = mdrfRTPO04
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO04 = Value
        End Set
    End Property

    Property RTPA04() As Double
        Get
            RTPA04 = mdrfRTPA04
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA04 = Value
        End Set
    End Property

    Property RTIRF04() As Double
        Get
            RTIRF04 = mdrfRTIRF04
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF04 = Value
        End Set
    End Property

    Property RIMOG04() As Double
        Get
            RIMOG04 = mdrfRIMOG04
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG04 = Value
        End Set
    End Property

    Property DAJUD04() As Double
        Get
            DAJUD04 = mdrfDAJUD04
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD04 = Value
        End Set
    End Property

    Property QTMESES04() As Double
        Get
            QTMESES04 = mdrfQTMESES04
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES04 = Value
        End Set
    End Property

    Property RTRT05() As Double
        Get
            RTRT05 = mdrfRTRT05
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT05 = Value
        End Set
    End Property

    Property RTPO05() As Double
        Get
            RTPO05 = mdrfRTPO05
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO05 = Value
        End Set
    End Property

    Property RTPA05() As Double
        Get
            RTPA05 = mdrfRTPA05
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA05 = Value
        End Set
    End Property

    Property RTIRF05() As Double
        Get
            RTIRF05 = mdrfRTIRF05
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF05 = Value
        End Set
    End Property

    Property RIMOG05() As Double
        Get
            RIMOG05 = mdrfRIMOG05
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG05 = Value
        End Set
    End Property

    Property DAJUD05() As Double
        Get
            DAJUD05 = mdrfDAJUD05
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD05 = Value
        End Set
    End Property

    Property QTMESES05() As Double
        Get
            QTMESES05 = mdrfQTMESES05
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES05 = Value
        End Set
    End Property

    Property RTRT06() As Double
        Get
            RTRT06 = mdrfRTRT06
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT06 = Value
        End Set
    End Property

    Property RTPO06() As Double
        Get
            RTPO06 = mdrfRTPO06
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO06 = Value
        End Set
    End Property

    Property RTPA06() As Double
        Get
            RTPA06 = mdrfRTPA06
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA06 = Value
        End Set
    End Property

    Property RTIRF06() As Double
        Get
            RTIRF06 = mdrfRTIRF06
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF06 = Value
        End Set
    End Property

    Property RIMOG06() As Double
        Get
            RIMOG06 = mdrfRIMOG06
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG06 = Value
        End Set
    End Property

    Property DAJUD06() As Double
        Get
            DAJUD06 = mdrfDAJUD06
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD06 = Value
        End Set
    End Property

    Property QTMESES06() As Double
        Get
            QTMESES06 = mdrfQTMESES06
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES06 = Value
        End Set
    End Property

    Property RTRT07() As Double
        Get
            RTRT07 = mdrfRTRT07
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT07 = Value
        End Set
    End Property

    Property RTPO07() As Double
        Get
            RTPO07 = mdrfRTPO07
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO07 = Value
        End Set
    End Property

    Property RTPA07() As Double
        Get
            RTPA07 = mdrfRTPA07
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA07 = Value
        End Set
    End Property

    Property RTIRF07() As Double
        Get
            RTIRF07 = mdrfRTIRF07
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF07 = Value
        End Set
    End Property

    Property RIMOG07() As Double
        Get
            RIMOG07 = mdrfRIMOG07
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG07 = Value
        End Set
    End Property

    Property DAJUD07() As Double
        Get
            DAJUD07 = mdrfDAJUD07
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD07 = Value
        End Set
    End Property

    Property QTMESES07() As Double
        Get
            QTMESES07 = mdrfQTMESES07
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES07 = Value
        End Set
    End Property

    Property RTRT08() As Double
        Get
            RTRT08 = mdrfRTRT08
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT08 = Value
        End Set
    End Property

    Property RTPO08() As Double
        Get
            RTPO08 = mdrfRTPO08
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO08 = Value
        End Set
    End Property

    Property RTPA08() As Double
        Get
            RTPA08 = mdrfRTPA08
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA08 = Value
        End Set
    End Property

    Property RTIRF08() As Double
        Get
            RTIRF08 = mdrfRTIRF08
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF08 = Value
        End Set
    End Property

    Property RIMOG08() As Double
        Get
            RIMOG08 = mdrfRIMOG08
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG08 = Value
        End Set
    End Property

    Property DAJUD08() As Double
        Get
            DAJUD08 = mdrfDAJUD08
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD08 = Value
        End Set
    End Property

    Property QTMESES08() As Double
        Get
            QTMESES08 = mdrfQTMESES08
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES08 = Value
        End Set
    End Property

    Property RTRT09() As Double
        Get
            RTRT09 = mdrfRTRT09
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT09 = Value
        End Set
    End Property

    Property RTPO09() As Double
        Get
            RTPO09 = mdrfRTPO09
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO09 = Value
        End Set
    End Property

    Property RTPA09() As Double
        Get
            RTPA09 = mdrfRTPA09
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA09 = Value
        End Set
    End Property

    Property RTIRF09() As Double
        Get
            RTIRF09 = mdrfRTIRF09
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF09 = Value
        End Set
    End Property

    Property RIMOG09() As Double
        Get
            RIMOG09 = mdrfRIMOG09
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG09 = Value
        End Set
    End Property

    Property DAJUD09() As Double
        Get
            DAJUD09 = mdrfDAJUD09
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD09 = Value
        End Set
    End Property

    Property QTMESES09() As Double
        Get
            QTMESES09 = mdrfQTMESES09
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES09 = Value
        End Set
    End Property

    Property RTRT10() As Double
        Get
            RTRT10 = mdrfRTRT10
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT10 = Value
        End Set
    End Property

    Property RTPO10() As Double
        Get
            RTPO10 = mdrfRTPO10
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO10 = Value
        End Set
    End Property

    Property RTPA10() As Double
        Get
            RTPA10 = mdrfRTPA10
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA10 = Value
        End Set
    End Property

    Property RTIRF10() As Double
        Get
            RTIRF10 = mdrfRTIRF10
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF10 = Value
        End Set
    End Property

    Property RIMOG10() As Double
        Get
            RIMOG10 = mdrfRIMOG10
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG10 = Value
        End Set
    End Property

    Property DAJUD10() As Double
        Get
            DAJUD10 = mdrfDAJUD10
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD10 = Value
        End Set
    End Property

    Property QTMESES10() As Double
        Get
            QTMESES10 = mdrfQTMESES10
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES10 = Value
        End Set
    End Property

    Property RTRT11() As Double
        Get
            RTRT11 = mdrfRTRT11
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT11 = Value
        End Set
    End Property

    Property RTPO11() As Double
        Get
            RTPO11 = mdrfRTPO11
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO11 = Value
        End Set
    End Property

    Property RTPA11() As Double
        Get
            RTPA11 = mdrfRTPA11
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA11 = Value
        End Set
    End Property

    Property RTIRF11() As Double
        Get
            RTIRF11 = mdrfRTIRF11
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF11 = Value
        End Set
    End Property

    Property RIMOG11() As Double
        Get
            RIMOG11 = mdrfRIMOG11
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG11 = Value
        End Set
    End Property

    Property DAJUD11() As Double
        Get
            DAJUD11 = mdrfDAJUD11
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD11 = Value
        End Set
    End Property

    Property QTMESES11() As Double
        Get
            QTMESES11 = mdrfQTMESES11
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES11 = Value
        End Set
    End Property

    Property RTRT12() As Double
        Get
            RTRT12 = mdrfRTRT12
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT12 = Value
        End Set
    End Property

    Property RTPO12() As Double
        Get
            RTPO12 = mdrfRTPO12
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO12 = Value
        End Set
    End Property

    Property RTPA12() As Double
        Get
            RTPA12 = mdrfRTPA12
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA12 = Value
        End Set
    End Property

    Property RTIRF12() As Double
        Get
            RTIRF12 = mdrfRTIRF12
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF12 = Value
        End Set
    End Property

    Property RIMOG12() As Double
        Get
            RIMOG12 = mdrfRIMOG12
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG12 = Value
        End Set
    End Property

    Property DAJUD12() As Double
        Get
            DAJUD12 = mdrfDAJUD12
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD12 = Value
        End Set
    End Property

    Property QTMESES12() As Double
        Get
            QTMESES12 = mdrfQTMESES12
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES12 = Value
        End Set
    End Property

    Property RTRT13() As Double
        Get
            RTRT13 = mdrfRTRT13
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT13 = Value
        End Set
    End Property

    Property RTPO13() As Double
        Get
            RTPO13 = mdrfRTPO13
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO13 = Value
        End Set
    End Property

    Property RTPA13() As Double
        Get
            RTPA13 = mdrfRTPA13
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA13 = Value
        End Set
    End Property

    Property RTIRF13() As Double
        Get
            RTIRF13 = mdrfRTIRF13
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF13 = Value
        End Set
    End Property

    Property RIMOG13() As Double
        Get
            RIMOG13 = mdrfRIMOG13
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG13 = Value
        End Set
    End Property

    Property DAJUD13() As Double
        Get
            DAJUD13 = mdrfDAJUD13
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD13 = Value
        End Set
    End Property

    Property QTMESES13() As Double
        Get
            QTMESES13 = mdrfQTMESES13
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES13 = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared between groups 13 and 14 here, but it is the last column in both the INSERT and the
    ''' UPDATE, and the last field sMoveDados reads.
    ''' </summary>
    Property VrPgAdv() As Double
        Get
            VrPgAdv = mdrfVrPgAdv
        End Get
        Set(ByVal Value As Double)
            mdrfVrPgAdv = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 14 is the last group. In every column list its DAJUD14 and QTMESES14 are followed by
    ''' drfCodPessoa, drfNroMatrExterno and drfVrPgAdv.
    ''' </summary>
    Property RTRT14() As Double
        Get
            RTRT14 = mdrfRTRT14
        End Get
        Set(ByVal Value As Double)
            mdrfRTRT14 = Value
        End Set
    End Property

    Property RTPO14() As Double
        Get
            RTPO14 = mdrfRTPO14
        End Get
        Set(ByVal Value As Double)
            mdrfRTPO14 = Value
        End Set
    End Property

    Property RTPA14() As Double
        Get
            RTPA14 = mdrfRTPA14
        End Get
        Set(ByVal Value As Double)
            mdrfRTPA14 = Value
        End Set
    End Property

    Property RTIRF14() As Double
        Get
            RTIRF14 = mdrfRTIRF14
        End Get
        Set(ByVal Value As Double)
            mdrfRTIRF14 = Value
        End Set
    End Property

    Property RIMOG14() As Double
        Get
            RIMOG14 = mdrfRIMOG14
        End Get
        Set(ByVal Value As Double)
            mdrfRIMOG14 = Value
        End Set
    End Property

    Property DAJUD14() As Double
        Get
            DAJUD14 = mdrfDAJUD14
        End Get
        Set(ByVal Value As Double)
            mdrfDAJUD14 = Value
        End Set
    End Property

    Property QTMESES14() As Double
        Get
            QTMESES14 = mdrfQTMESES14
        End Get
        Set(ByVal Value As Double)
            mdrfQTMESES14 = Value
        End Set
    End Property

    Property CodPessoa() As Integer
        Get
            CodPessoa = mdrfCodPessoa
        End Get
        Set(ByVal Value As Integer)
            mdrfCodPessoa = Value
        End Set
    End Property

    Property NroMatrExterno() As Integer
        Get
            NroMatrExterno = mdrfNroMatrExterno
        End Get
        Set(ByVal Value As Integer)
            mdrfNroMatrExterno = Value
        End Set
    End Property


    ''' <summary>
    ''' Stores the caller's connection and also switches the object to whole-company mode by setting
    ''' mTotalSet to True. A later TotalSet False brings back single-key mode.
    ''' </summary>
    Public Property BDConexao() As ADODB.Connection
        Get
            BDConexao = mCnx
        End Get
        Set(ByVal Value As ADODB.Connection)
            mCnx = New ADODB.Connection
            mCnx = Value
            ' Because of this line, a TotalSet written before BDConexao has no effect on the next
            ' MontaSet or CalcNroRegs.
            mTotalSet = True
        End Set
    End Property

    ''' <summary>
    ''' Read after MontaSet, LeProximo, Salva, Exclui and ExcluiGeral. BuscaChave reports through
    ''' its Boolean result, and CalcNroRegs through the count it returns.
    ''' </summary>
    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mRetorno
        End Get
    End Property

    ''' <summary>
    ''' Write-only switch for mTotalSet. BDConexao overwrites it, so the order of the two calls
    ''' matters.
    ''' </summary>
    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            mTotalSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the database type code. Any value other than -1 lets CalcNroRegs, MontaSet and
    ''' BuscaChave proceed, and the value is not otherwise read in this class.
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
    ''' Opens mDset and loads its first row into the fields. With mTotalSet True it reads every row
    ''' of the current company in key order; with False it reads the rows matching all five key
    ''' fields. Retorno ends as 0 when a row was loaded and 1 when nothing matched. It is 2 for a
    ''' missing connection, an unset database type, a failed translation or a runtime error.
    ''' LeProximo reaches the later rows.
    ''' </summary>
    Public Sub MontaSet()
        Dim vSQL As String

        On Error GoTo Method_Error
        vSQL = ""
        ' Both guards run before the old recordset is touched, so a refusal leaves the previous
        ' mDset and the field values as they were.
        If mCnx Is Nothing Then
            CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: MontaSet", 1)
            mRetorno = 2
            Exit Sub
        End If
        If mTipoBanco = -1 Then
            CR77Lib.oErr.CR_ExibeErros(1020, "", 16, "Método: MontaSet", 1)
            mRetorno = 2
            Exit Sub
        End If
        ' The old recordset is closed only if it is still open, then dropped. If translation fails
        ' below, mDset is left as this fresh unopened Recordset rather than Nothing.
        If mDset IsNot Nothing AndAlso mDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mDset.Close()
        mDset = Nothing
        mDset = New ADODB.Recordset
        vSQL = "SELECT * FROM DIRF_RRA"
        vSQL = vSQL & " WHERE "
        ' vSQL is not sent as written: CR77Lib.oSQL.CR_Traduz turns the text with its $[ ] string
        ' markers and % integer markers into CR_SQLGerado, which is what Execute receives.
        vSQL = vSQL & " drfCodEmpresa =$[" & mdrfCodEmpresa & "]"
        ' Only whole-company mode has an ORDER BY, and neither mode treats "000" specially.
        ' Example: mTotalSet True and company "001" give SELECT * FROM DIRF_RRA WHERE
        ' drfCodEmpresa =$[001] ORDER BY drfCodEmpresa, drfNroFilial, drfCodRetencao, drfNrRRA,
        ' drfIdentificacao ASC.
        If Not mTotalSet Then
            vSQL = vSQL & " AND drfNroFilial = %" & CStr(mdrfNroFilial)
            vSQL = vSQL & " AND drfCodRetencao =$[" & mdrfCodRetencao & "]"
            vSQL = vSQL & " AND drfIdentificacao =$[" & mdrfIdentificacao & "]"
            vSQL = vSQL & " AND drfNrRRA = %" & CStr(mdrfNrRRA)
        Else
            vSQL = vSQL & " ORDER BY drfCodEmpresa, drfNroFilial, drfCodRetencao, drfNrRRA, drfIdentificacao  ASC"

        End If
        With CR77Lib.oSQL
            ' CR_Traduz returns False on failure. The single-line Else then shows error 1019 with
            ' CR_MsgErro and the generated SQL, sets Retorno 2 and leaves. The code below
            ' therefore runs only after Execute has returned a recordset.
            If .CR_Traduz(vSQL, False) Then mDset = mCnx.Execute(.CR_SQLGerado) Else Call CR77Lib.oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: MontaSet", 0) : mRetorno = 2 : Exit Sub
        End With
        ' An empty result sets Retorno 1 without clearing the fields. They keep their earlier
        ' values, including the key used for the search.
        If mDset.EOF Then
            mRetorno = 1
        Else
            ' sMoveDados sets Retorno to 0 once every column is copied, or to 2 if a conversion
            ' fails partway.
            sMoveDados()
        End If

        Exit Sub

Method_Error:
        ' Any runtime error ends here, including one raised by Execute, and mDset may then be the
        ' unopened Recordset created above.
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MontaSet", 0)
        mRetorno = 2
    End Sub

    ''' <summary>
    ''' Checks whether a row exists for the current five key values, stores the answer in
    ''' mChaveExiste and returns it. mBuscaChave becomes True only when the query actually ran.
    ''' Salva requires that, so BuscaChave has to be called after the key properties are set and
    ''' before Salva.
    ''' </summary>
    Public Function BuscaChave() As Boolean
        Dim oDsetLeitura As ADODB.Recordset
        Dim vSQL As String

        On Error GoTo Method_Error
        vSQL = ""
        ' Both the flag and the result start False, so an early exit or an error leaves Salva
        ' blocked.
        mBuscaChave = False
        BuscaChave = False
        If mCnx Is Nothing Then
            CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: BuscaChave", 1)
            Exit Function
        End If
        If mTipoBanco = -1 Then
            CR77Lib.oErr.CR_ExibeErros(1020, "", 16, "Método: BuscaChave", 1)
            Exit Function
        End If

        ' Uses the same five-column filter as single-key MontaSet and the WHERE of the Salva
        ' UPDATE. All three must name the same columns for this check to describe the row that
        ' Salva will write.
        vSQL = "SELECT * FROM DIRF_RRA"
        vSQL = vSQL & " WHERE "
        vSQL = vSQL & " drfCodEmpresa =$[" & mdrfCodEmpresa & "]"
        vSQL = vSQL & " AND drfNroFilial = %" & CStr(mdrfNroFilial)
        vSQL = vSQL & " AND drfCodRetencao =$[" & mdrfCodRetencao & "]"
        vSQL = vSQL & " AND drfIdentificacao =$[" & mdrfIdentificacao & "]"
        vSQL = vSQL & " AND drfNrRRA = %" & CStr(mdrfNrRRA)
        With CR77Lib.oSQL
            ' On a translation failure it jumps to FuncExit with mBuscaChave still False.
            ' oDsetLeitura is still Nothing at that point, so the cleanup skips Close.
            If .CR_Traduz(vSQL, False) Then oDsetLeitura = mCnx.Execute(.CR_SQLGerado) Else Call CR77Lib.oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: BuscaChave", 0) : GoTo FuncExit
        End With
        ' Only the presence of a row matters. Its values are not copied, so BuscaChave never
        ' overwrites what the caller has put in the fields.
        If oDsetLeitura.EOF Then
            mChaveExiste = False
            BuscaChave = False
        Else
            mChaveExiste = True
            BuscaChave = True
        End If
        ' Set last, after mChaveExiste, so a True here always comes with an existence flag from
        ' this same successful query.
        mBuscaChave = True

FuncExit:
        ' The reading recordset is closed on every exit through FuncExit. Unlike mDset, it does
        ' not outlive the call.
        If oDsetLeitura IsNot Nothing AndAlso oDsetLeitura.State <> ADODB.ObjectStateEnum.adStateClosed Then oDsetLeitura.Close()
        oDsetLeitura = Nothing
        Exit Function

Method_Error:
        ' The flag and the result are forced to False even if the query had already run, so a
        ' failure here blocks Salva.
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: BuscaChave", 0)
        mBuscaChave = False
        BuscaChave = False
        Resume FuncExit
    End Function

    ''' <summary>
    ''' Writes the current field values to DIRF_RRA. pModo 1 asks for an insert and any other value
    ''' asks for an update, and the choice is checked against mChaveExiste from the last BuscaChave.
    ''' Retorno ends as 0 after Execute, or 2 on a refusal or error. Neither key flag is updated
    ''' after a write, so BuscaChave should run again before the next Salva to keep the mode check
    ''' accurate.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)
        Dim vSQL As String
        Dim vModoInsert As Short

        On Error GoTo Method_Error
        'inicializa a variavel
        vSQL = ""
        ' If BuscaChave has not completed, error 1024 is shown, Retorno becomes 2 and nothing is
        ' written.
        If Not mBuscaChave Then
            CR77Lib.oErr.CR_ExibeErros(1024, "", 16, "Método: Salva", 1)
            mRetorno = 2
            Exit Sub
        End If

        'se nao existe entao faz insert
        If Not mChaveExiste Then
            ' Decision table: key absent with pModo 1 inserts; key absent with any other pModo
            ' shows error 45; key present with pModo 1 shows error 15; key present with any other
            ' pModo updates. For example, BuscaChave returning True followed by Salva(2) produces
            ' an UPDATE.
            If pModo = 1 Then
                vModoInsert = 1
            Else
                CR77Lib.oErr.CR_ExibeErros(45, "", 16, "Método: Salva", 0)
                mRetorno = 2
                Exit Sub
            End If
        Else
            'ja existe, nao pode incluir
            If pModo = 1 Then
                CR77Lib.oErr.CR_ExibeErros(15, "", 16, "Método: Salva", 0)
                mRetorno = 2
                Exit Sub
            Else
                vModoInsert = 0
            End If

        End If

' The error handler resumes at this label. From here the statement is rebuilt and executed again
' using the vModoInsert already chosen, so the checks above are not repeated.
MontaSQL:
        If vModoInsert = 1 Then
            ' The column list and the VALUES list each hold 128 entries and must stay in the same
            ' order. They are the 13 key and descriptive columns, then fourteen groups of eight,
            ' then drfCodPessoa, drfNroMatrExterno and drfVrPgAdv.
            vSQL = "INSERT INTO DIRF_RRA("
            vSQL = vSQL & "drfCodEmpresa,"
            vSQL = vSQL & "drfNroFilial,"
            vSQL = vSQL & "drfCodRetencao,"
            vSQL = vSQL & "drfTipoPessoa,"
            vSQL = vSQL & "drfIdentificacao,"
            vSQL = vSQL & "drfNomeBenef,"
            vSQL = vSQL & "drfNrRRA,"
            vSQL = vSQL & "drfDeclPagador,"
            vSQL = vSQL & "drfNroProcesso,"
            vSQL = vSQL & "drfIdTpAdv,"
            vSQL = vSQL & "drfInscrAdv,"
            vSQL = vSQL & "drfNomeAdv,"
            vSQL = vSQL & "drfNatureza,"
            vSQL = vSQL & "drfRTRT01,"
            vSQL = vSQL & "drfRTPO01,"
            vSQL = vSQL & "drfRTPA01,"
            vSQL = vSQL & "drfRTIRF01,"
            vSQL = vSQL & "drfRIMOG01,"
            vSQL = vSQL & "drfRIP6501,"
            vSQL = vSQL & "drfDAJUD01,"
            vSQL = vSQL & "drfQTMESES01,"
            vSQL = vSQL & "drfRTRT02,"
            vSQL = vSQL & "drfRTPO02,"
            vSQL = vSQL & "drfRTPA02,"
            vSQL = vSQL & "drfRTIRF02,"
            vSQL = vSQL & "drfRIMOG02,"
            vSQL = vSQL & "drfRIP6502,"
            vSQL = vSQL & "drfDAJUD02,"
            vSQL = vSQL & "drfQTMESES02,"
            vSQL = vSQL & "drfRTRT03,"
            vSQL = vSQL & "drfRTPO03,"
            vSQL = vSQL & "drfRTPA03,"
            vSQL = vSQL & "drfRTIRF03,"
            vSQL = vSQL & "drfRIMOG03,"
            vSQL = vSQL & "drfRIP6503,"
            vSQL = vSQL & "drfDAJUD03,"
            vSQL = vSQL & "drfQTMESES03,"
            vSQL = vSQL & "drfRTRT04,"
            vSQL = vSQL & "drfRTPO04,"
            vSQL = vSQL & "drfRTPA04,"
            vSQL = vSQL & "drfRTIRF04,"
            vSQL = vSQL & "drfRIMOG04,"
            vSQL = vSQL & "drfRIP6504,"
            vSQL = vSQL & "drfDAJUD04,"
            vSQL = vSQL & "drfQTMESES04,"
            vSQL = vSQL & "drfRTRT05,"
            vSQL = vSQL & "drfRTPO05,"
            vSQL = vSQL & "drfRTPA05,"
            vSQL = vSQL & "drfRTIRF05,"
            vSQL = vSQL & "drfRIMOG05,"
            vSQL = vSQL & "drfRIP6505,"
            vSQL = vSQL & "drfDAJUD05,"
            vSQL = vSQL & "drfQTMESES05,"
            vSQL = vSQL & "drfRTRT06,"
            vSQL = vSQL & "drfRTPO06,"
            vSQL = vSQL & "drfRTPA06,"
            vSQL = vSQL & "drfRTIRF06,"
            vSQL = vSQL & "drfRIMOG06,"
            vSQL = vSQL & "drfRIP6506,"
            vSQL = vSQL & "drfDAJUD06,"
            vSQL = vSQL & "drfQTMESES06,"
            vSQL = vSQL & "drfRTRT07,"
            vSQL = vSQL & "drfRTPO07,"
            vSQL = vSQL & "drfRTPA07,"
            vSQL = vSQL & "drfRTIRF07,"
            vSQL = vSQL & "drfRIMOG07,"
            vSQL = vSQL & "drfRIP6507,"
            vSQL = vSQL & "drfDAJUD07,"
            vSQL = vSQL & "drfQTMESES07,"
            vSQL = vSQL & "drfRTRT08,"
            vSQL = vSQL & "drfRTPO08,"
            vSQL = vSQL & "drfRTPA08,"
            vSQL = vSQL & "drfRTIRF08,"
            vSQL = vSQL & "drfRIMOG08,"
            vSQL = vSQL & "drfRIP6508,"
            vSQL = vSQL & "drfDAJUD08,"
            vSQL = vSQL & "drfQTMESES08,"
            vSQL = vSQL & "drfRTRT09,"
            vSQL = vSQL & "drfRTPO09,"
            vSQL = vSQL & "drfRTPA09,"
            vSQL = vSQL & "drfRTIRF09,"
            vSQL = vSQL & "drfRIMOG09,"
            vSQL = vSQL & "drfRIP6509,"
            vSQL = vSQL & "drfDAJUD09,"
            vSQL = vSQL & "drfQTMESES09,"
            vSQL = vSQL & "drfRTRT10,"
            vSQL = vSQL & "drfRTPO10,"
            vSQL = vSQL & "drfRTPA10,"
            vSQL = vSQL & "drfRTIRF10,"
            vSQL = vSQL & "drfRIMOG10,"
            vSQL = vSQL & "drfRIP6510,"
            vSQL = vSQL & "drfDAJUD10,"
            vSQL = vSQL & "drfQTMESES10,"
            vSQL = vSQL & "drfRTRT11,"
            vSQL = vSQL & "drfRTPO11,"
            vSQL = vSQL & "drfRTPA11,"
            vSQL = vSQL & "drfRTIRF11,"
            vSQL = vSQL & "drfRIMOG11,"
            vSQL = vSQL & "drfRIP6511,"
            vSQL = vSQL & "drfDAJUD11,"
            vSQL = vSQL & "drfQTMESES11,"
            vSQL = vSQL & "drfRTRT12,"
            vSQL = vSQL & "drfRTPO12,"
            vSQL = vSQL & "drfRTPA12,"
            vSQL = vSQL & "drfRTIRF12,"
            vSQL = vSQL & "drfRIMOG12,"
            vSQL = vSQL & "drfRIP6512,"
            vSQL = vSQL & "drfDAJUD12,"
            vSQL = vSQL & "drfQTMESES12,"
            vSQL = vSQL & "drfRTRT13,"
            vSQL = vSQL & "drfRTPO13,"
            vSQL = vSQL & "drfRTPA13,"
            vSQL = vSQL & "drfRTIRF13,"
            vSQL = vSQL & "drfRIMOG13,"
            vSQL = vSQL & "drfRIP6513,"
            vSQL = vSQL & "drfDAJUD13,"
            vSQL = vSQL & "drfQTMESES13,"
            vSQL = vSQL & "drfRTRT14,"
            vSQL = vSQL & "drfRTPO14,"
            vSQL = vSQL & "drfRTPA14,"
            vSQL = vSQL & "drfRTIRF14,"
            vSQL = vSQL & "drfRIMOG14,"
            vSQL = vSQL & "drfRIP6514,"
            vSQL = vSQL & "drfDAJUD14,"
            vSQL = vSQL & "drfQTMESES14,"
            vSQL = vSQL & "drfCodPessoa,"
            vSQL = vSQL & "drfNroMatrExterno,"
            vSQL = vSQL & "drfVrPgAdv)"
            vSQL = vSQL & " VALUES ("
            ' Each value carries the type marker CR_Traduz expects. $[...] wraps String fields, %
            ' precedes Short and Integer fields and # precedes every Double, matching the column
            ' at the same position in the list above.
            vSQL = vSQL & "$[" & mdrfCodEmpresa & "],"
            vSQL = vSQL & "%" & CStr(mdrfNroFilial) & ","
            vSQL = vSQL & "$[" & mdrfCodRetencao & "],"
            vSQL = vSQL & "%" & CStr(mdrfTipoPessoa) & ","
            vSQL = vSQL & "$[" & mdrfIdentificacao & "],"
            vSQL = vSQL & "$[" & mdrfNomeBenef & "],"
            vSQL = vSQL & "%" & CStr(mdrfNrRRA) & ","
            vSQL = vSQL & "%" & CStr(mdrfDeclPagador) & ","
            vSQL = vSQL & "$[" & mdrfNroProcesso & "],"
            vSQL = vSQL & "%" & CStr(mdrfIdTpAdv) & ","
            vSQL = vSQL & "$[" & mdrfInscrAdv & "],"
            vSQL = vSQL & "$[" & mdrfNomeAdv & "],"
            vSQL = vSQL & "$[" & mdrfNatureza & "],"
            ' CStr formats a Double with the current culture. Under a culture that uses a comma as
            ' decimal separator, 1234.5 becomes "1234,5", and that text is what follows the #
            ' marker.
            vSQL = vSQL & "#" & CStr(mdrfRTRT01) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO01) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA01) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF01) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG01) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6501) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD01) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES01) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT02) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO02) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA02) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF02) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG02) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6502) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD02) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES02) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT03) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO03) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA03) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF03) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG03) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6503) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD03) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES03) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT04) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO04) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA04) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF04) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG04) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6504) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD04) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES04) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT05) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO05) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA05) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF05) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG05) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6505) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD05) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES05) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT06) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO06) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA06) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF06) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG06) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6506) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD06) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES06) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT07) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO07) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA07) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF07) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG07) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6507) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD07) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES07) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT08) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO08) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA08) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF08) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG08) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6508) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD08) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES08) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT09) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO09) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA09) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF09) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG09) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6509) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD09) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES09) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT10) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO10) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA10) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF10) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG10) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6510) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD10) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES10) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT11) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO11) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA11) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF11) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG11) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6511) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD11) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES11) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT12) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO12) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA12) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF12) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG12) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6512) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD12) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES12) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT13) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO13) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA13) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF13) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG13) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6513) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD13) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES13) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTRT14) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPO14) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTPA14) & ","
            vSQL = vSQL & "#" & CStr(mdrfRTIRF14) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIMOG14) & ","
            vSQL = vSQL & "#" & CStr(mdrfRIP6514) & ","
            vSQL = vSQL & "#" & CStr(mdrfDAJUD14) & ","
            vSQL = vSQL & "#" & CStr(mdrfQTMESES14) & ","
            vSQL = vSQL & "%" & CStr(mdrfCodPessoa) & ","
            vSQL = vSQL & "%" & CStr(mdrfNroMatrExterno) & ","
            vSQL = vSQL & "#" & CStr(mdrfVrPgAdv) & ")"
        Else 'Update
            ' The UPDATE rewrites all 123 non-key columns from the fields. Any field the caller
            ' never set overwrites the stored column with its default. Loading the row first with
            ' single-key MontaSet keeps unchanged columns as they were.
            vSQL = "UPDATE DIRF_RRA SET "
            vSQL = vSQL & "drfTipoPessoa = %" & CStr(mdrfTipoPessoa) & ","
            vSQL = vSQL & "drfNomeBenef =$[" & mdrfNomeBenef & "],"
            vSQL = vSQL & "drfDeclPagador = %" & CStr(mdrfDeclPagador) & ","
            vSQL = vSQL & "drfNroProcesso =$[" & mdrfNroProcesso & "],"
            vSQL = vSQL & "drfIdTpAdv = %" & CStr(mdrfIdTpAdv) & ","
            vSQL = vSQL & "drfInscrAdv =$[" & mdrfInscrAdv & "],"
            vSQL = vSQL & "drfNomeAdv =$[" & mdrfNomeAdv & "],"
            vSQL = vSQL & "drfNatureza =$[" & mdrfNatureza & "],"
            vSQL = vSQL & "drfRTRT01 = #" & CStr(mdrfRTRT01) & ","
            vSQL = vSQL & "drfRTPO01 = #" & CStr(mdrfRTPO01) & ","
            vSQL = vSQL & "drfRTPA01 = #" & CStr(mdrfRTPA01) & ","
            vSQL = vSQL & "drfRTIRF01 = #" & CStr(mdrfRTIRF01) & ","
            vSQL = vSQL & "drfRIMOG01 = #" & CStr(mdrfRIMOG01) & ","
            vSQL = vSQL & "drfRIP6501 = #" & CStr(mdrfRIP6501) & ","
            vSQL = vSQL & "drfDAJUD01 = #" & CStr(mdrfDAJUD01) & ","
            vSQL = vSQL & "drfQTMESES01 = #" & CStr(mdrfQTMESES01) & ","
            vSQL = vSQL & "drfRTRT02 = #" & CStr(mdrfRTRT02) & ","
            vSQL = vSQL & "drfRTPO02 = #" & CStr(mdrfRTPO02) & ","
            vSQL = vSQL & "drfRTPA02 = #" & CStr(mdrfRTPA02) & ","
            vSQL = vSQL & "drfRTIRF02 = #" & CStr(mdrfRTIRF02) & ","
            vSQL = vSQL & "drfRIMOG02 = #" & CStr(mdrfRIMOG02) & ","
            vSQL = vSQL & "drfRIP6502 = #" & CStr(mdrfRIP6502) & ","
            vSQL = vSQL & "drfDAJUD02 = #" & CStr(mdrfDAJUD02) & ","
            vSQL = vSQL & "drfQTMESES02 = #" & CStr(mdrfQTMESES02) & ","
            vSQL = vSQL & "drfRTRT03 = #" & CStr(mdrfRTRT03) & ","
            vSQL = vSQL & "drfRTPO03 = #" & CStr(mdrfRTPO03) & ","
            vSQL = vSQL & "drfRTPA03 = #" & CStr(mdrfRTPA03) & ","
            vSQL = vSQL & "drfRTIRF03 = #" & CStr(mdrfRTIRF03) & ","
            vSQL = vSQL & "drfRIMOG03 = #" & CStr(mdrfRIMOG03) & ","
            vSQL = vSQL & "drfRIP6503 = #" & CStr(mdrfRIP6503) & ","
            vSQL = vSQL & "drfDAJUD03 = #" & CStr(mdrfDAJUD03) & ","
            vSQL = vSQL & "drfQTMESES03 = #" & CStr(mdrfQTMESES03) & ","
            vSQL = vSQL & "drfRTRT04 = #" & CStr(mdrfRTRT04) & ","
            vSQL = vSQL & "drfRTPO04 = #" & CStr(mdrfRTPO04) & ","
            vSQL = vSQL & "drfRTPA04 = #" & CStr(mdrfRTPA04) & ","
            vSQL = vSQL & "drfRTIRF04 = #" & CStr(mdrfRTIRF04) & ","
            vSQL = vSQL & "drfRIMOG04 = #" & CStr(mdrfRIMOG04) & ","
            vSQL = vSQL & "drfRIP6504 = #" & CStr(mdrfRIP6504) & ","
            vSQL = vSQL & "drfDAJUD04 = #" & CStr(mdrfDAJUD04) & ","
            vSQL = vSQL & "drfQTMESES04 = #" & CStr(mdrfQTMESES04) & ","
            vSQL = vSQL & "drfRTRT05 = #" & CStr(mdrfRTRT05) & ","
            vSQL = vSQL & "drfRTPO05 = #" & CStr(mdrfRTPO05) & ","
            vSQL = vSQL & "drfRTPA05 = #" & CStr(mdrfRTPA05) & ","
            vSQL = vSQL & "drfRTIRF05 = #" & CStr(mdrfRTIRF05) & ","
            vSQL = vSQL & "drfRIMOG05 = #" & CStr(mdrfRIMOG05) & ","
            vSQL = vSQL & "drfRIP6505 = #" & CStr(mdrfRIP6505) & ","
            vSQL = vSQL & "drfDAJUD05 = #" & CStr(mdrfDAJUD05) & ","
            vSQL = vSQL & "drfQTMESES05 = #" & CStr(mdrfQTMESES05) & ","
            vSQL = vSQL & "drfRTRT06 = #" & CStr(mdrfRTRT06) & ","
            vSQL = vSQL & "drfRTPO06 = #" & CStr(mdrfRTPO06) & ","
            vSQL = vSQL & "drfRTPA06 = #" & CStr(mdrfRTPA06) & ","
            vSQL = vSQL & "drfRTIRF06 = #" & CStr(mdrfRTIRF06) & ","
            vSQL = vSQL & "drfRIMOG06 = #" & CStr(mdrfRIMOG06) & ","
            vSQL = vSQL & "drfRIP6506 = #" & CStr(mdrfRIP6506) & ","
            vSQL = vSQL & "drfDAJUD06 = #" & CStr(mdrfDAJUD06) & ","
            vSQL = vSQL & "drfQTMESES06 = #" & CStr(mdrfQTMESES06) & ","
            vSQL = vSQL & "drfRTRT07 = #" & CStr(mdrfRTRT07) & ","
            vSQL = vSQL & "drfRTPO07 = #" & CStr(mdrfRTPO07) & ","
            vSQL = vSQL & "drfRTPA07 = #" & CStr(mdrfRTPA07) & ","
            vSQL = vSQL & "drfRTIRF07 = #" & CStr(mdrfRTIRF07) & ","
            vSQL = vSQL & "drfRIMOG07 = #" & CStr(mdrfRIMOG07) & ","
            vSQL = vSQL & "drfRIP6507 = #" & CStr(mdrfRIP6507) & ","
            vSQL = vSQL & "drfDAJUD07 = #" & CStr(mdrfDAJUD07) & ","
            vSQL = vSQL & "drfQTMESES07 = #" & CStr(mdrfQTMESES07) & ","
            vSQL = vSQL & "drfRTRT08 = #" & CStr(mdrfRTRT08) & ","
            vSQL = vSQL & "drfRTPO08 = #" & CStr(mdrfRTPO08) & ","
            vSQL = vSQL & "drfRTPA08 = #" & CStr(mdrfRTPA08) & ","
            vSQL = vSQL & "drfRTIRF08 = #" & CStr(mdrfRTIRF08) & ","
            vSQL = vSQL & "drfRIMOG08 = #" & CStr(mdrfRIMOG08) & ","
            vSQL = vSQL & "drfRIP6508 = #" & CStr(mdrfRIP6508) & ","
            vSQL = vSQL & "drfDAJUD08 = #" & CStr(mdrfDAJUD08) & ","
            vSQL = vSQL & "drfQTMESES08 = #" & CStr(mdrfQTMESES08) & ","
            vSQL = vSQL & "drfRTRT09 = #" & CStr(mdrfRTRT09) & ","
            vSQL = vSQL & "drfRTPO09 = #" & CStr(mdrfRTPO09) & ","
            vSQL = vSQL & "drfRTPA09 = #" & CStr(mdrfRTPA09) & ","
            vSQL = vSQL & "drfRTIRF09 = #" & CStr(mdrfRTIRF09) & ","
            vSQL = vSQL & "drfRIMOG09 = #" & CStr(mdrfRIMOG09) & ","
            vSQL = vSQL & "drfRIP6509 = #" & CStr(mdrfRIP6509) & ","
            vSQL = vSQL & "drfDAJUD09 = #" & CStr(mdrfDAJUD09) & ","
            vSQL = vSQL & "drfQTMESES09 = #" & CStr(mdrfQTMESES09) & ","
            vSQL = vSQL & "drfRTRT10 = #" & CStr(mdrfRTRT10) & ","
            vSQL = vSQL & "drfRTPO10 = #" & CStr(mdrfRTPO10) & ","
            vSQL = vSQL & "drfRTPA10 = #" & CStr(mdrfRTPA10) & ","
            vSQL = vSQL & "drfRTIRF10 = #" & CStr(mdrfRTIRF10) & ","
            vSQL = vSQL & "drfRIMOG10 = #" & CStr(mdrfRIMOG10) & ","
            vSQL = vSQL & "drfRIP6510 = #" & CStr(mdrfRIP6510) & ","
            vSQL = vSQL & "drfDAJUD10 = #" & CStr(mdrfDAJUD10) & ","
            vSQL = vSQL & "drfQTMESES10 = #" & CStr(mdrfQTMESES10) & ","
            vSQL = vSQL & "drfRTRT11 = #" & CStr(mdrfRTRT11) & ","
            vSQL = vSQL & "drfRTPO11 = #" & CStr(mdrfRTPO11) & ","
            vSQL = vSQL & "drfRTPA11 = #" & CStr(mdrfRTPA11) & ","
            vSQL = vSQL & "drfRTIRF11 = #" & CStr(mdrfRTIRF11) & ","
            vSQL = vSQL & "drfRIMOG11 = #" & CStr(mdrfRIMOG11) & ","
            vSQL = vSQL & "drfRIP6511 = #" & CStr(mdrfRIP6511) & ","
            vSQL = vSQL & "drfDAJUD11 = #" & CStr(mdrfDAJUD11) & ","
            vSQL = vSQL & "drfQTMESES11 = #" & CStr(mdrfQTMESES11) & ","
            vSQL = vSQL & "drfRTRT12 = #" & CStr(mdrfRTRT12) & ","
            vSQL = vSQL & "drfRTPO12 = #" & CStr(mdrfRTPO12) & ","
            vSQL = vSQL & "drfRTPA12 = #" & CStr(mdrfRTPA12) & ","
            vSQL = vSQL & "drfRTIRF12 = #" & CStr(mdrfRTIRF12) & ","
            vSQL = vSQL & "drfRIMOG12 = #" & CStr(mdrfRIMOG12) & ","
            vSQL = vSQL & "drfRIP6512 = #" & CStr(mdrfRIP6512) & ","
            vSQL = vSQL & "drfDAJUD12 = #" & CStr(mdrfDAJUD12) & ","
            vSQL = vSQL & "drfQTMESES12 = #" & CStr(mdrfQTMESES12) & ","
            vSQL = vSQL & "drfRTRT13 = #" & CStr(mdrfRTRT13) & ","
            vSQL = vSQL & "drfRTPO13 = #" & CStr(mdrfRTPO13) & ","
            vSQL = vSQL & "drfRTPA13 = #" & CStr(mdrfRTPA13) & ","
            vSQL = vSQL & "drfRTIRF13 = #" & CStr(mdrfRTIRF13) & ","
            vSQL = vSQL & "drfRIMOG13 = #" & CStr(mdrfRIMOG13) & ","
            vSQL = vSQL & "drfRIP6513 = #" & CStr(mdrfRIP6513) & ","
            vSQL = vSQL & "drfDAJUD13 = #" & CStr(mdrfDAJUD13) & ","
            vSQL = vSQL & "drfQTMESES13 = #" & CStr(mdrfQTMESES13) & ","
            vSQL = vSQL & "drfRTRT14 = #" & CStr(mdrfRTRT14) & ","
            vSQL = vSQL & "drfRTPO14 = #" & CStr(mdrfRTPO14) & ","
            vSQL = vSQL & "drfRTPA14 = #" & CStr(mdrfRTPA14) & ","
            vSQL = vSQL & "drfRTIRF14 = #" & CStr(mdrfRTIRF14) & ","
            vSQL = vSQL & "drfRIMOG14 = #" & CStr(mdrfRIMOG14) & ","
            vSQL = vSQL & "drfRIP6514 = #" & CStr(mdrfRIP6514) & ","
            vSQL = vSQL & "drfDAJUD14 = #" & CStr(mdrfDAJUD14) & ","
            vSQL = vSQL & "drfQTMESES14 = #" & CStr(mdrfQTMESES14) & ","
            vSQL = vSQL & "drfCodPessoa = %" & CStr(mdrfCodPessoa) & ","
            vSQL = vSQL & "drfNroMatrExterno = %" & CStr(mdrfNroMatrExterno) & ","
            vSQL = vSQL & "drfVrPgAdv = #" & CStr(mdrfVrPgAdv)
            ' The WHERE matches all five key fields, the same filter BuscaChave used. It therefore
            ' updates the rows matching the key that BuscaChave checked, as long as no key
            ' property changed in between.
            vSQL = vSQL & " WHERE "
            vSQL = vSQL & " drfCodEmpresa =$[" & mdrfCodEmpresa & "]"
            vSQL = vSQL & " AND drfNroFilial = %" & CStr(mdrfNroFilial)
            vSQL = vSQL & " AND drfCodRetencao =$[" & mdrfCodRetencao & "]"
            vSQL = vSQL & " AND drfIdentificacao =$[" & mdrfIdentificacao & "]"
            vSQL = vSQL & " AND drfNrRRA = %" & CStr(mdrfNrRRA)
        End If
        With CR77Lib.oSQL
            ' In ADO, -1 is the unspecified option value, which leaves the provider to work out
            ' the command type. When translation fails, the method exits here with Retorno 2.
            If .CR_Traduz(vSQL, False) Then Call mCnx.Execute(.CR_SQLGerado, , -1) Else Call CR77Lib.oErr.CR_ExibeErros(1019, .CR_MsgErro & vbCrLf & .CR_SQLGerado, 16, "Método: Salva", 0) : mRetorno = 2 : Exit Sub
        End With

        ' Reached only when Execute returned without raising. The number of affected rows is not
        ' checked.
        mRetorno = 0

FuncExit:
        Exit Sub

Method_Error:
        ' When CR_ExibeErros returns 4, Resume MontaSQL rebuilds the statement and runs it again.
        ' Any other result ends with Retorno 2. Each failed retry comes back here, so retrying
        ' continues for as long as 4 keeps being returned.
        If CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: Salva", 0) = 4 Then Resume MontaSQL
        mRetorno = 2
        Resume FuncExit

    End Sub

    ''' <summary>
    ''' Copies the current row of mDset into every field, 128 columns in all, and replaces null
    ''' columns with 0 or an empty string. MontaSet calls it for the first row and LeProximo for
    ''' each later one. Retorno ends as 0 when the copy completes, 1 when there is no current row,
    ''' or 2 on error.
    ''' </summary>
    Private Sub sMoveDados()
        On Error GoTo Method_Error

        ' These guards let MontaSet and LeProximo call this method without checking the recordset
        ' themselves.
        If mDset Is Nothing Then

            mRetorno = 1
            Exit Sub
        End If
        If mDset.EOF Then

            mRetorno = 1
            Exit Sub
        End If
        ' String and Short columns are assigned by implicit conversion. A value outside the Short
        ' range in drfNroFilial, drfTipoPessoa, drfNrRRA, drfDeclPagador or drfIdTpAdv raises an
        ' overflow, which sends control to the handler.
        If IsDBNull(mDset.Fields("drfCodEmpresa").Value) Then
            mdrfCodEmpresa = ""
        Else
            mdrfCodEmpresa = mDset.Fields("drfCodEmpresa").Value
        End If
        If IsDBNull(mDset.Fields("drfNroFilial").Value) Then
            mdrfNroFilial = 0
        Else
            mdrfNroFilial = mDset.Fields("drfNroFilial").Value
        End If
        If IsDBNull(mDset.Fields("drfCodRetencao").Value) Then
            mdrfCodRetencao = ""
        Else
            mdrfCodRetencao = mDset.Fields("drfCodRetencao").Value
        End If
        If IsDBNull(mDset.Fields("drfTipoPessoa").Value) Then
            mdrfTipoPessoa = 0
        Else
            mdrfTipoPessoa = mDset.Fields("drfTipoPessoa").Value
        End If
        If IsDBNull(mDset.Fields("drfIdentificacao").Value) Then
            mdrfIdentificacao = ""
        Else
            mdrfIdentificacao = mDset.Fields("drfIdentificacao").Value
        End If
        If IsDBNull(mDset.Fields("drfNomeBenef").Value) Then
            mdrfNomeBenef = ""
        Else
            mdrfNomeBenef = mDset.Fields("drfNomeBenef").Value
        End If
        If IsDBNull(mDset.Fields("drfNrRRA").Value) Then
            mdrfNrRRA = 0
        Else
            mdrfNrRRA = mDset.Fields("drfNrRRA").Value
        End If
        If IsDBNull(mDset.Fields("drfDeclPagador").Value) Then
            mdrfDeclPagador = 0
        Else
            mdrfDeclPagador = mDset.Fields("drfDeclPagador").Value
        End If
        If IsDBNull(mDset.Fields("drfNroProcesso").Value) Then
            mdrfNroProcesso = ""
        Else
            mdrfNroProcesso = mDset.Fields("drfNroProcesso").Value
        End If
        If IsDBNull(mDset.Fields("drfIdTpAdv").Value) Then
            mdrfIdTpAdv = 0
        Else
            mdrfIdTpAdv = mDset.Fields("drfIdTpAdv").Value
        End If
        If IsDBNull(mDset.Fields("drfInscrAdv").Value) Then
            mdrfInscrAdv = ""
        Else
            mdrfInscrAdv = mDset.Fields("drfInscrAdv").Value
        End If
        If IsDBNull(mDset.Fields("drfNomeAdv").Value) Then
            mdrfNomeAdv = ""
        Else
            mdrfNomeAdv = mDset.Fields("drfNomeAdv").Value
        End If
        If IsDBNull(mDset.Fields("drfNatureza").Value) Then
            mdrfNatureza = ""
        Else
            mdrfNatureza = mDset.Fields("drfNatureza").Value
        End If
        ' Each group value passes through CR77Lib.oLib.CR_fFormataValor before assignment. The
        ' null test comes first, so that call never receives DBNull.
        If IsDBNull(mDset.Fields("drfRTRT01").Value) Then
            mdrfRTRT01 = 0
        Else
            mdrfRTRT01 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT01").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO01").Value) Then
            mdrfRTPO01 = 0
        Else
            mdrfRTPO01 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO01").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA01").Value) Then
            mdrfRTPA01 = 0
        Else
            mdrfRTPA01 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA01").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF01").Value) Then
            mdrfRTIRF01 = 0
        Else
            mdrfRTIRF01 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF01").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG01").Value) Then
            mdrfRIMOG01 = 0
        Else
            mdrfRIMOG01 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG01").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6501").Value) Then
            mdrfRIP6501 = 0
        Else
            mdrfRIP6501 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6501").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD01").Value) Then
            mdrfDAJUD01 = 0
        Else
            mdrfDAJUD01 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD01").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES01").Value) Then
            mdrfQTMESES01 = 0
        Else
            mdrfQTMESES01 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES01").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT02").Value) Then
            mdrfRTRT02 = 0
        Else
            mdrfRTRT02 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT02").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO02").Value) Then
            mdrfRTPO02 = 0
        Else
            mdrfRTPO02 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO02").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA02").Value) Then
            mdrfRTPA02 = 0
        Else
            mdrfRTPA02 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA02").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF02").Value) Then
            mdrfRTIRF02 = 0
        Else
            mdrfRTIRF02 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF02").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG02").Value) Then
            mdrfRIMOG02 = 0
        Else
            mdrfRIMOG02 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG02").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6502").Value) Then
            mdrfRIP6502 = 0
        Else
            mdrfRIP6502 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6502").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD02").Value) Then
            mdrfDAJUD02 = 0
        Else
            mdrfDAJUD02 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD02").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES02").Value) Then
            mdrfQTMESES02 = 0
        Else
            mdrfQTMESES02 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES02").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT03").Value) Then
            mdrfRTRT03 = 0
        Else
            mdrfRTRT03 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT03").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO03").Value) Then
            mdrfRTPO03 = 0
        Else
            mdrfRTPO03 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO03").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA03").Value) Then
            mdrfRTPA03 = 0
        Else
            mdrfRTPA03 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA03").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF03").Value) Then
            mdrfRTIRF03 = 0
        Else
            mdrfRTIRF03 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF03").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG03").Value) Then
            mdrfRIMOG03 = 0
        Else
            mdrfRIMOG03 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG03").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6503").Value) Then
            mdrfRIP6503 = 0
        Else
            mdrfRIP6503 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6503").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD03").Value) Then
            mdrfDAJUD03 = 0
        Else
            mdrfDAJUD03 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD03").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES03").Value) Then
            mdrfQTMESES03 = 0
        Else
            mdrfQTMESES03 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES03").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT04").Value) Then
            mdrfRTRT04 = 0
        Else
            mdrfRTRT04 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT04").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO04").Value) Then
            mdrfRTPO04 = 0
        Else
            mdrfRTPO04 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO04").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA04").Value) Then
            mdrfRTPA04 = 0
        Else
            mdrfRTPA04 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA04").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF04").Value) Then
            mdrfRTIRF04 = 0
        Else
            mdrfRTIRF04 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF04").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG04").Value) Then
            mdrfRIMOG04 = 0
        Else
            mdrfRIMOG04 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG04").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6504").Value) Then
            mdrfRIP6504 = 0
        Else
            mdrfRIP6504 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6504").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD04").Value) Then
            mdrfDAJUD04 = 0
        Else
            mdrfDAJUD04 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD04").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES04").Value) Then
            mdrfQTMESES04 = 0
        Else
            mdrfQTMESES04 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES04").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT05").Value) Then
            mdrfRTRT05 = 0
        Else
            mdrfRTRT05 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT05").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO05").Value) Then
            mdrfRTPO05 = 0
        Else
            mdrfRTPO05 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO05").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA05").Value) Then
            mdrfRTPA05 = 0
        Else
            mdrfRTPA05 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA05").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF05").Value) Then
            mdrfRTIRF05 = 0
        Else
            mdrfRTIRF05 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF05").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG05").Value) Then
            mdrfRIMOG05 = 0
        Else
            mdrfRIMOG05 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG05").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6505").Value) Then
            mdrfRIP6505 = 0
        Else
            mdrfRIP6505 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6505").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD05").Value) Then
            mdrfDAJUD05 = 0
        Else
            mdrfDAJUD05 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD05").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES05").Value) Then
            mdrfQTMESES05 = 0
        Else
            mdrfQTMESES05 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES05").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT06").Value) Then
            mdrfRTRT06 = 0
        Else
            mdrfRTRT06 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT06").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO06").Value) Then
            mdrfRTPO06 = 0
        Else
            mdrfRTPO06 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO06").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA06").Value) Then
            mdrfRTPA06 = 0
        Else
            mdrfRTPA06 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA06").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF06").Value) Then
            mdrfRTIRF06 = 0
        Else
            mdrfRTIRF06 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF06").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG06").Value) Then
            mdrfRIMOG06 = 0
        Else
            mdrfRIMOG06 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG06").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6506").Value) Then
            mdrfRIP6506 = 0
        Else
            mdrfRIP6506 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6506").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD06").Value) Then
            mdrfDAJUD06 = 0
        Else
            mdrfDAJUD06 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD06").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES06").Value) Then
            mdrfQTMESES06 = 0
        Else
            mdrfQTMESES06 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES06").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT07").Value) Then
            mdrfRTRT07 = 0
        Else
            mdrfRTRT07 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT07").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO07").Value) Then
            mdrfRTPO07 = 0
        Else
            mdrfRTPO07 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO07").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA07").Value) Then
            mdrfRTPA07 = 0
        Else
            mdrfRTPA07 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA07").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF07").Value) Then
            mdrfRTIRF07 = 0
        Else
            mdrfRTIRF07 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF07").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG07").Value) Then
            mdrfRIMOG07 = 0
        Else
            mdrfRIMOG07 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG07").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6507").Value) Then
            mdrfRIP6507 = 0
        Else
            mdrfRIP6507 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6507").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD07").Value) Then
            mdrfDAJUD07 = 0
        Else
            mdrfDAJUD07 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD07").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES07").Value) Then
            mdrfQTMESES07 = 0
        Else
            mdrfQTMESES07 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES07").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT08").Value) Then
            mdrfRTRT08 = 0
        Else
            mdrfRTRT08 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT08").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO08").Value) Then
            mdrfRTPO08 = 0
        Else
            mdrfRTPO08 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO08").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA08").Value) Then
            mdrfRTPA08 = 0
        Else
            mdrfRTPA08 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA08").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF08").Value) Then
            mdrfRTIRF08 = 0
        Else
            mdrfRTIRF08 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF08").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG08").Value) Then
            mdrfRIMOG08 = 0
        Else
            mdrfRIMOG08 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG08").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6508").Value) Then
            mdrfRIP6508 = 0
        Else
            mdrfRIP6508 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6508").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD08").Value) Then
            mdrfDAJUD08 = 0
        Else
            mdrfDAJUD08 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD08").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES08").Value) Then
            mdrfQTMESES08 = 0
        Else
            mdrfQTMESES08 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES08").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT09").Value) Then
            mdrfRTRT09 = 0
        Else
            mdrfRTRT09 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT09").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO09").Value) Then
            mdrfRTPO09 = 0
        Else
            mdrfRTPO09 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO09").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA09").Value) Then
            mdrfRTPA09 = 0
        Else
            mdrfRTPA09 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA09").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF09").Value) Then
            mdrfRTIRF09 = 0
        Else
            mdrfRTIRF09 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF09").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG09").Value) Then
            mdrfRIMOG09 = 0
        Else
            mdrfRIMOG09 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG09").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6509").Value) Then
            mdrfRIP6509 = 0
        Else
            mdrfRIP6509 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6509").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD09").Value) Then
            mdrfDAJUD09 = 0
        Else
            mdrfDAJUD09 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD09").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES09").Value) Then
            mdrfQTMESES09 = 0
        Else
            mdrfQTMESES09 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES09").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT10").Value) Then
            mdrfRTRT10 = 0
        Else
            mdrfRTRT10 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT10").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO10").Value) Then
            mdrfRTPO10 = 0
        Else
            mdrfRTPO10 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO10").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA10").Value) Then
            mdrfRTPA10 = 0
        Else
            mdrfRTPA10 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA10").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF10").Value) Then
            mdrfRTIRF10 = 0
        Else
            mdrfRTIRF10 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF10").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG10").Value) Then
            mdrfRIMOG10 = 0
        Else
            mdrfRIMOG10 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG10").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6510").Value) Then
            mdrfRIP6510 = 0
        Else
            mdrfRIP6510 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6510").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD10").Value) Then
            mdrfDAJUD10 = 0
        Else
            mdrfDAJUD10 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD10").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES10").Value) Then
            mdrfQTMESES10 = 0
        Else
            mdrfQTMESES10 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES10").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT11").Value) Then
            mdrfRTRT11 = 0
        Else
            mdrfRTRT11 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT11").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO11").Value) Then
            mdrfRTPO11 = 0
        Else
            mdrfRTPO11 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO11").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA11").Value) Then
            mdrfRTPA11 = 0
        Else
            mdrfRTPA11 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA11").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF11").Value) Then
            mdrfRTIRF11 = 0
        Else
            mdrfRTIRF11 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF11").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG11").Value) Then
            mdrfRIMOG11 = 0
        Else
            mdrfRIMOG11 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG11").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6511").Value) Then
            mdrfRIP6511 = 0
        Else
            mdrfRIP6511 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6511").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD11").Value) Then
            mdrfDAJUD11 = 0
        Else
            mdrfDAJUD11 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD11").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES11").Value) Then
            mdrfQTMESES11 = 0
        Else
            mdrfQTMESES11 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES11").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT12").Value) Then
            mdrfRTRT12 = 0
        Else
            mdrfRTRT12 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT12").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO12").Value) Then
            mdrfRTPO12 = 0
        Else
            mdrfRTPO12 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO12").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA12").Value) Then
            mdrfRTPA12 = 0
        Else
            mdrfRTPA12 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA12").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF12").Value) Then
            mdrfRTIRF12 = 0
        Else
            mdrfRTIRF12 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF12").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG12").Value) Then
            mdrfRIMOG12 = 0
        Else
            mdrfRIMOG12 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG12").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6512").Value) Then
            mdrfRIP6512 = 0
        Else
            mdrfRIP6512 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6512").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD12").Value) Then
            mdrfDAJUD12 = 0
        Else
            mdrfDAJUD12 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD12").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES12").Value) Then
            mdrfQTMESES12 = 0
        Else
            mdrfQTMESES12 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES12").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT13").Value) Then
            mdrfRTRT13 = 0
        Else
            mdrfRTRT13 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT13").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO13").Value) Then
            mdrfRTPO13 = 0
        Else
            mdrfRTPO13 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO13").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA13").Value) Then
            mdrfRTPA13 = 0
        Else
            mdrfRTPA13 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA13").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF13").Value) Then
            mdrfRTIRF13 = 0
        Else
            mdrfRTIRF13 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF13").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG13").Value) Then
            mdrfRIMOG13 = 0
        Else
            mdrfRIMOG13 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG13").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6513").Value) Then
            mdrfRIP6513 = 0
        Else
            mdrfRIP6513 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6513").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD13").Value) Then
            mdrfDAJUD13 = 0
        Else
            mdrfDAJUD13 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD13").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES13").Value) Then
            mdrfQTMESES13 = 0
        Else
            mdrfQTMESES13 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES13").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTRT14").Value) Then
            mdrfRTRT14 = 0
        Else
            mdrfRTRT14 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTRT14").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPO14").Value) Then
            mdrfRTPO14 = 0
        Else
            mdrfRTPO14 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPO14").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTPA14").Value) Then
            mdrfRTPA14 = 0
        Else
            mdrfRTPA14 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA14").Value)

        End If
        If IsDBNull(mDset.Fields("drfRTIRF14").Value) Then
            mdrfRTIRF14 = 0
        Else
            mdrfRTIRF14 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTIRF14").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIMOG14").Value) Then
            mdrfRIMOG14 = 0
        Else
            mdrfRIMOG14 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIMOG14").Value)

        End If
        If IsDBNull(mDset.Fields("drfRIP6514").Value) Then
            mdrfRIP6514 = 0
        Else
            mdrfRIP6514 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRIP6514").Value)

        End If
        If IsDBNull(mDset.Fields("drfDAJUD14").Value) Then
            mdrfDAJUD14 = 0
        Else
            mdrfDAJUD14 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfDAJUD14").Value)

        End If
        If IsDBNull(mDset.Fields("drfQTMESES14").Value) Then
            mdrfQTMESES14 = 0
        Else
            mdrfQTMESES14 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfQTMESES14").Value)

        End If
        ' drfCodPessoa and drfNroMatrExterno are Integer columns, copied by implicit conversion
        ' like the Short ones.
        If IsDBNull(mDset.Fields("drfCodPessoa").Value) Then
            mdrfCodPessoa = 0
        Else
            mdrfCodPessoa = mDset.Fields("drfCodPessoa").Value
        End If
        If IsDBNull(mDset.Fields("drfNroMatrExterno").Value) Then
            mdrfNroMatrExterno = 0
        Else
            mdrfNroMatrExterno = mDset.Fields("drfNroMatrExterno").Value
        End If
        If IsDBNull(mDset.Fields("drfVrPgAdv").Value) Then
            mdrfVrPgAdv = 0
        Else
            ' Unlike the group values, drfVrPgAdv is converted implicitly without
            ' CR_fFormataValor.
            mdrfVrPgAdv = mDset.Fields("drfVrPgAdv").Value
        End If

        ' Reached only after every column has been copied.
        mRetorno = 0

FuncExit:
        Exit Sub

Method_Error:
        ' The message names the method MoveDados. Fields assigned before the failing column keep
        ' their new values and later ones keep the previous row's, so after Retorno 2 the object
        ' can mix two rows.
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MoveDados", 0)
        mRetorno = 2
    End Sub

    ''' <summary>
    ''' Deletes from DIRF_RRA using literal SQL. pModo 1 deletes the rows matching all five key
    ''' fields, and any other pModo deletes every row of the current company. Retorno ends as 0
    ''' after Execute or 2 on error, and the number of deleted rows is not reported. Example:
    ''' company "001" with pModo 0 runs DELETE FROM DIRF_RRA WHERE drfCodEmpresa ='001'.
    ''' </summary>
    Public Sub Exclui(ByVal pModo As Short)
        Dim vSQL As String

        vSQL = ""
        On Error GoTo Method_Error

        vSQL = "DELETE FROM DIRF_RRA"
        vSQL = vSQL & " WHERE "
        ' Quotes are doubled here because this statement does not go through CR_Traduz. Unlike in
        ' CalcNroRegs, "000" is matched as an ordinary company code.
        vSQL = vSQL & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
        If pModo = 1 Then
            vSQL = vSQL & " AND drfNroFilial = " & CStr(mdrfNroFilial)
            vSQL = vSQL & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
            vSQL = vSQL & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
            vSQL = vSQL & " AND drfNrRRA = " & CStr(mdrfNrRRA)
        End If
        ' Neither mCnx nor the database type is checked first. A missing connection raises an
        ' error, which the handler turns into Retorno 2.
        mCnx.Execute(vSQL, , -1)

        mRetorno = 0

FuncExit:
        Exit Sub

Method_Error:
        ' Errors go to CR_TrataErros, as in CalcNroRegs, rather than to CR_ExibeErros.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        mRetorno = 2
    End Sub

    ''' <summary>
    ''' Deletes every row of DIRF_RRA regardless of company or key, and reads no property. Retorno
    ''' is 0 after Execute or 2 on error.
    ''' </summary>
    Public Sub ExcluiGeral()
        Dim vSQL As String

        vSQL = ""
        On Error GoTo Method_Error

        vSQL = "DELETE FROM DIRF_RRA"
        mCnx.Execute(vSQL, , -1)

        mRetorno = 0

FuncExit:
        Exit Sub

Method_Error:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ExcluiGeral")
        mRetorno = 2
    End Sub

    ''' <summary>
    ''' Moves mDset to the next row and loads it. Retorno becomes 1 when there is no recordset or
    ''' the move passes the last row; otherwise sMoveDados sets it. A reading loop calls MontaSet
    ''' once, then reads the properties and calls LeProximo for as long as Retorno is 0.
    ''' </summary>
    Public Sub LeProximo()
        ' Errors in this method are not reported. Errors inside sMoveDados still go to that
        ' method's own handler and set Retorno 2.
        On Error Resume Next
        If mDset Is Nothing Then

            mRetorno = 1
            Exit Sub
        End If
        ' The cursor moves before the EOF check, so the row loaded is the one after the row
        ' MontaSet or the previous LeProximo loaded.
        mDset.MoveNext()
        If mDset.EOF Then

            mRetorno = 1
            Exit Sub
        End If

        sMoveDados()
    End Sub

    ''' <summary>
    ''' Empty hook that New calls as its last step.
    ''' </summary>
    Private Sub Class_Initialize_VB6()

    End Sub


    ''' <summary>
    ''' This closes an open recordset and drops the references to it and the connection. It does
    ''' not close the connection, which stays open for whoever passed it in through BDConexao.
    ''' </summary>
    Private Sub Class_Terminate_VB6()
        ' Errors during Close are ignored, so the references are always dropped.
        On Error Resume Next
        If mDset IsNot Nothing AndAlso mDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mDset.Close()
        mDset = Nothing
        mCnx = Nothing
    End Sub


    ''' <summary>
    ''' Starts both key flags False, so Salva is blocked until BuscaChave runs. mTipoBanco is set to
    ''' -1, so BDClasse has to be written before CalcNroRegs, MontaSet or BuscaChave will run. Every
    ''' String field starts as an empty string. mTotalSet starts False, but setting BDConexao turns
    ''' it to True.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mChaveExiste = False
        mBuscaChave = False
        mCnx = Nothing
        mDset = Nothing
        mTipoBanco = -1
        mdrfCodEmpresa = ""
        mdrfCodRetencao = ""
        mdrfIdentificacao = ""
        mdrfNomeBenef = ""
        mdrfNroProcesso = ""
        mdrfInscrAdv = ""
        mdrfNomeAdv = ""
        mdrfNatureza = ""
        Class_Initialize_VB6()
    End Sub
    ''' <summary>
    ''' Delegates to the protected overload, then suppresses finalization.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Calls Class_Terminate_VB6 whatever the value of disposing. A second call finds mDset already
    ''' Nothing and only clears the references again.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub

End Class
