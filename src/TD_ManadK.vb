' TD K100
Friend Structure TD_ManadRegK100
    Implements System.ICloneable
    ''' <summary>
    ''' This K100 layout keeps CNPJ as a 14-wide fixed field, whereas TD_2ManadRegK100 stores
    ''' CNPJCEI as a free-length String and adds DT_INC_ALT.
    ''' </summary>
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim COD_LTC As String
    Dim CNPJ As VBLibrary.VB6FixedString              'Tamanho = 14
    Dim DESC_LTC As String

    ''' <summary>
    ''' The Boolean is ignored; this overload is how a value gets its fixed-string fields. A value
    ''' created any other way holds Nothing in them until InitializeUDT is called.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        CNPJ = New VBLibrary.VB6FixedString(14)
    End Sub

    Public Function Clone() As TD_ManadRegK100
        ' The value copy carries COD_LTC and DESC_LTC over as they are. Only REG and CNPJ are
        ' replaced with their own Clone results, and both must be non-Nothing at this point.
        Dim b As TD_ManadRegK100 = Me
        b.REG = REG.Clone()
        b.CNPJ = CNPJ.Clone()
        Return b
    End Function

    ''' <summary>
    ''' Returns the copy boxed as Object for ICloneable callers, who must cast it back to
    ''' TD_ManadRegK100.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K100 Fim

' TD K150
Friend Structure TD_ManadRegK150
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim CNPJ As VBLibrary.VB6FixedString              'Tamanho = 14
    Dim DT_ATUALIZ As VBLibrary.VB6FixedString        'Tamanho = 8
    Dim COD_RUBRICA As String
    Dim DESC_RUBRICA As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' The widths set here (REG 4, CNPJ 14, DT_ATUALIZ 8) are the real limits; the Tamanho comments
    ''' only mirror them.
    ''' </summary>
    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        CNPJ = New VBLibrary.VB6FixedString(14)
        DT_ATUALIZ = New VBLibrary.VB6FixedString(8)
    End Sub

    Public Function Clone() As TD_ManadRegK150
        Dim b As TD_ManadRegK150 = Me
        b.REG = REG.Clone()
        b.CNPJ = CNPJ.Clone()
        b.DT_ATUALIZ = DT_ATUALIZ.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K150 Fim

' TD K200
Friend Structure TD_ManadRegK200
    Implements System.ICloneable
    ''' <summary>
    ''' This K200 layout has no CNPJ field, in contrast with the CNPJCEI and COD_LTC Strings of
    ''' TD_2ManadRegK200.
    ''' </summary>
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim DT_ATUALIZ As VBLibrary.VB6FixedString        'Tamanho = 8
    Dim COD_RUBRICA As String
    Dim COD_CCUS As String
    Dim COD_CTA As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        DT_ATUALIZ = New VBLibrary.VB6FixedString(8)
    End Sub

    Public Function Clone() As TD_ManadRegK200
        Dim b As TD_ManadRegK200 = Me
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
Friend Structure TD_ManadRegK250
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim CNPJ As VBLibrary.VB6FixedString              'Tamanho = 14
    Dim IND_FL As VBLibrary.VB6FixedString            'Tamanho = 1
    Dim COD_LTC As String
    Dim COD_REG_TRAB As String
    Dim DT_COMP As VBLibrary.VB6FixedString           'Tamanho = 6
    Dim DT_PGTO As VBLibrary.VB6FixedString           'Tamanho = 8
    ''' <summary>
    ''' COD_CBO is 7 wide here but 6 in TD_2ManadRegK250, and this layout has no COD_OCORR.
    ''' </summary>
    Dim COD_CBO As VBLibrary.VB6FixedString           'Tamanho = 7
    Dim DESC_CARGO As String
    Dim QTD_DEP_IR As String
    Dim QTD_DEP_SF As String
    Dim VL_BASE_IRRF As String
    Dim VL_BASE_PS As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Six fixed fields are created: REG 4, CNPJ 14, IND_FL 1, DT_COMP 6, DT_PGTO 8 and COD_CBO 7.
    ''' The five description, count and amount Strings start as Nothing.
    ''' </summary>
    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        CNPJ = New VBLibrary.VB6FixedString(14)
        IND_FL = New VBLibrary.VB6FixedString(1)
        DT_COMP = New VBLibrary.VB6FixedString(6)
        DT_PGTO = New VBLibrary.VB6FixedString(8)
        COD_CBO = New VBLibrary.VB6FixedString(7)
    End Sub

    Public Function Clone() As TD_ManadRegK250
        ' Clone mirrors InitializeUDT field for field. A fixed field added to only one of the two
        ' lists would either reach Clone as Nothing or be carried over only by the value copy.
        Dim b As TD_ManadRegK250 = Me
        b.REG = REG.Clone()
        b.CNPJ = CNPJ.Clone()
        b.IND_FL = IND_FL.Clone()
        b.DT_COMP = DT_COMP.Clone()
        b.DT_PGTO = DT_PGTO.Clone()
        b.COD_CBO = COD_CBO.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K250 Fim

' TD K300
Friend Structure TD_ManadRegK300
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    Dim CNPJ As VBLibrary.VB6FixedString              'Tamanho = 14
    Dim IND_FL As VBLibrary.VB6FixedString            'Tamanho = 1
    ''' <summary>
    ''' Unlike TD_2ManadRegK300, there is no COD_LTC here, and CNPJ is fixed at 14 instead of being
    ''' a free-length CNPJCEI.
    ''' </summary>
    Dim COD_REG_TRAB As String
    Dim DT_COMP As VBLibrary.VB6FixedString           'Tamanho = 6
    Dim COD_RUBRICA As String
    Dim VL_PROV_DESC As String
    Dim IND_PROV_DESC As VBLibrary.VB6FixedString     'Tamanho = 1
    Dim IND_BASE_IRRF As VBLibrary.VB6FixedString     'Tamanho = 1
    Dim IND_BASE_PS As VBLibrary.VB6FixedString       'Tamanho = 1

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Seven fixed fields are created, four of them single-character indicators: IND_FL,
    ''' IND_PROV_DESC, IND_BASE_IRRF and IND_BASE_PS.
    ''' </summary>
    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        CNPJ = New VBLibrary.VB6FixedString(14)
        IND_FL = New VBLibrary.VB6FixedString(1)
        DT_COMP = New VBLibrary.VB6FixedString(6)
        IND_PROV_DESC = New VBLibrary.VB6FixedString(1)
        IND_BASE_IRRF = New VBLibrary.VB6FixedString(1)
        IND_BASE_PS = New VBLibrary.VB6FixedString(1)
    End Sub

    Public Function Clone() As TD_ManadRegK300
        ' All seven fields from InitializeUDT are cloned; VL_PROV_DESC, COD_RUBRICA and
        ' COD_REG_TRAB come across with the value copy.
        Dim b As TD_ManadRegK300 = Me
        b.REG = REG.Clone()
        b.CNPJ = CNPJ.Clone()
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
Friend Structure TD_ManadRegK990
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' QTD_LIN_K is text, and InitializeUDT prepares only REG.
    ''' </summary>
    Dim QTD_LIN_K As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_ManadRegK990
        Dim b As TD_ManadRegK990 = Me
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD K990 Fim

' TD 9000
Friend Structure TD_ManadReg9000
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' IND_MOV is free-length text in this record, so REG is the only field to build and clone.
    ''' </summary>
    Dim IND_MOV As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_ManadReg9000
        Dim b As TD_ManadReg9000 = Me
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 9000 Fim

' TD 9900
Friend Structure TD_ManadReg9900
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' REG_BLC shares the 4-character width of REG; QTD_REG_BLC is unconstrained text.
    ''' </summary>
    Dim REG_BLC As VBLibrary.VB6FixedString        'Tamanho = 4
    Dim QTD_REG_BLC As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
        REG_BLC = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_ManadReg9900
        Dim b As TD_ManadReg9900 = Me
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
Friend Structure TD_ManadReg9990
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' As with the other QTD_ fields, the count is a String with no numeric check here.
    ''' </summary>
    Dim QTD_LIN_9 As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_ManadReg9990
        Dim b As TD_ManadReg9990 = Me
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 9990 Fim

' TD 9999
Friend Structure TD_ManadReg9999
    Implements System.ICloneable
    Dim REG As VBLibrary.VB6FixedString            'Tamanho = 4
    ''' <summary>
    ''' Only REG is fixed-width, so Clone replaces just that field after the value copy.
    ''' </summary>
    Dim QTD_LIN As String

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        REG = New VBLibrary.VB6FixedString(4)
    End Sub

    Public Function Clone() As TD_ManadReg9999
        Dim b As TD_ManadReg9999 = Me
        b.REG = REG.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
' TD 9999 Fim
