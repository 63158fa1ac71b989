''' <summary>
''' Fixed-width record of nine VB6FixedString fields sized in InitializeUDT at 1, 12, 8, 8, 7, 3, 3,
''' 17 and 17 characters, 76 in total; the first eight add up to the 59 in the note, and the last 17
''' make 76. Build it with New(...), whose Boolean is ignored, or call InitializeUDT first, since a
''' default structure value runs no constructor. Clone copies the structure and then replaces each
''' field with that field's Clone result, and the ICloneable method returns that copy as Object.
''' </summary>
Friend Structure TD_PrNorFlHed
    Implements System.ICloneable

    Dim PrNorFlTpFol As VBLibrary.VB6FixedString
    Dim PrNorFlCodPessoa As VBLibrary.VB6FixedString
    Dim PrNorFlDtCompet As VBLibrary.VB6FixedString
    Dim PrNorFlDtPagto As VBLibrary.VB6FixedString
    Dim PrNorFlCBO As VBLibrary.VB6FixedString
    Dim PrNorFlNroDepIR As VBLibrary.VB6FixedString
    Dim PrNorFlNroDepSF As VBLibrary.VB6FixedString
    Dim PrNorFlBaseIRRF As VBLibrary.VB6FixedString
    Dim PrNorFlBaseINSS As VBLibrary.VB6FixedString  '59 + 17 = 76  reduzir o tamanho obrigatório(Prefolha)

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        PrNorFlTpFol = New VBLibrary.VB6FixedString(1)
        PrNorFlCodPessoa = New VBLibrary.VB6FixedString(12)
        PrNorFlDtCompet = New VBLibrary.VB6FixedString(8)
        PrNorFlDtPagto = New VBLibrary.VB6FixedString(8)
        PrNorFlCBO = New VBLibrary.VB6FixedString(7)
        PrNorFlNroDepIR = New VBLibrary.VB6FixedString(3)
        PrNorFlNroDepSF = New VBLibrary.VB6FixedString(3)
        PrNorFlBaseIRRF = New VBLibrary.VB6FixedString(17)
        PrNorFlBaseINSS = New VBLibrary.VB6FixedString(17)
    End Sub

    Public Function Clone() As TD_PrNorFlHed
        Dim b As TD_PrNorFlHed = Me
        b.PrNorFlTpFol = PrNorFlTpFol.Clone()
        b.PrNorFlCodPessoa = PrNorFlCodPessoa.Clone()
        b.PrNorFlDtCompet = PrNorFlDtCompet.Clone()
        b.PrNorFlDtPagto = PrNorFlDtPagto.Clone()
        b.PrNorFlCBO = PrNorFlCBO.Clone()
        b.PrNorFlNroDepIR = PrNorFlNroDepIR.Clone()
        b.PrNorFlNroDepSF = PrNorFlNroDepSF.Clone()
        b.PrNorFlBaseIRRF = PrNorFlBaseIRRF.Clone()
        b.PrNorFlBaseINSS = PrNorFlBaseINSS.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
