' Declares three fixed-width record layouts. Each field is a VB6FixedString sized by the X(nn)
' width in its comment, and the number after the width is the field's 1-based start column. A
' record is made with New(True), which calls InitializeUDT to create every field at its width.
' Clone copies the structure and then swaps each field for that field's own Clone. The layouts
' span 51, 151 and 56 characters.
Option Strict Off
Option Explicit On
Imports VBLibrary
''' <summary>
''' Each start column is the previous start plus its width: 1+1=2, 2+12=14, 14+8=22, 22+8=30,
''' 30+3=33, 33+17=50, then 51, so the record ends at column 51.
''' </summary>
Friend Structure TD_InNorFl
	Implements System.ICloneable
	Dim InNorFlTpFol As VB6FixedString '  X(01)      1
	Dim InNorFlCodPessoa As VB6FixedString ' X(12)       2
	Dim InNorFlDtCompet As VB6FixedString ' X(08)      14
	Dim InNorFlDtPagto As VB6FixedString '  X(08)      22
	Dim InNorFlCodRubr As VB6FixedString '  X(03)      30
	Dim InNorFlValor As VB6FixedString '  X(17)      33
	Dim InNorFlTpRubr As VB6FixedString '  X(01)      50
	Dim InNorFlIdIRRF As VB6FixedString '  X(01)      51

	''' <summary>
	''' Structures cannot declare a parameterless Sub New, so this Boolean only makes a constructor
	''' possible; its value is never read.
	''' </summary>
	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	''' <summary>
	''' Fields stay unset until this runs, so it must come before Clone or any field use; changing a
	''' width here moves every later start column.
	''' </summary>
	Public Sub InitializeUDT()
		InNorFlTpFol = New VB6FixedString(1)
		InNorFlCodPessoa = New VB6FixedString(12)
		InNorFlDtCompet = New VB6FixedString(8)
		InNorFlDtPagto = New VB6FixedString(8)
		InNorFlCodRubr = New VB6FixedString(3)
		InNorFlValor = New VB6FixedString(17)
		InNorFlTpRubr = New VB6FixedString(1)
		InNorFlIdIRRF = New VB6FixedString(1)
	End Sub

	Public Function Clone() As TD_InNorFl
		' Assigning Me copies only the field references, which is why each one is replaced below;
		' a field added to InitializeUDT needs a line here too.
		Dim b As TD_InNorFl = Me
		b.InNorFlTpFol = InNorFlTpFol.Clone()
		b.InNorFlCodPessoa = InNorFlCodPessoa.Clone()
		b.InNorFlDtCompet = InNorFlDtCompet.Clone()
		b.InNorFlDtPagto = InNorFlDtPagto.Clone()
		b.InNorFlCodRubr = InNorFlCodRubr.Clone()
		b.InNorFlValor = InNorFlValor.Clone()
		b.InNorFlTpRubr = InNorFlTpRubr.Clone()
		b.InNorFlIdIRRF = InNorFlIdIRRF.Clone()
		Return b
	End Function

	Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
		Return Clone()
	End Function
End Structure

''' <summary>
''' Columns run 1, 9, 21, 35, then 35+70=105, 113, 121, 129, and 129+20=149, so the last 3-wide
''' field closes the record at 151.
''' </summary>
Friend Structure TD_InNorCd
	Implements System.ICloneable
	Dim InNorCdDtAtualiz As VB6FixedString '  X(08)      1
	Dim InNorCdCodPessoa As VB6FixedString '  X(12)      9
	Dim InNorCdCPF As VB6FixedString '  X(14)        21
	Dim InNorCdNome As VB6FixedString '  X(70)        35
	Dim InNorCdDtNasc As VB6FixedString '  X(08)      105
	Dim InNorCdDtAdmissao As VB6FixedString '  X(08)  113
	Dim InNorCdDtDemissao As VB6FixedString '  X(08)  121
	Dim InNorCdFuncao As VB6FixedString '  X(20)      129
	Dim InNorCdNroDepIR As VB6FixedString '  X(03)    149

	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	Public Sub InitializeUDT()
		InNorCdDtAtualiz = New VB6FixedString(8)
		InNorCdCodPessoa = New VB6FixedString(12)
		InNorCdCPF = New VB6FixedString(14)
		InNorCdNome = New VB6FixedString(70)
		InNorCdDtNasc = New VB6FixedString(8)
		InNorCdDtAdmissao = New VB6FixedString(8)
		InNorCdDtDemissao = New VB6FixedString(8)
		InNorCdFuncao = New VB6FixedString(20)
		InNorCdNroDepIR = New VB6FixedString(3)
	End Sub

	Public Function Clone() As TD_InNorCd
		Dim b As TD_InNorCd = Me
		b.InNorCdDtAtualiz = InNorCdDtAtualiz.Clone()
		b.InNorCdCodPessoa = InNorCdCodPessoa.Clone()
		b.InNorCdCPF = InNorCdCPF.Clone()
		b.InNorCdNome = InNorCdNome.Clone()
		b.InNorCdDtNasc = InNorCdDtNasc.Clone()
		b.InNorCdDtAdmissao = InNorCdDtAdmissao.Clone()
		b.InNorCdDtDemissao = InNorCdDtDemissao.Clone()
		b.InNorCdFuncao = InNorCdFuncao.Clone()
		b.InNorCdNroDepIR = InNorCdNroDepIR.Clone()
		Return b
	End Function

	Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
		Return Clone()
	End Function
End Structure

''' <summary>
''' 8+3+45 gives a 56-character record; the description starts at 9+3=12.
''' </summary>
Friend Structure TD_InNorTb
	Implements System.ICloneable
	Dim InNorTbDtAtualiz As VB6FixedString ' X(08)     1
	Dim InNorTbCodigo As VB6FixedString ' X(03)       9
	Dim InNorTbDescr As VB6FixedString '  X(45)       12

	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	Public Sub InitializeUDT()
		InNorTbDtAtualiz = New VB6FixedString(8)
		InNorTbCodigo = New VB6FixedString(3)
		InNorTbDescr = New VB6FixedString(45)
	End Sub

	Public Function Clone() As TD_InNorTb
		Dim b As TD_InNorTb = Me
		b.InNorTbDtAtualiz = InNorTbDtAtualiz.Clone()
		b.InNorTbCodigo = InNorTbCodigo.Clone()
		b.InNorTbDescr = InNorTbDescr.Clone()
		Return b
	End Function

	Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
		Return Clone()
	End Function
End Structure
