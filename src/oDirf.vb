Imports ADODB
Imports CR77Lib


'
' Classe para manipular a tabela DIRF
'
Friend Class oDirf
    Implements IDisposable
    ''' <summary>
    ''' Existence result of the last BuscaChave or successful insert, used by Salva to choose between
    ''' INSERT and UPDATE.
    ''' </summary>
    Private mvarChaveExiste As Boolean = False
    ''' <summary>
    ''' True only after a BuscaChave that ran its query; Salva refuses to write while it is False.
    ''' </summary>
    Private mvarBuscaChave As Boolean = False
    Private mvarCn As ADODB.Connection = Nothing
    Private mvarDset As ADODB.Recordset = Nothing
    Private mvarRetorno As Short
    Private mvarTotalSet As Boolean
    Private mvarOrdemSet As Short
    ''' <summary>
    ''' -1 marks "not set yet" and is checked by MontaSet, BuscaChave and CalcNroRegs.
    ''' </summary>
    Private mvarTipoBanco As Short = CType(-1, Short)
    Private mvarBDEsquema As String = ""
    Private mdrfCodEmpresa As String = ""
    Private mdrfNroFilial As Short
    Private mdrfCodRetencao As String = ""
    Private mdrfTipoPessoa As Short
    Private mdrfIdentificacao As String = ""
    Private mdrfNomeBenef As String = ""
    Private mdrfRend01 As Double
    Private mdrfDed01 As Double
    Private mdrfDedDp01 As Double
    Private mdrfIR01 As Double
    Private mdrfRend02 As Double
    Private mdrfDed02 As Double
    Private mdrfDedDp02 As Double
    Private mdrfIR02 As Double
    Private mdrfRend03 As Double
    Private mdrfDed03 As Double
    Private mdrfDedDp03 As Double
    Private mdrfIR03 As Double
    Private mdrfRend04 As Double
    Private mdrfDed04 As Double
    Private mdrfDedDp04 As Double
    Private mdrfIR04 As Double
    Private mdrfRend05 As Double
    Private mdrfDed05 As Double
    Private mdrfDedDp05 As Double
    Private mdrfIR05 As Double
    Private mdrfRend06 As Double
    Private mdrfDed06 As Double
    Private mdrfDedDp06 As Double
    Private mdrfIR06 As Double
    Private mdrfRend07 As Double
    Private mdrfDed07 As Double
    Private mdrfDedDp07 As Double
    Private mdrfIR07 As Double
    Private mdrfRend08 As Double
    Private mdrfDed08 As Double
    Private mdrfDedDp08 As Double
    Private mdrfIR08 As Double
    Private mdrfRend09 As Double
    Private mdrfDed09 As Double
    Private mdrfDedDp09 As Double
    Private mdrfIR09 As Double
    Private mdrfRend10 As Double
    Private mdrfDed10 As Double
    Private mdrfDedDp10 As Double
    Private mdrfIR10 As Double
    Private mdrfRend11 As Double
    Private mdrfDed11 As Double
    Private mdrfDedDp11 As Double
    Private mdrfIR11 As Double
    Private mdrfRend12 As Double
    Private mdrfDed12 As Double
    Private mdrfDedDp12 As Double
    Private mdrfIR12 As Double
    Private mdrfRend13 As Double
    Private mdrfDed13 As Double
    Private mdrfDedDp13 As Double
    Private mdrfIR13 As Double
    Private mdrfRend14 As Double
    Private mdrfDed14 As Double
    Private mdrfDedDp14 As Double
    Private mdrfIR14 As Double
    Private mdrfCodPessoa As Integer
    Private mdrfNroMatrExterno As Integer

    ''' <summary>
    ''' First part of the row key. "000" means all companies in MontaSet and CalcNroRegs only.
    ''' </summary>
    Public Property CodEmpresa() As String
        Get
            CodEmpresa = mdrfCodEmpresa
        End Get
        Set(ByVal Value As String)
            mdrfCodEmpresa = Value
        End Set
    End Property
    ''' <summary>
    ''' Deletes every row of DIRF for all companies, with no filter. Retorno is 0 on success and 2
    ''' on error.
    ''' </summary>
    Public Sub ExcluiGeral()
        Dim vSql As String = ""

        On Error GoTo TrataErro

        vSql = "DELETE FROM " & mvarBDEsquema & "DIRF"

        mvarCn.Execute(vSql)

        mvarRetorno = 0

        Exit Sub
TrataErro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ExcluiGeral")
        mvarRetorno = 2
        Exit Sub

    End Sub
    ''' <summary>
    ''' Second part of the key. It is written into SQL unquoted, as a number.
    ''' </summary>
    Public Property NroFilial() As Short
        Get
            'Property returns the value of the argument.
            'Property Name: NroFilial
            NroFilial = mdrfNroFilial
        End Get
        Set(ByVal Value As Short)
            'Property expects the value of the argument.
            'Property Name: NroFilial
            mdrfNroFilial = Value
        End Set
    End Property
    ''' <summary>
    ''' Third part of the key, compared as quoted text.
    ''' </summary>
    Public Property CodRetencao() As String
        Get
            CodRetencao = mdrfCodRetencao
        End Get
        Set(ByVal Value As String)
            mdrfCodRetencao = Value
        End Set
    End Property
    ''' <summary>
    ''' Not part of the key. Salva's UPDATE overwrites it, and it only affects the order of
    ''' MontaSet.
    ''' </summary>
    Public Property TipoPessoa() As Short
        Get
            'Property returns the value of the argument.
            'Property Name: TipoPessoa
            TipoPessoa = mdrfTipoPessoa
        End Get
        Set(ByVal Value As Short)
            'Property expects the value of the argument.
            'Property Name: TipoPessoa
            mdrfTipoPessoa = Value
        End Set
    End Property
    ''' <summary>
    ''' Last part of the key. Together with CodEmpresa, NroFilial and CodRetencao it identifies one
    ''' row.
    ''' </summary>
    Public Property Identificacao() As String
        Get
            Identificacao = mdrfIdentificacao
        End Get
        Set(ByVal Value As String)
            mdrfIdentificacao = Value
        End Set
    End Property
    Public Property NomeBenef() As String
        Get
            NomeBenef = mdrfNomeBenef
        End Get
        Set(ByVal Value As String)
            mdrfNomeBenef = Value
        End Set
    End Property
    ''' <summary>
    ''' The amounts come in slots 01 to 14, each with Rend, Ded, DedDp and IR. Each property maps to
    ''' the drf column of the same name in the INSERT, the UPDATE and sMoveDados, so a change to one
    ''' slot has to be made in all of them.
    ''' </summary>
    Public Property Rend01() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend01
            Rend01 = mdrfRend01
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend01
            mdrfRend01 = Value
        End Set
    End Property
    Public Property Ded01() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded01
            Ded01 = mdrfDed01
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded01
            mdrfDed01 = Value
        End Set
    End Property
    Public Property DedDp01() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp01
            DedDp01 = mdrfDedDp01
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp01
            mdrfDedDp01 = Value
        End Set
    End Property
    Public Property IR01() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR01
            IR01 = mdrfIR01
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR01
            mdrfIR01 = Value
        End Set
    End Property
    Public Property Rend02() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend02
            Rend02 = mdrfRend02
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend02
            mdrfRend02 = Value
        End Set
    End Property
    Public Property Ded02() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded02
            Ded02 = mdrfDed02
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded02
            mdrfDed02 = Value
        End Set
    End Property
    Public Property DedDp02() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp02
            DedDp02 = mdrfDedDp02
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp02
            mdrfDedDp02 = Value
        End Set
    End Property
    Public Property IR02() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR02
            IR02 = mdrfIR02
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR02
            mdrfIR02 = Value
        End Set
    End Property
    Public Property Rend03() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend03
            Rend03 = mdrfRend03
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend03
            mdrfRend03 = Value
        End Set
    End Property
    Public Property Ded03() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded03
            Ded03 = mdrfDed03
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded03
            mdrfDed03 = Value
        End Set
    End Property
    Public Property DedDp03() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp03
            DedDp03 = mdrfDedDp03
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp03
            mdrfDedDp03 = Value
        End Set
    End Property
    Public Property IR03() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR03
            IR03 = mdrfIR03
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR03
            mdrfIR03 = Value
        End Set
    End Property
    Public Property Rend04() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend04
            Rend04 = mdrfRend04
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend04
            mdrfRend04 = Value
        End Set
    End Property
    Public Property Ded04() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded04
            Ded04 = mdrfDed04
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded04
            mdrfDed04 = Value
        End Set
    End Property
    Public Property DedDp04() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp04
            DedDp04 = mdrfDedDp04
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp04
            mdrfDedDp04 = Value
        End Set
    End Property
    Public Property IR04() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR04
            IR04 = mdrfIR04
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR04
            mdrfIR04 = Value
        End Set
    End Property
    Public Property Rend05() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend05
            Rend05 = mdrfRend05
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend05
            mdrfRend05 = Value
        End Set
    End Property
    Public Property Ded05() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded05
            Ded05 = mdrfDed05
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded05
            mdrfDed05 = Value
        End Set
    End Property
    Public Property DedDp05() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp05
            DedDp05 = mdrfDedDp05
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp05
            mdrfDedDp05 = Value
        End Set
    End Property
    Public Property IR05() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR05
            IR05 = mdrfIR05
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR05
            mdrfIR05 = Value
        End Set
    End Property
    Public Property Rend06() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend06
            Rend06 = mdrfRend06
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend06
            mdrfRend06 = Value
        End Set
    End Property
    Public Property Ded06() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded06
            Ded06 = mdrfDed06
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded06
            mdrfDed06 = Value
        End Set
    End Property
    Public Property DedDp06() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp06
            DedDp06 = mdrfDedDp06
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp06
            mdrfDedDp06 = Value
        End Set
    End Property
    Public Property IR06() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR06
            IR06 = mdrfIR06
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR06
            mdrfIR06 = Value
        End Set
    End Property
    Public Property Rend07() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend07
            Rend07 = mdrfRend07
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend07
            mdrfRend07 = Value
        End Set
    End Property
    Public Property Ded07() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded07
            Ded07 = mdrfDed07
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded07
            mdrfDed07 = Value
        End Set
    End Property
    Public Property DedDp07() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp07
            DedDp07 = mdrfDedDp07
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp07
            mdrfDedDp07 = Value
        End Set
    End Property
    Public Property IR07() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR07
            IR07 = mdrfIR07
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR07
            mdrfIR07 = Value
        End Set
    End Property
    Public Property Rend08() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend08
            Rend08 = mdrfRend08
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend08
            mdrfRend08 = Value
        End Set
    End Property
    Public Property Ded08() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded08
            Ded08 = mdrfDed08
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded08
            mdrfDed08 = Value
        End Set
    End Property
    Public Property DedDp08() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp08
            DedDp08 = mdrfDedDp08
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp08
            mdrfDedDp08 = Value
        End Set
    End Property
    Public Property IR08() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR08
            IR08 = mdrfIR08
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR08
            mdrfIR08 = Value
        End Set
    End Property
    Public Property Rend09() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend09
            Rend09 = mdrfRend09
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend09
            mdrfRend09 = Value
        End Set
    End Property
    Public Property Ded09() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded09
            Ded09 = mdrfDed09
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded09
            mdrfDed09 = Value
        End Set
    End Property
    Public Property DedDp09() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp09
            DedDp09 = mdrfDedDp09
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp09
            mdrfDedDp09 = Value
        End Set
    End Property
    Public Property IR09() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR09
            IR09 = mdrfIR09
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR09
            mdrfIR09 = Value
        End Set
    End Property
    Public Property Rend10() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend10
            Rend10 = mdrfRend10
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend10
            mdrfRend10 = Value
        End Set
    End Property
    Public Property Ded10() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded10
            Ded10 = mdrfDed10
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded10
            mdrfDed10 = Value
        End Set
    End Property
    Public Property DedDp10() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp10
            DedDp10 = mdrfDedDp10
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp10
            mdrfDedDp10 = Value
        End Set
    End Property
    Public Property IR10() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR10
            IR10 = mdrfIR10
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR10
            mdrfIR10 = Value
        End Set
    End Property
    Public Property Rend11() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend11
            Rend11 = mdrfRend11
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend11
            mdrfRend11 = Value
        End Set
    End Property
    Public Property Ded11() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded11
            Ded11 = mdrfDed11
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded11
            mdrfDed11 = Value
        End Set
    End Property
    Public Property DedDp11() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp11
            DedDp11 = mdrfDedDp11
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp11
            mdrfDedDp11 = Value
        End Set
    End Property
    Public Property IR11() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR11
            IR11 = mdrfIR11
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR11
            mdrfIR11 = Value
        End Set
    End Property
    Public Property Rend12() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend12
            Rend12 = mdrfRend12
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend12
            mdrfRend12 = Value
        End Set
    End Property
    Public Property Ded12() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded12
            Ded12 = mdrfDed12
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded12
            mdrfDed12 = Value
        End Set
    End Property
    Public Property DedDp12() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp12
            DedDp12 = mdrfDedDp12
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp12
            mdrfDedDp12 = Value
        End Set
    End Property
    Public Property IR12() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR12
            IR12 = mdrfIR12
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR12
            mdrfIR12 = Value
        End Set
    End Property
    Public Property Rend13() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend13
            Rend13 = mdrfRend13
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend13
            mdrfRend13 = Value
        End Set
    End Property
    Public Property Ded13() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded13
            Ded13 = mdrfDed13
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded13
            mdrfDed13 = Value
        End Set
    End Property
    Public Property DedDp13() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp13
            DedDp13 = mdrfDedDp13
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp13
            mdrfDedDp13 = Value
        End Set
    End Property
    Public Property IR13() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR13
            IR13 = mdrfIR13
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR13
            mdrfIR13 = Value
        End Set
    End Property
    Public Property Rend14() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Rend14
            Rend14 = mdrfRend14
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Rend14
            mdrfRend14 = Value
        End Set
    End Property
    Public Property Ded14() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: Ded14
            Ded14 = mdrfDed14
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: Ded14
            mdrfDed14 = Value
        End Set
    End Property
    Public Property DedDp14() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: DedDp14
            DedDp14 = mdrfDedDp14
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: DedDp14
            mdrfDedDp14 = Value
        End Set
    End Property
    Public Property IR14() As Double
        Get
            'Property returns the value of the argument.
            'Property Name: IR14
            IR14 = mdrfIR14
        End Get
        Set(ByVal Value As Double)
            'Property expects the value of the argument.
            'Property Name: IR14
            mdrfIR14 = Value
        End Set
    End Property
    ''' <summary>
    ''' Not part of the key. It is written by both INSERT and UPDATE and read back as 0 when NULL.
    ''' </summary>
    Public Property CodPessoa() As Integer
        Get
            'Property returns the value of the argument.
            'Property Name: CodPessoa
            CodPessoa = mdrfCodPessoa
        End Get
        Set(ByVal Value As Integer)
            'Property expects the value of the argument.
            'Property Name: CodPessoa
            mdrfCodPessoa = Value
        End Set
    End Property
    Public Property NroMatrExterno() As Integer
        Get
            'Property returns the value of the argument.
            'Property Name: NroMatrExterno
            NroMatrExterno = mdrfNroMatrExterno
        End Get
        Set(ByVal Value As Integer)
            'Property expects the value of the argument.
            'Property Name: NroMatrExterno
            mdrfNroMatrExterno = Value
        End Set
    End Property
    ''' <summary>
    ''' The connection is shared with the caller. This class runs statements on it but never closes
    ''' it.
    ''' </summary>
    Public Property BD() As ADODB.Connection
        'Passa o Banco de Dados para o Objeto'
        Get
            BD = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            mvarCn = Value
            ' Assigning a connection also turns TotalSet on, so MontaSet and CalcNroRegs then
            ' cover the whole table. To look up a single key, set TotalSet to False after BD, not
            ' before, or this line overwrites it.
            mvarTotalSet = True
        End Set
    End Property
    ''' <summary>
    ''' Outcome of the last operation: 0 success, 1 no row or end of set, 2 error, 15 insert refused
    ''' because the row exists, 45 update refused because no row exists.
    ''' </summary>
    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property
    ''' <summary>
    ''' True makes MontaSet and CalcNroRegs read the whole company. False limits them to the current
    ''' key. BD also sets it to True.
    ''' </summary>
    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            mvarTotalSet = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before MontaSet, BuscaChave or CalcNroRegs, which refuse to run while it is
    ''' still -1.
    ''' </summary>
    Public WriteOnly Property TipoBanco() As Short
        Set(ByVal Value As Short)
            mvarTipoBanco = Value
        End Set
    End Property
    Public WriteOnly Property OrdemSet() As Short
        Set(ByVal Value As Short)
            mvarOrdemSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Opens the browse set and loads its first row into the properties. Retorno is 0 when a row
    ''' was loaded, 1 when nothing matched, and 2 on a missing connection, a missing TipoBanco or a
    ''' failed query.
    ''' </summary>
    Public Sub MontaSet()
        Dim vSql As String = ""

        ' This check comes before On Error, so a missing connection produces a message box and
        ' Retorno 2 instead of going to the error handler.
        If mvarCn Is Nothing Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:" & "Banco de Dados não informado!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        'Verifica o Tipo do Banco de Dados'
        If mvarTipoBanco = -1 Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:" & "Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        On Error GoTo TrataErro

        ' Closes any set from an earlier call before the new query replaces it.
        If Not mvarDset Is Nothing Then
            mvarDset.Close()
            mvarDset = Nothing
        End If
        vSql = "SELECT * FROM " & mvarBDEsquema & "DIRF"
        ' CodEmpresa "000" adds no company filter, so MontaSet reads rows of every company.
        ' BuscaChave, Salva and Exclui have no such case and treat "000" as an ordinary code.
        Select Case mdrfCodEmpresa
            Case "000"
                vSql = vSql & " WHERE 1=1"
            Case Else
                vSql = vSql & " WHERE "
                vSql = vSql & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
        End Select
        ' With TotalSet False the three key filters are appended with AND after the company
        ' filter. Together with CodEmpresa they select at most the one row BuscaChave and Salva
        ' address. With TotalSet True the whole company is read in key order instead.
        If mvarTotalSet = False Then
            vSql = vSql & " AND drfNroFilial = " & CStr(mdrfNroFilial)
            vSql = vSql & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
            vSql = vSql & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
        Else
            ' This sort order is the order LeProximo walks. TipoPessoa falls between CodRetencao
            ' and Identificacao even though it is not part of the key.
            vSql = vSql & " ORDER BY drfCodEmpresa, drfNroFilial, drfCodRetencao, drfTipoPessoa, drfIdentificacao ASC"
        End If
        ' The recordset stays open in mvarDset so LeProximo can continue from it. Close it with
        ' FechaSetDirf or Dispose.
        mvarDset = mvarCn.Execute(vSql, , 0)
        ' When nothing matches, the properties keep whatever values they held before the call.
        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If
        ' sMoveDados sets Retorno to 0 on success, which becomes this method's result.
        sMoveDados()

        Exit Sub
TrataErro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub
    End Sub

    ''' <summary>
    ''' Checks whether a row with the full four-part key exists and records the answer for Salva. It
    ''' uses its own recordset, which is closed at sai, so a browse set opened by MontaSet keeps its
    ''' position.
    ''' </summary>
    Public Function BuscaChave() As Boolean

        Dim vSql As String = ""
        Dim vDset As ADODB.Recordset

        'Verifica o Tipo do Banco de Dados'
        If mvarTipoBanco = -1 Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:" & "Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Método: BuscaChave")
            Exit Function
        End If

        On Error GoTo TrataErro

        ' All four key parts are always applied here, with no "000" case and no TotalSet check.
        vSql = "SELECT * FROM " & mvarBDEsquema & "DIRF"
        vSql = vSql & " WHERE "
        vSql = vSql & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
        vSql = vSql & " AND drfNroFilial = " & CStr(mdrfNroFilial)
        vSql = vSql & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
        vSql = vSql & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
        vDset = mvarCn.Execute(vSql, , 0)
        If vDset.EOF Then
            mvarChaveExiste = False
            BuscaChave = False
        Else
            mvarChaveExiste = True
            BuscaChave = True
        End If
        ' Set only after the query ran, which is what allows Salva to proceed.
        mvarBuscaChave = True
sai:
        ' This cleanup runs on both the normal path and the error path, through Resume sai.
        If Not (vDset Is Nothing) Then vDset.Close()
        vDset = Nothing
        Exit Function
TrataErro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaChave")
        ' A failed search blocks Salva until a later BuscaChave succeeds.
        mvarBuscaChave = False
        BuscaChave = False
        Resume sai
    End Function
    ''' <summary>
    ''' Writes the current properties as one DIRF row. The mode and the last BuscaChave result
    ''' decide the action: pModo 1 with no row inserts, pModo 1 with a row gives Retorno 15, any
    ''' other pModo with a row updates, and any other pModo with no row gives Retorno 45. On success
    ''' Retorno is 0; if the statement fails it is 2.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)
        'Não executa Begin/Commit Trans pois a transação é feita verificando o ErrNumber
        Dim vInsere As Short
        Dim vSql As String = ""

        ' Salva relies on mvarChaveExiste from the last BuscaChave or insert. The flag stays set
        ' after a successful search, so if a key property (CodEmpresa, NroFilial, CodRetencao,
        ' Identificacao) changes, call BuscaChave again before Salva.
        If mvarBuscaChave = False Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:" & "Método BuscaChave não executado!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Método: Salva")
            mvarRetorno = 2
            Exit Sub
        End If

        On Error GoTo TrataErro

        'Verifica se ja Existe para poder efetuar um Insert ou Update na tabela'
        If mvarChaveExiste = False Then
            'Só dará um insert se o botão do form for Incluir'
            If pModo = 1 Then
                vInsere = 1
            Else
                mvarRetorno = 45 'Não existe um registro com estes dados
                Exit Sub
            End If
        Else
            'Só dará um update se o botão do Form não for Incluir' 
            If pModo <> 1 Then
                vInsere = 0
            Else
                mvarRetorno = 15 'Já existe um Registro com estes Dados
                Exit Sub
            End If
        End If

        If vInsere = 1 Then
            ' The column list and the VALUES list below must stay in the same order and have the
            ' same length. There are 64 of each: 6 identity columns, 14 slots of 4 amounts (56),
            ' then CodPessoa and NroMatrExterno.
            vSql = "INSERT INTO " & mvarBDEsquema & "DIRF("
            vSql = vSql & "drfCodEmpresa,"
            vSql = vSql & "drfNroFilial,"
            vSql = vSql & "drfCodRetencao,"
            vSql = vSql & "drfTipoPessoa,"
            vSql = vSql & "drfIdentificacao,"
            vSql = vSql & "drfNomeBenef,"
            vSql = vSql & "drfRend01,"
            vSql = vSql & "drfDed01,"
            vSql = vSql & "drfDedDp01,"
            vSql = vSql & "drfIR01,"
            vSql = vSql & "drfRend02,"
            vSql = vSql & "drfDed02,"
            vSql = vSql & "drfDedDp02,"
            vSql = vSql & "drfIR02,"
            vSql = vSql & "drfRend03,"
            vSql = vSql & "drfDed03,"
            vSql = vSql & "drfDedDp03,"
            vSql = vSql & "drfIR03,"
            vSql = vSql & "drfRend04,"
            vSql = vSql & "drfDed04,"
            vSql = vSql & "drfDedDp04,"
            vSql = vSql & "drfIR04,"
            vSql = vSql & "drfRend05,"
            vSql = vSql & "drfDed05,"
            vSql = vSql & "drfDedDp05,"
            vSql = vSql & "drfIR05,"
            vSql = vSql & "drfRend06,"
            vSql = vSql & "drfDed06,"
            vSql = vSql & "drfDedDp06,"
            vSql = vSql & "drfIR06,"
            vSql = vSql & "drfRend07,"
            vSql = vSql & "drfDed07,"
            vSql = vSql & "drfDedDp07,"
            vSql = vSql & "drfIR07,"
            vSql = vSql & "drfRend08,"
            vSql = vSql & "drfDed08,"
            vSql = vSql & "drfDedDp08,"
            vSql = vSql & "drfIR08,"
            vSql = vSql & "drfRend09,"
            vSql = vSql & "drfDed09,"
            vSql = vSql & "drfDedDp09,"
            vSql = vSql & "drfIR09,"
            vSql = vSql & "drfRend10,"
            vSql = vSql & "drfDed10,"
            vSql = vSql & "drfDedDp10,"
            vSql = vSql & "drfIR10,"
            vSql = vSql & "drfRend11,"
            vSql = vSql & "drfDed11,"
            vSql = vSql & "drfDedDp11,"
            vSql = vSql & "drfIR11,"
            vSql = vSql & "drfRend12,"
            vSql = vSql & "drfDed12,"
            vSql = vSql & "drfDedDp12,"
            vSql = vSql & "drfIR12,"
            vSql = vSql & "drfRend13,"
            vSql = vSql & "drfDed13,"
            vSql = vSql & "drfDedDp13,"
            vSql = vSql & "drfIR13,"
            vSql = vSql & "drfRend14,"
            vSql = vSql & "drfDed14,"
            vSql = vSql & "drfDedDp14,"
            vSql = vSql & "drfIR14,"
            vSql = vSql & "drfCodPessoa,"
            vSql = vSql & "drfNroMatrExterno)"
            vSql = vSql & " VALUES ("
            vSql = vSql & "'" & Replace(mdrfCodEmpresa, "'", "''") & "',"
            vSql = vSql & CStr(mdrfNroFilial) & ","
            vSql = vSql & "'" & Replace(mdrfCodRetencao, "'", "''") & "',"
            vSql = vSql & CStr(mdrfTipoPessoa) & ","
            ' Identificacao and NomeBenef pass through oLib.CR_fCheckTexto here. The other text
            ' values are quoted with Replace.
            vSql = vSql & "'" & oLib.CR_fCheckTexto(mdrfIdentificacao) & "',"
            vSql = vSql & "'" & oLib.CR_fCheckTexto(mdrfNomeBenef) & "',"
            ' Every amount is written as the text returned by oLib.CR_DesformatVlr, unquoted.
            ' sMoveDados reads the same columns back through oLib.CR_fFormataValor and CDbl.
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend01) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed01) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp01) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR01) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend02) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed02) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp02) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR02) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend03) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed03) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp03) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR03) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend04) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed04) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp04) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR04) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend05) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed05) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp05) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR05) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend06) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed06) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp06) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR06) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend07) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed07) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp07) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR07) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend08) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed08) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp08) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR08) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend09) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed09) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp09) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR09) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend10) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed10) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp10) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR10) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend11) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed11) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp11) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR11) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend12) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed12) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp12) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR12) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend13) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed13) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp13) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR13) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfRend14) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDed14) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfDedDp14) & ","
            vSql = vSql & oLib.CR_DesformatVlr(mdrfIR14) & ","
            vSql = vSql & CStr(mdrfCodPessoa) & ","
            vSql = vSql & CStr(mdrfNroMatrExterno) & ")"
        Else
            ' The key columns (company, branch, withholding code, identification) appear only in
            ' the WHERE clause, never in SET. To change a key, delete the row with Exclui and
            ' insert it again.
            vSql = "UPDATE " & mvarBDEsquema & "DIRF" & " SET "
            vSql = vSql & "drfTipoPessoa = " & CStr(mdrfTipoPessoa) & ","
            vSql = vSql & "drfNomeBenef ='" & oLib.CR_fCheckTexto(mdrfNomeBenef) & "',"
            vSql = vSql & "drfRend01 = " & oLib.CR_DesformatVlr(mdrfRend01) & ","
            vSql = vSql & "drfDed01 = " & oLib.CR_DesformatVlr(mdrfDed01) & ","
            vSql = vSql & "drfDedDp01 = " & oLib.CR_DesformatVlr(mdrfDedDp01) & ","
            vSql = vSql & "drfIR01 = " & oLib.CR_DesformatVlr(mdrfIR01) & ","
            vSql = vSql & "drfRend02 = " & oLib.CR_DesformatVlr(mdrfRend02) & ","
            vSql = vSql & "drfDed02 = " & oLib.CR_DesformatVlr(mdrfDed02) & ","
            vSql = vSql & "drfDedDp02 = " & oLib.CR_DesformatVlr(mdrfDedDp02) & ","
            vSql = vSql & "drfIR02 = " & oLib.CR_DesformatVlr(mdrfIR02) & ","
            vSql = vSql & "drfRend03 = " & oLib.CR_DesformatVlr(mdrfRend03) & ","
            vSql = vSql & "drfDed03 = " & oLib.CR_DesformatVlr(mdrfDed03) & ","
            vSql = vSql & "drfDedDp03 = " & oLib.CR_DesformatVlr(mdrfDedDp03) & ","
            vSql = vSql & "drfIR03 = " & oLib.CR_DesformatVlr(mdrfIR03) & ","
            vSql = vSql & "drfRend04 = " & oLib.CR_DesformatVlr(mdrfRend04) & ","
            vSql = vSql & "drfDed04 = " & oLib.CR_DesformatVlr(mdrfDed04) & ","
            vSql = vSql & "drfDedDp04 = " & oLib.CR_DesformatVlr(mdrfDedDp04) & ","
            vSql = vSql & "drfIR04 = " & oLib.CR_DesformatVlr(mdrfIR04) & ","
            vSql = vSql & "drfRend05 = " & oLib.CR_DesformatVlr(mdrfRend05) & ","
            vSql = vSql & "drfDed05 = " & oLib.CR_DesformatVlr(mdrfDed05) & ","
            vSql = vSql & "drfDedDp05 = " & oLib.CR_DesformatVlr(mdrfDedDp05) & ","
            vSql = vSql & "drfIR05 = " & oLib.CR_DesformatVlr(mdrfIR05) & ","
            vSql = vSql & "drfRend06 = " & oLib.CR_DesformatVlr(mdrfRend06) & ","
            vSql = vSql & "drfDed06 = " & oLib.CR_DesformatVlr(mdrfDed06) & ","
            vSql = vSql & "drfDedDp06 = " & oLib.CR_DesformatVlr(mdrfDedDp06) & ","
            vSql = vSql & "drfIR06 = " & oLib.CR_DesformatVlr(mdrfIR06) & ","
            vSql = vSql & "drfRend07 = " & oLib.CR_DesformatVlr(mdrfRend07) & ","
            vSql = vSql & "drfDed07 = " & oLib.CR_DesformatVlr(mdrfDed07) & ","
            vSql = vSql & "drfDedDp07 = " & oLib.CR_DesformatVlr(mdrfDedDp07) & ","
            vSql = vSql & "drfIR07 = " & oLib.CR_DesformatVlr(mdrfIR07) & ","
            vSql = vSql & "drfRend08 = " & oLib.CR_DesformatVlr(mdrfRend08) & ","
            vSql = vSql & "drfDed08 = " & oLib.CR_DesformatVlr(mdrfDed08) & ","
            vSql = vSql & "drfDedDp08 = " & oLib.CR_DesformatVlr(mdrfDedDp08) & ","
            vSql = vSql & "drfIR08 = " & oLib.CR_DesformatVlr(mdrfIR08) & ","
            vSql = vSql & "drfRend09 = " & oLib.CR_DesformatVlr(mdrfRend09) & ","
            vSql = vSql & "drfDed09 = " & oLib.CR_DesformatVlr(mdrfDed09) & ","
            vSql = vSql & "drfDedDp09 = " & oLib.CR_DesformatVlr(mdrfDedDp09) & ","
            vSql = vSql & "drfIR09 = " & oLib.CR_DesformatVlr(mdrfIR09) & ","
            vSql = vSql & "drfRend10 = " & oLib.CR_DesformatVlr(mdrfRend10) & ","
            vSql = vSql & "drfDed10 = " & oLib.CR_DesformatVlr(mdrfDed10) & ","
            vSql = vSql & "drfDedDp10 = " & oLib.CR_DesformatVlr(mdrfDedDp10) & ","
            vSql = vSql & "drfIR10 = " & oLib.CR_DesformatVlr(mdrfIR10) & ","
            vSql = vSql & "drfRend11 = " & oLib.CR_DesformatVlr(mdrfRend11) & ","
            vSql = vSql & "drfDed11 = " & oLib.CR_DesformatVlr(mdrfDed11) & ","
            vSql = vSql & "drfDedDp11 = " & oLib.CR_DesformatVlr(mdrfDedDp11) & ","
            vSql = vSql & "drfIR11 = " & oLib.CR_DesformatVlr(mdrfIR11) & ","
            vSql = vSql & "drfRend12 = " & oLib.CR_DesformatVlr(mdrfRend12) & ","
            vSql = vSql & "drfDed12 = " & oLib.CR_DesformatVlr(mdrfDed12) & ","
            vSql = vSql & "drfDedDp12 = " & oLib.CR_DesformatVlr(mdrfDedDp12) & ","
            vSql = vSql & "drfIR12 = " & oLib.CR_DesformatVlr(mdrfIR12) & ","
            vSql = vSql & "drfRend13 = " & oLib.CR_DesformatVlr(mdrfRend13) & ","
            vSql = vSql & "drfDed13 = " & oLib.CR_DesformatVlr(mdrfDed13) & ","
            vSql = vSql & "drfDedDp13 = " & oLib.CR_DesformatVlr(mdrfDedDp13) & ","
            vSql = vSql & "drfIR13 = " & oLib.CR_DesformatVlr(mdrfIR13) & ","
            vSql = vSql & "drfRend14 = " & oLib.CR_DesformatVlr(mdrfRend14) & ","
            vSql = vSql & "drfDed14 = " & oLib.CR_DesformatVlr(mdrfDed14) & ","
            vSql = vSql & "drfDedDp14 = " & oLib.CR_DesformatVlr(mdrfDedDp14) & ","
            vSql = vSql & "drfIR14 = " & oLib.CR_DesformatVlr(mdrfIR14) & ","
            vSql = vSql & "drfCodPessoa = " & CStr(mdrfCodPessoa) & ","
            vSql = vSql & "drfNroMatrExterno = " & CStr(mdrfNroMatrExterno)
            ' This WHERE clause must match the one in BuscaChave, which decided that the row
            ' exists.
            vSql = vSql & " WHERE "
            vSql = vSql & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
            vSql = vSql & " AND drfNroFilial = " & CStr(mdrfNroFilial)
            vSql = vSql & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
            vSql = vSql & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
        End If
        mvarCn.Execute(vSql)
        If vInsere = 1 Then mvarChaveExiste = True
        mvarRetorno = 0
sai:
        Exit Sub
TrataErro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        mvarRetorno = 2
        Resume sai
    End Sub

    ''' <summary>
    ''' Counts the rows MontaSet would read with the same CodEmpresa and TotalSet settings. It
    ''' returns 0 for an empty result, for an unset TipoBanco and after an error, so 0 alone does
    ''' not tell these cases apart.
    ''' </summary>
    Public Function CalcNroRegs() As Integer
        Dim vDset As ADODB.Recordset
        Dim vSql As String = ""

        'Verifica o Tipo do Banco de Dados'
        If mvarTipoBanco = -1 Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:" & "Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Método: CalcNroRegs")
            Exit Function
        End If

        On Error GoTo TrataErro

        vSql = "SELECT Count(*) as C FROM " & mvarBDEsquema & "DIRF"
        ' Same "000" rule as in MontaSet: no company filter is added for that code.
        Select Case mdrfCodEmpresa
            Case "000"
                vSql = vSql & " WHERE 1=1"
            Case Else
                vSql = vSql & " WHERE "
                vSql = vSql & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
        End Select
        If mvarTotalSet = False Then
            vSql = vSql & " AND drfNroFilial = " & CStr(mdrfNroFilial)
            vSql = vSql & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
            vSql = vSql & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
        End If
        vDset = mvarCn.Execute(vSql, , 0)
        If vDset.EOF Then
            CalcNroRegs = 0
        Else
            ' Prefixing "0" turns the count into text before it is converted back to Integer. For
            ' example, a count of 25 becomes "025", which converts to 25.
            CalcNroRegs = 0 & vDset.Fields("c").Value
        End If
sai:
        If Not (vDset Is Nothing) Then vDset.Close()
        vDset = Nothing
        Exit Function
TrataErro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: CalcNroRegs")
        CalcNroRegs = 0
        Resume sai
    End Function
    ''' <summary>
    ''' Copies the current row of mvarDset into the fields. Any NULL column becomes 0 or "", so a
    ''' NULL cannot be told apart from a stored zero or empty text afterwards. Retorno is 1 when
    ''' there is no current row, 0 when the row was loaded, and 2 on error. On error, the fields
    ''' assigned so far keep their new values.
    ''' </summary>
    Private Sub sMoveDados()

        On Error GoTo TrataErro

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        Else
            If mvarDset.EOF Then
                mvarRetorno = 1
                Exit Sub
            End If
        End If

        If IsDBNull(mvarDset.Fields("drfCodEmpresa").Value) Then
            mdrfCodEmpresa = ""
        Else
            mdrfCodEmpresa = mvarDset.Fields("drfCodEmpresa").Value
        End If
        If IsDBNull(mvarDset.Fields("drfNroFilial").Value) Then
            mdrfNroFilial = 0
        Else
            mdrfNroFilial = mvarDset.Fields("drfNroFilial").Value
        End If
        If IsDBNull(mvarDset.Fields("drfCodRetencao").Value) Then
            mdrfCodRetencao = ""
        Else
            mdrfCodRetencao = mvarDset.Fields("drfCodRetencao").Value
        End If
        If IsDBNull(mvarDset.Fields("drfTipoPessoa").Value) Then
            mdrfTipoPessoa = 0
        Else
            mdrfTipoPessoa = mvarDset.Fields("drfTipoPessoa").Value
        End If
        If IsDBNull(mvarDset.Fields("drfIdentificacao").Value) Then
            mdrfIdentificacao = ""
        Else
            mdrfIdentificacao = mvarDset.Fields("drfIdentificacao").Value
        End If
        If IsDBNull(mvarDset.Fields("drfNomeBenef").Value) Then
            mdrfNomeBenef = ""
        Else
            mdrfNomeBenef = mvarDset.Fields("drfNomeBenef").Value
        End If
        If IsDBNull(mvarDset.Fields("drfRend01").Value) Then
            mdrfRend01 = 0
        Else
            ' Amounts read from the database go through oLib.CR_fFormataValor and then CDbl, the
            ' reverse path of the CR_DesformatVlr used in Salva.
            mdrfRend01 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend01").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed01").Value) Then
            mdrfDed01 = 0
        Else
            mdrfDed01 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed01").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp01").Value) Then
            mdrfDedDp01 = 0
        Else
            mdrfDedDp01 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp01").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR01").Value) Then
            mdrfIR01 = 0
        Else
            mdrfIR01 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR01").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend02").Value) Then
            mdrfRend02 = 0
        Else
            mdrfRend02 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend02").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed02").Value) Then
            mdrfDed02 = 0
        Else
            mdrfDed02 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed02").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp02").Value) Then
            mdrfDedDp02 = 0
        Else
            mdrfDedDp02 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp02").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR02").Value) Then
            mdrfIR02 = 0
        Else
            mdrfIR02 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR02").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend03").Value) Then
            mdrfRend03 = 0
        Else
            mdrfRend03 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend03").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed03").Value) Then
            mdrfDed03 = 0
        Else
            mdrfDed03 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed03").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp03").Value) Then
            mdrfDedDp03 = 0
        Else
            mdrfDedDp03 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp03").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR03").Value) Then
            mdrfIR03 = 0
        Else
            mdrfIR03 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR03").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend04").Value) Then
            mdrfRend04 = 0
        Else
            mdrfRend04 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend04").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed04").Value) Then
            mdrfDed04 = 0
        Else
            mdrfDed04 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed04").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp04").Value) Then
            mdrfDedDp04 = 0
        Else
            mdrfDedDp04 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp04").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR04").Value) Then
            mdrfIR04 = 0
        Else
            mdrfIR04 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR04").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend05").Value) Then
            mdrfRend05 = 0
        Else
            mdrfRend05 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend05").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed05").Value) Then
            mdrfDed05 = 0
        Else
            mdrfDed05 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed05").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp05").Value) Then
            mdrfDedDp05 = 0
        Else
            mdrfDedDp05 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp05").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR05").Value) Then
            mdrfIR05 = 0
        Else
            mdrfIR05 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR05").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend06").Value) Then
            mdrfRend06 = 0
        Else
            mdrfRend06 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend06").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed06").Value) Then
            mdrfDed06 = 0
        Else
            mdrfDed06 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed06").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp06").Value) Then
            mdrfDedDp06 = 0
        Else
            mdrfDedDp06 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp06").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR06").Value) Then
            mdrfIR06 = 0
        Else
            mdrfIR06 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR06").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend07").Value) Then
            mdrfRend07 = 0
        Else
            mdrfRend07 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend07").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed07").Value) Then
            mdrfDed07 = 0
        Else
            mdrfDed07 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed07").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp07").Value) Then
            mdrfDedDp07 = 0
        Else
            mdrfDedDp07 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp07").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR07").Value) Then
            mdrfIR07 = 0
        Else
            mdrfIR07 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR07").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend08").Value) Then
            mdrfRend08 = 0
        Else
            mdrfRend08 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend08").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed08").Value) Then
            mdrfDed08 = 0
        Else
            mdrfDed08 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed08").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp08").Value) Then
            mdrfDedDp08 = 0
        Else
            mdrfDedDp08 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp08").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR08").Value) Then
            mdrfIR08 = 0
        Else
            mdrfIR08 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR08").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend09").Value) Then
            mdrfRend09 = 0
        Else
            mdrfRend09 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend09").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed09").Value) Then
            mdrfDed09 = 0
        Else
            mdrfDed09 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed09").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp09").Value) Then
            mdrfDedDp09 = 0
        Else
            mdrfDedDp09 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp09").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR09").Value) Then
            mdrfIR09 = 0
        Else
            mdrfIR09 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR09").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend10").Value) Then
            mdrfRend10 = 0
        Else
            mdrfRend10 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend10").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed10").Value) Then
            mdrfDed10 = 0
        Else
            mdrfDed10 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed10").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp10").Value) Then
            mdrfDedDp10 = 0
        Else
            mdrfDedDp10 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp10").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR10").Value) Then
            mdrfIR10 = 0
        Else
            mdrfIR10 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR10").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend11").Value) Then
            mdrfRend11 = 0
        Else
            mdrfRend11 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend11").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed11").Value) Then
            mdrfDed11 = 0
        Else
            mdrfDed11 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed11").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp11").Value) Then
            mdrfDedDp11 = 0
        Else
            mdrfDedDp11 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp11").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR11").Value) Then
            mdrfIR11 = 0
        Else
            mdrfIR11 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR11").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend12").Value) Then
            mdrfRend12 = 0
        Else
            mdrfRend12 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend12").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed12").Value) Then
            mdrfDed12 = 0
        Else
            mdrfDed12 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed12").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp12").Value) Then
            mdrfDedDp12 = 0
        Else
            mdrfDedDp12 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp12").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR12").Value) Then
            mdrfIR12 = 0
        Else
            mdrfIR12 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR12").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend13").Value) Then
            mdrfRend13 = 0
        Else
            mdrfRend13 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend13").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed13").Value) Then
            mdrfDed13 = 0
        Else
            mdrfDed13 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed13").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp13").Value) Then
            mdrfDedDp13 = 0
        Else
            mdrfDedDp13 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp13").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR13").Value) Then
            mdrfIR13 = 0
        Else
            mdrfIR13 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR13").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfRend14").Value) Then
            mdrfRend14 = 0
        Else
            mdrfRend14 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfRend14").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDed14").Value) Then
            mdrfDed14 = 0
        Else
            mdrfDed14 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDed14").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfDedDp14").Value) Then
            mdrfDedDp14 = 0
        Else
            mdrfDedDp14 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp14").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfIR14").Value) Then
            mdrfIR14 = 0
        Else
            mdrfIR14 = CDbl(oLib.CR_fFormataValor(mvarDset.Fields("drfIR14").Value))
        End If
        If IsDBNull(mvarDset.Fields("drfCodPessoa").Value) Then
            mdrfCodPessoa = 0
        Else
            mdrfCodPessoa = mvarDset.Fields("drfCodPessoa").Value
        End If
        If IsDBNull(mvarDset.Fields("drfNroMatrExterno").Value) Then
            mdrfNroMatrExterno = 0
        Else
            mdrfNroMatrExterno = mvarDset.Fields("drfNroMatrExterno").Value
        End If

        mvarRetorno = 0
        Exit Sub

TrataErro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        mvarRetorno = 2
        Exit Sub

    End Sub
    ''' <summary>
    ''' Releases the browse set opened by MontaSet. Errors while closing are ignored, so this can
    ''' also be called when no set is open.
    ''' </summary>
    Public Sub FechaSetDirf()
        On Error Resume Next
        If Not mvarDset Is Nothing Then
            mvarDset.Close()
            mvarDset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' pModo 1 deletes the single row with the full key. Any other value deletes every row of
    ''' CodEmpresa, across all branches and withholding codes. "000" is matched literally here.
    ''' </summary>
    Public Sub Exclui(ByVal pModo As Short)
        Dim vSql As String = ""

        On Error GoTo TrataErro

        vSql = "DELETE FROM " & mvarBDEsquema & "DIRF"
        vSql = vSql & " WHERE "
        vSql = vSql & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
        ' Only the company filter is certain. The branch, withholding code and identification are
        ' added for pModo 1 only.
        If pModo = 1 Then
            vSql = vSql & " AND drfNroFilial = " & CStr(mdrfNroFilial)
            vSql = vSql & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
            vSql = vSql & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
        End If
        mvarCn.Execute(vSql)
        mvarRetorno = 0
        Exit Sub
TrataErro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        mvarRetorno = 2
        Exit Sub
    End Sub
    ''' <summary>
    ''' Moves to the next row of the set opened by MontaSet and loads it. Retorno 1 means the set
    ''' was never opened or has run out. A caller loops while Retorno is 0.
    ''' </summary>
    Public Sub LeProximo()
        ' Errors here are not reported through oErr or Retorno.
        On Error Resume Next
        If mvarDset Is Nothing Then
            mvarRetorno = 1
        Else
            mvarDset.MoveNext()
            If mvarDset.EOF Then
                mvarRetorno = 1
            Else
                sMoveDados()
            End If
        End If

    End Sub
    Private Sub Class_Initialize_VB6()
    End Sub
    ''' <summary>
    ''' Only the browse set is closed. The connection passed in through BD is left open for its
    ''' owner.
    ''' </summary>
    Private Sub Class_Terminate_VB6()
        On Error Resume Next
        If Not mvarDset Is Nothing Then
            mvarDset.Close()
        End If
        mvarDset = Nothing
    End Sub
    ''' <summary>
    ''' Class_Initialize_VB6 does nothing. The fields keep their declared starting values, including
    ''' TipoBanco -1.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_VB6()
    End Sub
    ''' <summary>
    ''' Runs the same cleanup as FechaSetDirf. The disposing flag is not used.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub
End Class
