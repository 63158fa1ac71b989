''' <summary>
''' Totals trailer. After the shared 23-character prefix it carries the counts named for type 1 and
''' type 2 records, then filler.
''' </summary>
Structure TD_Rais9_2011
    Implements ICloneable
    ' atributo de tamanho fixo com tamanho 6
    Dim Rais09NumSeq As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais09Cgc As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais09Prefixo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais09Tipo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 6
    Dim Rais09TotRegTp1 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 6
    Dim Rais09TotRegTp2 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 515
    Dim Rais09Fill01 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais09UltPos As VBLibrary.VB6FixedString
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub
    Public Sub InitializeUDT()
        Rais09NumSeq = New VBLibrary.VB6FixedString(6)
        Rais09Cgc = New VBLibrary.VB6FixedString(14)
        Rais09Prefixo = New VBLibrary.VB6FixedString(2)
        Rais09Tipo = New VBLibrary.VB6FixedString(1)
        ' Each count is 6 characters, the same as NumSeq, so at most 999999 fits.
        Rais09TotRegTp1 = New VBLibrary.VB6FixedString(6)
        Rais09TotRegTp2 = New VBLibrary.VB6FixedString(6)
        ' This filler pads the record to 551 characters, the same as TD_Rais2_2011: 23 + 6 + 6 +
        ' 515 + 1.
        Rais09Fill01 = New VBLibrary.VB6FixedString(515)
        Rais09UltPos = New VBLibrary.VB6FixedString(1)
    End Sub
    Public Function Clone() As TD_Rais9_2011
        Dim b As TD_Rais9_2011 = Me
        b.Rais09NumSeq = Rais09NumSeq.Clone()
        b.Rais09Cgc = Rais09Cgc.Clone()
        b.Rais09Prefixo = Rais09Prefixo.Clone()
        b.Rais09Tipo = Rais09Tipo.Clone()
        b.Rais09TotRegTp1 = Rais09TotRegTp1.Clone()
        b.Rais09TotRegTp2 = Rais09TotRegTp2.Clone()
        b.Rais09Fill01 = Rais09Fill01.Clone()
        b.Rais09UltPos = Rais09UltPos.Clone()
        Return b
    End Function
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure
