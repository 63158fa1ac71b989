' TD 0000
Friend Structure TD_2ManadReg0000
    Implements System.ICloneable
    ''' <summary>
    ''' Each VB6FixedString field has the width noted beside it. The plain String fields (Nome, IE,
    ''' IM) have no width and stay Nothing until assigned, because InitializeUDT skips them. Dim
    ''' fields in a Structure are Public, so any code in the assembly can set them directly.
    ''' </summary>
    Dim REG As VBLibrary.VB6FixedString        'Tamanho = 4
    Dim Nome As String
    Dim CNPJ As VBLibrary.VB6FixedString          'Tamanho = 14
    Dim CPF As VBLibrary.VB6FixedString           'Tamanho = 11
    Dim CEI As VBLibrary.VB6FixedString           'Tamanho = 12
    Dim NIT As VBLibrary.VB6FixedString           'Tamanho = 11
    Dim UF As VBLibrary.VB6FixedString            'Tamanho = 2
    Dim IE As String
    Dim COD_MUN As VBLibrary.VB6FixedString       'Tamanho = 7
    Dim IM As String
    Dim SUFRAMA As VBLibrary.VB6FixedString       'Tamanho = 9
    Dim IND_CENTER As VBLibrary.VB6FixedString    'Tamanho = 1
    Dim DT_INI As VBLibrary.VB6FixedString        'Tamanho = 8
    Dim DT_FIN As VBLibrary.VB6FixedString        'Tamanho = 8
    Dim COD_VER As VBLibrary.VB6FixedString       'Tamanho = 3
    Dim COD_FIN As VBLibrary.VB6FixedString       'Tamanho = 2
    Dim IND_ED As VBLibrary.VB6FixedString        'Tamanho = 1

    ''' <summary>
    ''' VB structures cannot declare a parameterless constructor, so this overload takes a Boolean
    ''' that is never read; True and False both just run InitializeUDT. A value made with the
    ''' default New() or a bare Dim skips that step and leaves every fixed-string field Nothing.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Each fixed-string field gets a new VB6FixedString whose width matches its Tamanho comment,
    ''' for example CNPJ 14 and DT_INI 8. The numbers passed here are the real widths; the trailing
    ''' comments only repeat them. Calling this again on a filled value swaps in new instances and
    ''' discards what those fields held, while the String fields keep their values.
    ''' </summary>
    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        CNPJ = New VBLibrary.VB6FixedString(14)
        CPF = New VBLibrary.VB6FixedString(11)
        CEI = New VBLibrary.VB6FixedString(12)
        NIT = New VBLibrary.VB6FixedString(11)
        UF = New VBLibrary.VB6FixedString(2)
        COD_MUN = New VBLibrary.VB6FixedString(7)
        SUFRAMA = New VBLibrary.VB6FixedString(9)
        IND_CENTER = New VBLibrary.VB6FixedString(1)
        DT_INI = New VBLibrary.VB6FixedString(8)
        DT_FIN = New VBLibrary.VB6FixedString(8)
        COD_VER = New VBLibrary.VB6FixedString(3)
        COD_FIN = New VBLibrary.VB6FixedString(2)
        IND_ED = New VBLibrary.VB6FixedString(1)
    End Sub

    ''' <summary>
    ''' Clone needs InitializeUDT to have run first: every fixed-string field is dereferenced here,
    ''' and any one left Nothing raises NullReferenceException.
    ''' </summary>
    Public Function Clone() As TD_2ManadReg0000
        ' Assigning Me to a local copies the whole structure by value, String fields included.
        ' .NET strings are immutable, so those copies need no further work and only the
        ' fixed-string fields are replaced below.
        Dim b As TD_2ManadReg0000 = Me
        ' The 14 fields created in InitializeUDT are cloned one by one, so the copy gets Clone
        ' results rather than the original's field values. A fixed field added to InitializeUDT
        ' but left out of this list would reach the copy only through the value assignment above.
        b.REG = REG.Clone()
        b.CNPJ = CNPJ.Clone()
        b.CPF = CPF.Clone()
        b.CEI = CEI.Clone()
        b.NIT = NIT.Clone()
        b.UF = UF.Clone()
        b.COD_MUN = COD_MUN.Clone()
        b.SUFRAMA = SUFRAMA.Clone()
        b.IND_CENTER = IND_CENTER.Clone()
        b.DT_INI = DT_INI.Clone()
        b.DT_FIN = DT_FIN.Clone()
        b.COD_VER = COD_VER.Clone()
        b.COD_FIN = COD_FIN.Clone()
        b.IND_ED = IND_ED.Clone()
        Return b
    End Function

    ''' <summary>
    ''' The ICloneable entry point returns the typed copy boxed as Object. A caller holding only the
    ''' interface must unbox it with DirectCast or CType to get a TD_2ManadReg0000 back.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 0000 Fim

' TD 0001
Friend Structure TD_2ManadReg0001
    Implements System.ICloneable
    ''' <summary>
    ''' REG is 4 wide and IND_MOV is a single character; both exist only after InitializeUDT has
    ''' run.
    ''' </summary>
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim IND_MOV As VBLibrary.VB6FixedString        'Tamanho = 1

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        IND_MOV = New VBLibrary.VB6FixedString(1)
    End Sub

    Public Function Clone() As TD_2ManadReg0001
        ' Both fields of this record are fixed-width, so after the value copy each one is replaced
        ' by its Clone result and nothing is carried over by the assignment alone.
        Dim b As TD_2ManadReg0001 = Me
        b.REG = REG.Clone()
        b.IND_MOV = IND_MOV.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 0001 Fim

' TD 0100
Friend Structure TD_2ManadReg0100
    Implements System.ICloneable
    ''' <summary>
    ''' This record mixes fixed fields (REG at 4, the two 8-wide DT_ fields, CNPJ at 14, CPF at 11)
    ''' with free-length Strings (EMP_TEC, Cargo, FONE, Fax, Email). Only the fixed ones are built
    ''' by InitializeUDT and replaced in Clone.
    ''' </summary>
    Dim REG As VBLibrary.VB6FixedString           'Tamanho = 4
    Dim EMP_TEC As String
    Dim Cargo As String
    Dim DT_INI_SERV_INF As VBLibrary.VB6FixedString 'Tamanho = 8
    Dim DT_FIM_SERV_INF As VBLibrary.VB6FixedString 'Tamanho = 8
    Dim CNPJ As VBLibrary.VB6FixedString            'Tamanho = 14
    Dim CPF As VBLibrary.VB6FixedString             'Tamanho = 11
    Dim FONE As String
    Dim Fax As String
    Dim Email As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Five fields are created here, and Clone below handles exactly these five; the five String
    ''' fields start as Nothing.
    ''' </summary>
    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        DT_INI_SERV_INF = New VBLibrary.VB6FixedString(8)
        DT_FIM_SERV_INF = New VBLibrary.VB6FixedString(8)
        CNPJ = New VBLibrary.VB6FixedString(14)
        CPF = New VBLibrary.VB6FixedString(11)
    End Sub

    Public Function Clone() As TD_2ManadReg0100
        Dim b As TD_2ManadReg0100 = Me
        b.REG = REG.Clone()
        b.DT_INI_SERV_INF = DT_INI_SERV_INF.Clone()
        b.DT_FIM_SERV_INF = DT_FIM_SERV_INF.Clone()
        b.CNPJ = CNPJ.Clone()
        b.CPF = CPF.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 0100 Fim

' TD 0990
Friend Structure TD_2ManadReg0990
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString           'Tamanho = 4
    ''' <summary>
    ''' The line count is stored as text, so nothing in this structure checks that it is numeric or
    ''' within any range.
    ''' </summary>
    Dim QTD_LIN_0 As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        ' REG is the only field that needs constructing; QTD_LIN_0 stays Nothing until set.
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_2ManadReg0990
        Dim b As TD_2ManadReg0990 = Me
        ' The returned copy shares only immutable strings with the original, so changing QTD_LIN_0
        ' on one value later leaves the other untouched.
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 0990 Fim

' TD K001
Friend Structure TD_2ManadRegK001
    Implements System.ICloneable
    ''' <summary>
    ''' Same shape as TD_2ManadReg0001: REG plus a one-character IND_MOV, both fixed-width.
    ''' </summary>
    Dim REG As VBLibrary.VB6FixedString           'Tamanho = 4
    Dim IND_MOV As VBLibrary.VB6FixedString       'Tamanho = 1

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        IND_MOV = New VBLibrary.VB6FixedString(1)
    End Sub

    Public Function Clone() As TD_2ManadRegK001
        Dim b As TD_2ManadRegK001 = Me
        b.REG = REG.Clone()
        b.IND_MOV = IND_MOV.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K001 Fim

' TD K050
Friend Structure TD_2ManadRegK050
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString           'Tamanho = 4
    ''' <summary>
    ''' In this layout CNPJCEI is a free-length String, unlike the 14-wide fixed CNPJ in
    ''' TD_ManadRegK150 and its neighbours.
    ''' </summary>
    Dim CNPJCEI As String
    Dim DT_ATUALIZ As VBLibrary.VB6FixedString    'Tamanho = 8
    Dim COD_REG_TRAB As String
    Dim CPF As VBLibrary.VB6FixedString           'Tamanho = 11
    Dim NIT As VBLibrary.VB6FixedString           'Tamanho = 11
    Dim COD_CATEG As VBLibrary.VB6FixedString     'Tamanho = 2
    Dim NOME_TRAB As String
    Dim DT_NASC As VBLibrary.VB6FixedString       'Tamanho = 8
    Dim DT_ADMISSAO As VBLibrary.VB6FixedString   'Tamanho = 8
    Dim DT_DEMISSAO As VBLibrary.VB6FixedString   'Tamanho = 8
    Dim IND_VINC As VBLibrary.VB6FixedString      'Tamanho = 1
    Dim TIPO_ATO_NOM As VBLibrary.VB6FixedString  'Tamanho = 1
    Dim NM_ATO_NOM As String
    Dim DT_ATO_NOM As VBLibrary.VB6FixedString    'Tamanho = 8

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Eleven fixed fields are created: REG at 4, five 8-wide DT_ fields, CPF and NIT at 11,
    ''' COD_CATEG at 2, and IND_VINC and TIPO_ATO_NOM at 1.
    ''' </summary>
    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        DT_ATUALIZ = New VBLibrary.VB6FixedString(8)
        CPF = New VBLibrary.VB6FixedString(11)
        NIT = New VBLibrary.VB6FixedString(11)
        COD_CATEG = New VBLibrary.VB6FixedString(2)
        DT_NASC = New VBLibrary.VB6FixedString(8)
        DT_ADMISSAO = New VBLibrary.VB6FixedString(8)
        DT_DEMISSAO = New VBLibrary.VB6FixedString(8)
        IND_VINC = New VBLibrary.VB6FixedString(1)
        TIPO_ATO_NOM = New VBLibrary.VB6FixedString(1)
        DT_ATO_NOM = New VBLibrary.VB6FixedString(8)
    End Sub

    Public Function Clone() As TD_2ManadRegK050
        ' Clone repeats the eleven fields of InitializeUDT one for one. The four String fields
        ' (CNPJCEI, COD_REG_TRAB, NOME_TRAB, NM_ATO_NOM) come across through the value copy.
        Dim b As TD_2ManadRegK050 = Me
        b.REG = REG.Clone()
        b.DT_ATUALIZ = DT_ATUALIZ.Clone()
        b.CPF = CPF.Clone()
        b.NIT = NIT.Clone()
        b.COD_CATEG = COD_CATEG.Clone()
        b.DT_NASC = DT_NASC.Clone()
        b.DT_ADMISSAO = DT_ADMISSAO.Clone()
        b.DT_DEMISSAO = DT_DEMISSAO.Clone()
        b.IND_VINC = IND_VINC.Clone()
        b.TIPO_ATO_NOM = TIPO_ATO_NOM.Clone()
        b.DT_ATO_NOM = DT_ATO_NOM.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K050 Fim

' TD K100
Friend Structure TD_2ManadRegK100
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' Only REG and DT_INC_ALT have fixed widths; the four code and description fields are
    ''' free-length Strings.
    ''' </summary>
    Dim DT_INC_ALT As VBLibrary.VB6FixedString     'Tamanho = 8
    Dim COD_LTC As String
    Dim CNPJCEI As String
    Dim DESC_LTC As String
    Dim CNPJCEITOM As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        DT_INC_ALT = New VBLibrary.VB6FixedString(8)
    End Sub

    Public Function Clone() As TD_2ManadRegK100
        Dim b As TD_2ManadRegK100 = Me
        b.REG = REG.Clone()
        b.DT_INC_ALT = DT_INC_ALT.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K100 Fim

' TD K150
Friend Structure TD_2ManadRegK150
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim CNPJCEI As String
    Dim DT_ATUALIZ As VBLibrary.VB6FixedString     'Tamanho = 8
    Dim COD_RUBRICA As String
    Dim DESC_RUBRICA As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        DT_ATUALIZ = New VBLibrary.VB6FixedString(8)
    End Sub

    Public Function Clone() As TD_2ManadRegK150
        Dim b As TD_2ManadRegK150 = Me
        b.REG = REG.Clone()
        b.DT_ATUALIZ = DT_ATUALIZ.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K150 Fim

' TD K200
Friend Structure TD_2ManadRegK200
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim DT_ATUALIZ As VBLibrary.VB6FixedString        'Tamanho = 8
    Dim CNPJCEI As String
    Dim COD_RUBRICA As String
    Dim COD_LTC As String
    Dim COD_CCUS As String
    Dim COD_CTA As String

    ''' <summary>
    ''' As in every record here, calling New with any Boolean is what prepares this value for Clone.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        DT_ATUALIZ = New VBLibrary.VB6FixedString(8)
    End Sub

    Public Function Clone() As TD_2ManadRegK200
        Dim b As TD_2ManadRegK200 = Me
        b.REG = REG.Clone()
        b.DT_ATUALIZ = DT_ATUALIZ.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K200 Fim

' TD K250
Friend Structure TD_2ManadRegK250
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim CNPJCEI As String
    Dim IND_FL As VBLibrary.VB6FixedString            'Tamanho = 1
    Dim COD_LTC As String
    Dim COD_REG_TRAB As String
    ''' <summary>
    ''' DT_COMP is 6 wide while DT_PGTO is 8. The widths come from InitializeUDT, not from these
    ''' comments, so changing one means keeping both places in step.
    ''' </summary>
    Dim DT_COMP As VBLibrary.VB6FixedString           'Tamanho = 6
    Dim DT_PGTO As VBLibrary.VB6FixedString           'Tamanho = 8
    ''' <summary>
    ''' COD_CBO is 6 wide in this layout and 7 in TD_ManadRegK250.
    ''' </summary>
    Dim COD_CBO As VBLibrary.VB6FixedString           'Tamanho = 6
    Dim COD_OCORR As VBLibrary.VB6FixedString         'Tamanho = 2
    Dim DESC_CARGO As String
    Dim QTD_DEP_IR As String
    Dim QTD_DEP_SF As String
    ''' <summary>
    ''' Amounts and dependant counts are held as Strings, so this structure does no numeric parsing
    ''' or formatting.
    ''' </summary>
    Dim VL_BASE_IRRF As String
    Dim VL_BASE_PS As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        IND_FL = New VBLibrary.VB6FixedString(1)
        DT_COMP = New VBLibrary.VB6FixedString(6)
        DT_PGTO = New VBLibrary.VB6FixedString(8)
        COD_CBO = New VBLibrary.VB6FixedString(6)
        COD_OCORR = New VBLibrary.VB6FixedString(2)
    End Sub

    ''' <summary>
    ''' Clone covers the same six fields that InitializeUDT sets up: REG, IND_FL, DT_COMP, DT_PGTO,
    ''' COD_CBO and COD_OCORR.
    ''' </summary>
    Public Function Clone() As TD_2ManadRegK250
        Dim b As TD_2ManadRegK250 = Me
        b.REG = REG.Clone()
        b.IND_FL = IND_FL.Clone()
        b.DT_COMP = DT_COMP.Clone()
        b.DT_PGTO = DT_PGTO.Clone()
        b.COD_CBO = COD_CBO.Clone()
        b.COD_OCORR = COD_OCORR.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K250 Fim

' TD K300
Friend Structure TD_2ManadRegK300
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim CNPJCEI As String
    Dim IND_FL As VBLibrary.VB6FixedString            'Tamanho = 1
    Dim COD_LTC As String
    Dim COD_REG_TRAB As String
    Dim DT_COMP As VBLibrary.VB6FixedString           'Tamanho = 6
    Dim COD_RUBRICA As String
    Dim VL_PROV_DESC As String
    ''' <summary>
    ''' IND_PROV_DESC, IND_BASE_IRRF and IND_BASE_PS are each 1 wide, like IND_FL; the amount
    ''' VL_PROV_DESC is a free-length String.
    ''' </summary>
    Dim IND_PROV_DESC As VBLibrary.VB6FixedString     'Tamanho = 1
    Dim IND_BASE_IRRF As VBLibrary.VB6FixedString     'Tamanho = 1
    Dim IND_BASE_PS As VBLibrary.VB6FixedString       'Tamanho = 1

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        IND_FL = New VBLibrary.VB6FixedString(1)
        DT_COMP = New VBLibrary.VB6FixedString(6)
        IND_PROV_DESC = New VBLibrary.VB6FixedString(1)
        IND_BASE_IRRF = New VBLibrary.VB6FixedString(1)
        IND_BASE_PS = New VBLibrary.VB6FixedString(1)
    End Sub

    ''' <summary>
    ''' All six fixed fields from InitializeUDT are cloned here; CNPJCEI, COD_LTC, COD_REG_TRAB,
    ''' COD_RUBRICA and VL_PROV_DESC come across through the value copy.
    ''' </summary>
    Public Function Clone() As TD_2ManadRegK300
        Dim b As TD_2ManadRegK300 = Me
        b.REG = REG.Clone()
        b.IND_FL = IND_FL.Clone()
        b.DT_COMP = DT_COMP.Clone()
        b.IND_PROV_DESC = IND_PROV_DESC.Clone()
        b.IND_BASE_IRRF = IND_BASE_IRRF.Clone()
        b.IND_BASE_PS = IND_BASE_PS.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K300 Fim

' TD K990
Friend Structure TD_2ManadRegK990
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim QTD_LIN_K As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_2ManadRegK990
        Dim b As TD_2ManadRegK990 = Me
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K990 Fim

' TD 9001
Friend Structure TD_2ManadReg9001
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' Unlike the 0001 and K001 records, IND_MOV here is a plain String with no fixed width, so
    ''' InitializeUDT and Clone handle only REG.
    ''' </summary>
    Dim IND_MOV As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_2ManadReg9001
        Dim b As TD_2ManadReg9001 = Me
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 9001 Fim

' TD 9900
Friend Structure TD_2ManadReg9900
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' REG_BLC has the same 4-character width as REG; QTD_REG_BLC is free-length text.
    ''' </summary>
    Dim REG_BLC As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim QTD_REG_BLC As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        REG_BLC = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_2ManadReg9900
        Dim b As TD_2ManadReg9900 = Me
        b.REG = REG.Clone()
        b.REG_BLC = REG_BLC.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 9900 Fim

' TD 9990
Friend Structure TD_2ManadReg9990
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim QTD_LIN_9 As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_2ManadReg9990
        Dim b As TD_2ManadReg9990 = Me
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 9990 Fim

' TD 9999
Friend Structure TD_2ManadReg9999
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' QTD_LIN is text; REG alone is fixed-width and is the only field Clone replaces.
    ''' </summary>
    Dim QTD_LIN As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_2ManadReg9999
        Dim b As TD_2ManadReg9999 = Me
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 9999 Fim
