Partial Friend Class oDirf2011

    ''' <summary>
    ''' Each property from here to DedPrevPriv03 passes its value straight to the matching mdrf
    ''' field and returns it unchanged. There is no rounding, range check or conversion, so a Double
    ''' such as 1234.567 keeps its full precision and a negative amount is accepted as it is. The
    ''' two-digit suffix only chooses the field; in this block the suffixes run 08 to 14, then 05
    ''' and 03.
    ''' </summary>
    Public Property DedPensaoAl08() As Double
        Get
            DedPensaoAl08 = mdrfDedPensaoAl08
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl08 = Value
        End Set
    End Property
    Public Property DedPrevPriv08() As Double
        Get
            DedPrevPriv08 = mdrfDedPrevPriv08
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv08 = Value
        End Set
    End Property
    Public Property DedPrevOfic09() As Double
        Get
            DedPrevOfic09 = mdrfDedPrevOfic09
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevOfic09 = Value
        End Set
    End Property
    Public Property DedPensaoAl09() As Double
        Get
            DedPensaoAl09 = mdrfDedPensaoAl09
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl09 = Value
        End Set
    End Property
    Public Property DedPrevPriv09() As Double
        Get
            DedPrevPriv09 = mdrfDedPrevPriv09
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv09 = Value
        End Set
    End Property
    Public Property DedPrevOfic10() As Double
        Get
            DedPrevOfic10 = mdrfDedPrevOfic10
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevOfic10 = Value
        End Set
    End Property
    Public Property DedPensaoAl10() As Double
        Get
            DedPensaoAl10 = mdrfDedPensaoAl10
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl10 = Value
        End Set
    End Property
    Public Property DedPrevPriv10() As Double
        Get
            DedPrevPriv10 = mdrfDedPrevPriv10
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv10 = Value
        End Set
    End Property
    Public Property DedPrevOfic11() As Double
        Get
            DedPrevOfic11 = mdrfDedPrevOfic11
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevOfic11 = Value
        End Set
    End Property
    Public Property DedPensaoAl11() As Double
        Get
            DedPensaoAl11 = mdrfDedPensaoAl11
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl11 = Value
        End Set
    End Property
    Public Property DedPrevPriv11() As Double
        Get
            DedPrevPriv11 = mdrfDedPrevPriv11
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv11 = Value
        End Set
    End Property
    Public Property DedPrevOfic12() As Double
        Get
            DedPrevOfic12 = mdrfDedPrevOfic12
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevOfic12 = Value
        End Set
    End Property
    Public Property DedPensaoAl12() As Double
        Get
            DedPensaoAl12 = mdrfDedPensaoAl12
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl12 = Value
        End Set
    End Property
    Public Property DedPrevPriv12() As Double
        Get
            DedPrevPriv12 = mdrfDedPrevPriv12
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv12 = Value
        End Set
    End Property
    Public Property DedPrevOfic13() As Double
        Get
            DedPrevOfic13 = mdrfDedPrevOfic13
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevOfic13 = Value
        End Set
    End Property
    Public Property DedPensaoAl13() As Double
        Get
            DedPensaoAl13 = mdrfDedPensaoAl13
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl13 = Value
        End Set
    End Property
    Public Property DedPrevPriv13() As Double
        Get
            DedPrevPriv13 = mdrfDedPrevPriv13
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv13 = Value
        End Set
    End Property
    Public Property DedPrevOfic14() As Double
        Get
            DedPrevOfic14 = mdrfDedPrevOfic14
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevOfic14 = Value
        End Set
    End Property
    Public Property DedPensaoAl14() As Double
        Get
            DedPensaoAl14 = mdrfDedPensaoAl14
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl14 = Value
        End Set
    End Property
    Public Property DedPrevPriv14() As Double
        Get
            DedPrevPriv14 = mdrfDedPrevPriv14
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv14 = Value
        End Set
    End Property
    ''' <summary>
    ''' The 05 and 03 properties are declared after the 14 ones, but declaration order changes
    ''' nothing. Each name is bound to its own field, so DedPrevOfic05 never reads or writes
    ''' mdrfDedPrevOfic03.
    ''' </summary>
    Public Property DedPrevOfic05() As Double
        Get
            DedPrevOfic05 = mdrfDedPrevOfic05
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevOfic05 = Value
        End Set
    End Property
    Public Property DedPensaoAl05() As Double
        Get
            DedPensaoAl05 = mdrfDedPensaoAl05
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl05 = Value
        End Set
    End Property
    Public Property DedPrevPriv05() As Double
        Get
            DedPrevPriv05 = mdrfDedPrevPriv05
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv05 = Value
        End Set
    End Property
    Public Property DedPrevOfic03() As Double
        Get
            DedPrevOfic03 = mdrfDedPrevOfic03
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevOfic03 = Value
        End Set
    End Property
    Public Property DedPensaoAl03() As Double
        Get
            DedPensaoAl03 = mdrfDedPensaoAl03
        End Get
        Set(ByVal Value As Double)
            mdrfDedPensaoAl03 = Value
        End Set
    End Property
    Public Property DedPrevPriv03() As Double
        Get
            DedPrevPriv03 = mdrfDedPrevPriv03
        End Get
        Set(ByVal Value As Double)
            mdrfDedPrevPriv03 = Value
        End Set
    End Property
    ''' <summary>
    ''' The company code means different things in different methods. MontaSet and CalcNroRegs read
    ''' "000" as every company and drop the company filter. BuscaChave and Exclui always filter on
    ''' it, so there "000" matches only rows whose code is literally "000". A Nothing value compares
    ''' unequal to "000", so MontaSet adds the company clause and NovoParametro binds the value as
    ''' an empty string.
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
    ''' Exclui keeps a company filter for any pModo, but this method needs none of the key
    ''' properties, only BD and the schema prefix. TipoBanco is not checked either, so it runs even
    ''' while the type is still -1.
    ''' </summary>
    Public Sub ExcluiGeral()
        Dim SQL As String = ""
        On Error GoTo Trata_Erro
        ' There is no WHERE clause, so this removes every row of the DIRF table for all companies
        ' and branches, whatever the key properties hold. Retorno is 0 afterwards on success and 2
        ' when the statement failed.
        SQL = "DELETE FROM " & mvarBDEsquema & "DIRF"
        ' If BD was never assigned, mvarCn is Nothing and this call raises an error. The handler
        ' below reports it through CR_TrataErros and sets Retorno to 2, and nothing is deleted.
        mvarCn.Execute(SQL)
        mvarRetorno = 0
        Exit Sub
Trata_Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ExcluiGeral")
        mvarRetorno = 2
    End Sub
    ''' <summary>
    ''' The branch is a Short, so it ranges from -32768 to 32767. MontaSet, BuscaChave, Exclui and
    ''' CalcNroRegs all write it into the SQL text as unquoted digits rather than binding it, so a
    ''' value of 7 becomes "drfNroFilial = 7".
    ''' </summary>
    Public Property NroFilial() As Short
        Get
            NroFilial = mdrfNroFilial
        End Get
        Set(ByVal Value As Short)
            mdrfNroFilial = Value
        End Set
    End Property
    ''' <summary>
    ''' The withholding code is one of the four key columns. MontaSet and BuscaChave bind it as a
    ''' varchar parameter. Exclui and CalcNroRegs write it into the text with each single quote
    ''' doubled.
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
    ''' The person type is not part of any WHERE clause in MontaSet, BuscaChave, Exclui or
    ''' CalcNroRegs. Its column appears only in the ORDER BY of a MontaSet listing, between the
    ''' withholding code and the identification.
    ''' </summary>
    Public Property TipoPessoa() As Short
        Get
            TipoPessoa = mdrfTipoPessoa
        End Get
        Set(ByVal Value As Short)
            mdrfTipoPessoa = Value
        End Set
    End Property
    ''' <summary>
    ''' The identification is the last key column. Together with company, branch and withholding
    ''' code it forms the lookup used by keyed MontaSet, BuscaChave and Exclui with pModo 1, and it
    ''' is always compared with "=".
    ''' </summary>
    Public Property Identificacao() As String
        Get
            Identificacao = mdrfIdentificacao
        End Get
        Set(ByVal Value As String)
            mdrfIdentificacao = Value
        End Set
    End Property
    ''' <summary>
    ''' The beneficiary name is held only in the object: no query in MontaSet, BuscaChave, Exclui or
    ''' CalcNroRegs filters or sorts on it. New sets the field to "", so a fresh object returns ""
    ''' rather than Nothing.
    ''' </summary>
    Public Property NomeBenef() As String
        Get
            NomeBenef = mdrfNomeBenef
        End Get
        Set(ByVal Value As String)
            mdrfNomeBenef = Value
        End Set
    End Property
    ''' <summary>
    ''' From here to IR14 the properties come in groups of four per two-digit suffix (Rend, Ded,
    ''' DedDp and IR), with suffixes 01 to 14. Like those above, each stores and returns only its
    ''' own mdrf field. Setting Rend05 leaves Ded05, DedDp05 and IR05 as they were, and no total or
    ''' derived value is kept in step.
    ''' </summary>
    Public Property Rend01() As Double
        Get
            Rend01 = mdrfRend01
        End Get
        Set(ByVal Value As Double)
            mdrfRend01 = Value
        End Set
    End Property
    Public Property Ded01() As Double
        Get
            Ded01 = mdrfDed01
        End Get
        Set(ByVal Value As Double)
            mdrfDed01 = Value
        End Set
    End Property
    Public Property DedDp01() As Double
        Get
            DedDp01 = mdrfDedDp01
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp01 = Value
        End Set
    End Property
    Public Property IR01() As Double
        Get
            IR01 = mdrfIR01
        End Get
        Set(ByVal Value As Double)
            mdrfIR01 = Value
        End Set
    End Property
    Public Property Rend02() As Double
        Get
            Rend02 = mdrfRend02
        End Get
        Set(ByVal Value As Double)
            mdrfRend02 = Value
        End Set
    End Property
    Public Property Ded02() As Double
        Get
            Ded02 = mdrfDed02
        End Get
        Set(ByVal Value As Double)
            mdrfDed02 = Value
        End Set
    End Property
    Public Property DedDp02() As Double
        Get
            DedDp02 = mdrfDedDp02
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp02 = Value
        End Set
    End Property
    Public Property IR02() As Double
        Get
            IR02 = mdrfIR02
        End Get
        Set(ByVal Value As Double)
            mdrfIR02 = Value
        End Set
    End Property
    Public Property Rend03() As Double
        Get
            Rend03 = mdrfRend03
        End Get
        Set(ByVal Value As Double)
            mdrfRend03 = Value
        End Set
    End Property
    Public Property Ded03() As Double
        Get
            Ded03 = mdrfDed03
        End Get
        Set(ByVal Value As Double)
            mdrfDed03 = Value
        End Set
    End Property
    Public Property DedDp03() As Double
        Get
            DedDp03 = mdrfDedDp03
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp03 = Value
        End Set
    End Property
    Public Property IR03() As Double
        Get
            IR03 = mdrfIR03
        End Get
        Set(ByVal Value As Double)
            mdrfIR03 = Value
        End Set
    End Property
    Public Property Rend04() As Double
        Get
            Rend04 = mdrfRend04
        End Get
        Set(ByVal Value As Double)
            mdrfRend04 = Value
        End Set
    End Property
    Public Property Ded04() As Double
        Get
            Ded04 = mdrfDed04
        End Get
        Set(ByVal Value As Double)
            mdrfDed04 = Value
        End Set
    End Property
    Public Property DedDp04() As Double
        Get
            DedDp04 = mdrfDedDp04
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp04 = Value
        End Set
    End Property
    Public Property IR04() As Double
        Get
            IR04 = mdrfIR04
        End Get
        Set(ByVal Value As Double)
            mdrfIR04 = Value
        End Set
    End Property
    Public Property Rend05() As Double
        Get
            Rend05 = mdrfRend05
        End Get
        Set(ByVal Value As Double)
            mdrfRend05 = Value
        End Set
    End Property
    Public Property Ded05() As Double
        Get
            Ded05 = mdrfDed05
        End Get
        Set(ByVal Value As Double)
            mdrfDed05 = Value
        End Set
    End Property
    Public Property DedDp05() As Double
        Get
            DedDp05 = mdrfDedDp05
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp05 = Value
        End Set
    End Property
    Public Property IR05() As Double
        Get
            IR05 = mdrfIR05
        End Get
        Set(ByVal Value As Double)
            mdrfIR05 = Value
        End Set
    End Property
    Public Property Rend06() As Double
        Get
            Rend06 = mdrfRend06
        End Get
        Set(ByVal Value As Double)
            mdrfRend06 = Value
        End Set
    End Property
    Public Property Ded06() As Double
        Get
            Ded06 = mdrfDed06
        End Get
        Set(ByVal Value As Double)
            mdrfDed06 = Value
        End Set
    End Property
    Public Property DedDp06() As Double
        Get
            DedDp06 = mdrfDedDp06
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp06 = Value
        End Set
    End Property
    Public Property IR06() As Double
        Get
            IR06 = mdrfIR06
        End Get
        Set(ByVal Value As Double)
            mdrfIR06 = Value
        End Set
    End Property
    Public Property Rend07() As Double
        Get
            Rend07 = mdrfRend07
        End Get
        Set(ByVal Value As Double)
            mdrfRend07 = Value
        End Set
    End Property
    Public Property Ded07() As Double
        Get
            Ded07 = mdrfDed07
        End Get
        Set(ByVal Value As Double)
            mdrfDed07 = Value
        End Set
    End Property
    Public Property DedDp07() As Double
        Get
            DedDp07 = mdrfDedDp07
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp07 = Value
        End Set
    End Property
    Public Property IR07() As Double
        Get
            IR07 = mdrfIR07
        End Get
        Set(ByVal Value As Double)
            mdrfIR07 = Value
        End Set
    End Property
    Public Property Rend08() As Double
        Get
            Rend08 = mdrfRend08
        End Get
        Set(ByVal Value As Double)
            mdrfRend08 = Value
        End Set
    End Property
    Public Property Ded08() As Double
        Get
            Ded08 = mdrfDed08
        End Get
        Set(ByVal Value As Double)
            mdrfDed08 = Value
        End Set
    End Property
    Public Property DedDp08() As Double
        Get
            DedDp08 = mdrfDedDp08
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp08 = Value
        End Set
    End Property
    Public Property IR08() As Double
        Get
            IR08 = mdrfIR08
        End Get
        Set(ByVal Value As Double)
            mdrfIR08 = Value
        End Set
    End Property
    Public Property Rend09() As Double
        Get
            Rend09 = mdrfRend09
        End Get
        Set(ByVal Value As Double)
            mdrfRend09 = Value
        End Set
    End Property
    Public Property Ded09() As Double
        Get
            Ded09 = mdrfDed09
        End Get
        Set(ByVal Value As Double)
            mdrfDed09 = Value
        End Set
    End Property
    Public Property DedDp09() As Double
        Get
            DedDp09 = mdrfDedDp09
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp09 = Value
        End Set
    End Property
    Public Property IR09() As Double
        Get
            IR09 = mdrfIR09
        End Get
        Set(ByVal Value As Double)
            mdrfIR09 = Value
        End Set
    End Property
    Public Property Rend10() As Double
        Get
            Rend10 = mdrfRend10
        End Get
        Set(ByVal Value As Double)
            mdrfRend10 = Value
        End Set
    End Property
    Public Property Ded10() As Double
        Get
            Ded10 = mdrfDed10
        End Get
        Set(ByVal Value As Double)
            mdrfDed10 = Value
        End Set
    End Property
    Public Property DedDp10() As Double
        Get
            DedDp10 = mdrfDedDp10
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp10 = Value
        End Set
    End Property
    Public Property IR10() As Double
        Get
            IR10 = mdrfIR10
        End Get
        Set(ByVal Value As Double)
            mdrfIR10 = Value
        End Set
    End Property
    Public Property Rend11() As Double
        Get
            Rend11 = mdrfRend11
        End Get
        Set(ByVal Value As Double)
            mdrfRend11 = Value
        End Set
    End Property
    Public Property Ded11() As Double
        Get
            Ded11 = mdrfDed11
        End Get
        Set(ByVal Value As Double)
            mdrfDed11 = Value
        End Set
    End Property
    Public Property DedDp11() As Double
        Get
            DedDp11 = mdrfDedDp11
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp11 = Value
        End Set
    End Property
    Public Property IR11() As Double
        Get
            IR11 = mdrfIR11
        End Get
        Set(ByVal Value As Double)
            mdrfIR11 = Value
        End Set
    End Property
    Public Property Rend12() As Double
        Get
            Rend12 = mdrfRend12
        End Get
        Set(ByVal Value As Double)
            mdrfRend12 = Value
        End Set
    End Property
    Public Property Ded12() As Double
        Get
            Ded12 = mdrfDed12
        End Get
        Set(ByVal Value As Double)
            mdrfDed12 = Value
        End Set
    End Property
    Public Property DedDp12() As Double
        Get
            DedDp12 = mdrfDedDp12
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp12 = Value
        End Set
    End Property
    Public Property IR12() As Double
        Get
            IR12 = mdrfIR12
        End Get
        Set(ByVal Value As Double)
            mdrfIR12 = Value
        End Set
    End Property
    Public Property Rend13() As Double
        Get
            Rend13 = mdrfRend13
        End Get
        Set(ByVal Value As Double)
            mdrfRend13 = Value
        End Set
    End Property
    Public Property Ded13() As Double
        Get
            Ded13 = mdrfDed13
        End Get
        Set(ByVal Value As Double)
            mdrfDed13 = Value
        End Set
    End Property
    Public Property DedDp13() As Double
        Get
            DedDp13 = mdrfDedDp13
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp13 = Value
        End Set
    End Property
    Public Property IR13() As Double
        Get
            IR13 = mdrfIR13
        End Get
        Set(ByVal Value As Double)
            mdrfIR13 = Value
        End Set
    End Property
    Public Property Rend14() As Double
        Get
            Rend14 = mdrfRend14
        End Get
        Set(ByVal Value As Double)
            mdrfRend14 = Value
        End Set
    End Property
    Public Property Ded14() As Double
        Get
            Ded14 = mdrfDed14
        End Get
        Set(ByVal Value As Double)
            mdrfDed14 = Value
        End Set
    End Property
    Public Property DedDp14() As Double
        Get
            DedDp14 = mdrfDedDp14
        End Get
        Set(ByVal Value As Double)
            mdrfDedDp14 = Value
        End Set
    End Property
    Public Property IR14() As Double
        Get
            IR14 = mdrfIR14
        End Get
        Set(ByVal Value As Double)
            mdrfIR14 = Value
        End Set
    End Property
    ''' <summary>
    ''' CodPessoa and NroMatrExterno are Integer pass-throughs. Like TipoPessoa and the amounts,
    ''' neither is used by any WHERE clause in MontaSet, BuscaChave, Exclui or CalcNroRegs.
    ''' </summary>
    Public Property CodPessoa() As Integer
        Get
            CodPessoa = mdrfCodPessoa
        End Get
        Set(ByVal Value As Integer)
            mdrfCodPessoa = Value
        End Set
    End Property
    Public Property NroMatrExterno() As Integer
        Get
            NroMatrExterno = mdrfNroMatrExterno
        End Get
        Set(ByVal Value As Integer)
            mdrfNroMatrExterno = Value
        End Set
    End Property
#Region "Property BD"
    ''' <summary>
    ''' This one connection is shared by MontaSet, BuscaChave, Exclui, ExcluiGeral and CalcNroRegs.
    ''' New starts it as Nothing, and the getter returns the same object that was assigned.
    ''' </summary>
    Public Property BD() As ADODB.Connection
        Get
            BD = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            ' The setter stores the connection without opening it or checking its state, and it
            ' accepts Nothing. Only MontaSet checks for a Nothing connection up front. BuscaChave,
            ' Exclui, ExcluiGeral and CalcNroRegs fail at Execute and end in their error handlers
            ' instead.
            mvarCn = Value
            ' Assigning a connection also switches the object into listing mode, so MontaSet then
            ' returns every row ordered by key. For a single-key read, write TotalSet = False
            ' after setting BD, because writing it before is undone here.
            mvarTotalSet = True
        End Set
    End Property
    ''' <summary>
    ''' Retorno holds 0, 1 or 2 as the methods set it, and no method clears it on entry, so it can
    ''' still show an earlier outcome. BuscaChave never writes it and reports through its return
    ''' value instead. MontaSet writes it directly only on its validation, empty and failure paths.
    ''' </summary>
    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property
#End Region
#Region "Property TotalSet"
    ''' <summary>
    ''' This property is write-only, and it must be written after BD, since assigning BD sets it
    ''' back to True.
    ''' </summary>
    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            ' In this file only MontaSet reads the flag: True gives the ordered listing and False
            ' the keyed read. CalcNroRegs also reads it, counting rows by company alone when True
            ' and by the full key when False. Exclui ignores it.
            mvarTotalSet = Value
        End Set
    End Property
#End Region
#Region "Property TipoBanco"
    Public WriteOnly Property TipoBanco() As Short
        Set(ByVal Value As Short)
            ' MontaSet, BuscaChave and CalcNroRegs only compare the type with -1, the value New
            ' gives it, and refuse to run while it is unchanged. Any other number lets them
            ' continue, and none of them branches on it otherwise. Because the property is
            ' write-only, callers cannot read it back to check it.
            mvarTipoBanco = Value
        End Set
    End Property
#End Region
#Region "Property OrdemSet"
    Public WriteOnly Property OrdemSet() As Short
        Set(ByVal Value As Short)
            mvarOrdemSet = Value
        End Set
    End Property
#End Region
#Region "MontaSet"
    ''' <summary>
    ''' MontaSet has two modes chosen by TotalSet, plus a company shortcut chosen by "000". Take
    ''' CodEmpresa "001", NroFilial 2 and TotalSet False, and leave the schema prefix aside. The
    ''' text becomes SELECT * FROM DIRF WHERE drfCodEmpresa = ? AND drfNroFilial = 2 AND
    ''' drfCodRetencao = ? AND drfIdentificacao = ?, with three bound values. CodEmpresa "000" in
    ''' the same mode drops the company clause and binds only two.
    ''' </summary>
    Public Sub MontaSet()
        Dim SQL As String = ""
        Dim Cmd As ADODB.Command
        ' Validation failures are shown in a message box and return Retorno 2 before On Error is
        ' active, so they never reach CR_TrataErros.
        If mvarCn Is Nothing Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If
        ' The type is checked after the connection, so when both are missing only the connection
        ' message is shown.
        If mvarTipoBanco = -1 Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If
        On Error GoTo Trata_Erro
        ' Any recordset left from a previous call is closed first, so repeated calls do not leave
        ' earlier cursors open on the connection.
        If Not mvarDset Is Nothing Then
            mvarDset.Close()
            ' The old set is cleared before the new query runs. If that query then fails,
            ' LeProximo finds no set and returns 1 instead of walking the old rows.
            mvarDset = Nothing
        End If
        ' A new Command is built on every call, so parameters appended in an earlier call never
        ' carry over to this one.
        Cmd = New ADODB.Command
        ' The connection is attached before any parameter is created, and NovoParametro builds
        ' each parameter from this same command.
        Cmd.ActiveConnection = mvarCn
        ' The schema prefix is joined straight onto the table name, so it has to carry its own
        ' trailing separator. "dbo." yields "dbo.DIRF".
        SQL = "SELECT * FROM " & mvarBDEsquema & "DIRF"
        ' A company code of "000" stands for all companies. No WHERE clause and no company
        ' parameter are added, so the listing covers the whole table.
        If mdrfCodEmpresa <> "000" Then
            SQL = SQL & " WHERE "

            SQL = SQL & " drfCodEmpresa = ?"
            ' ADO binds "?" markers by position, so parameters must be appended in the order their
            ' markers appear in the SQL text. Moving a clause means moving its Append with it.
            Cmd.Parameters.Append(NovoParametro(Cmd, mdrfCodEmpresa))
        End If
        ' In keyed mode the filters narrow the query to one company, branch, retention code and
        ' identification. TipoPessoa is not part of the match, so rows that differ only in it
        ' would all come back.
        If Not mvarTotalSet Then
            ' The branch is a Short, so it is written into the text as digits rather than bound as
            ' a parameter.
            SQL = SQL & If(mdrfCodEmpresa <> "000", " AND", " WHERE") & " drfNroFilial = " & CStr(mdrfNroFilial)
            SQL = SQL & " AND drfCodRetencao = ?"
            Cmd.Parameters.Append(NovoParametro(Cmd, mdrfCodRetencao))
            SQL = SQL & " AND drfIdentificacao = ?"
            Cmd.Parameters.Append(NovoParametro(Cmd, mdrfIdentificacao))
        Else
            ' The listing groups rows by company, branch, retention code, person type and
            ' identification. ASC applies to the last column only, and the others sort ascending
            ' by default.
            SQL = SQL & " ORDER BY drfCodEmpresa, drfNroFilial, drfCodRetencao, drfTipoPessoa, drfIdentificacao ASC"
        End If
        ' The text is assigned only after every clause and parameter is in place, because at
        ' Execute the count of "?" markers must equal the count of appended parameters. That is
        ' two or three in keyed mode and zero or one in listing mode.
        Cmd.CommandText = SQL
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ' The recordset is kept in mvarDset rather than a local because LeProximo walks this same
        ' set, and FechaSetDirf and Dispose close it later.
        mvarDset = Cmd.Execute()
        ' An empty result sets Retorno to 1 and skips sMoveDados, so the properties keep the
        ' values they held before the call.
        If mvarDset.EOF Then
            ' LeProximo also gives 1 past the last row or when no set is open, so callers can
            ' treat an empty listing and an exhausted one the same way.
            mvarRetorno = 1
            Exit Sub
        End If
        ' This is reached only when at least one row came back, and mvarDset is left open after
        ' the call.
        sMoveDados()
        Exit Sub
Trata_Erro:
        ' Retorno 2 here covers failures in Close, in building the command and in Execute. When
        ' Execute itself failed, mvarDset is Nothing, so a following LeProximo returns 1.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2
    End Sub
#End Region
#Region "BuscaChave"
    ''' <summary>
    ''' BuscaChave only answers whether a row with the full key exists, and it ignores TotalSet. It
    ''' loads no fields and never touches mvarDset, so it can run between MontaSet and LeProximo
    ''' without disturbing an open listing.
    ''' </summary>
    Public Function BuscaChave() As Boolean
        Dim RsTemp As ADODB.Recordset
        Dim Cmd As ADODB.Command
        Dim SQL As String = ""
        ' This early exit returns False without touching mvarChaveExiste, mvarBuscaChave or
        ' Retorno, so those keep the outcome of the previous call.
        If mvarTipoBanco = -1 Then
            VBLibrary.VB6Methods.MsgBox6("oDirf:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: BuscaChave")
            Exit Function
        End If
        On Error GoTo Trata_Erro
        Cmd = New ADODB.Command
        ' There is no Nothing check on the connection here, unlike in MontaSet. A missing BD shows
        ' up as an error at Execute and ends in the handler with False.
        Cmd.ActiveConnection = mvarCn
        SQL = "SELECT * FROM " & mvarBDEsquema & "DIRF"
        SQL = SQL & " WHERE "

        ' Unlike MontaSet, the company is always filtered here, so "000" is looked up as a literal
        ' code.
        SQL = SQL & " drfCodEmpresa = ?"
        Cmd.Parameters.Append(NovoParametro(Cmd, mdrfCodEmpresa))
        ' As in MontaSet, the branch goes into the text as digits. With CodEmpresa "001" and
        ' NroFilial 2 the condition reads drfCodEmpresa = ? AND drfNroFilial = 2 AND
        ' drfCodRetencao = ? AND drfIdentificacao = ?, with three values bound in that order.
        SQL = SQL & " AND drfNroFilial = " & CStr(mdrfNroFilial)
        SQL = SQL & " AND drfCodRetencao = ?"
        Cmd.Parameters.Append(NovoParametro(Cmd, mdrfCodRetencao))
        SQL = SQL & " AND drfIdentificacao = ?"
        Cmd.Parameters.Append(NovoParametro(Cmd, mdrfIdentificacao))
        Cmd.CommandText = SQL
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ' Only EOF is tested, so one matching row and several matching rows both give True.
        RsTemp = Cmd.Execute()
        ' The function returns False both when no row matches and when the query fails. Only
        ' mvarBuscaChave tells the two apart, because it is True only after a query that ran.
        If RsTemp.EOF Then
            mvarChaveExiste = False
            BuscaChave = False
        Else
            mvarChaveExiste = True
            BuscaChave = True
        End If
        ' mvarChaveExiste keeps the answer of the last lookup that ran. After an error it keeps
        ' whatever it held before, because the handler does not write it.
        mvarBuscaChave = True
FimBusca:
        ' RsTemp is still Nothing if the failure came before Execute returned, hence the check
        ' before Close.
        If Not RsTemp Is Nothing Then
            RsTemp.Close()
        End If
        RsTemp = Nothing
        Exit Function
Trata_Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaChave")
        mvarBuscaChave = False
        BuscaChave = False
        ' Resuming at FimBusca rather than leaving from the handler closes the recordset on the
        ' error path too and clears the pending error.
        Resume FimBusca
    End Function
#End Region
    ''' <summary>
    ''' NovoParametro only creates the parameter, and the caller must Append it to Cmd in marker
    ''' order. Because the value is bound rather than written into the SQL text, its quotes need no
    ''' doubling, unlike in Exclui and CalcNroRegs. Every value is sent as an adVarChar input, so
    ''' the database compares it as text.
    ''' </summary>
    Private Function NovoParametro(ByVal Cmd As ADODB.Command, ByVal Valor As String) As ADODB.Parameter
        ' A Nothing value is bound as an empty string, so it can match only empty column values,
        ' never NULL ones.
        Dim lcValor As String = If(Valor, "")
        ' The parameter size is the value's own length, with a floor of 1 so an empty value still
        ' gets a positive size. "ABC" is sent with size 3 and "" with size 1.
        NovoParametro = Cmd.CreateParameter(, ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(lcValor)), lcValor)
    End Function
End Class
