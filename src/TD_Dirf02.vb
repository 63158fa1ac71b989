' Declares a second 730-character fixed-width record layout of VB6FixedString fields, this one
' without column comments, so widths come only from InitializeUDT. Its first three fields match
' the first three of TD_Dirf01 in width and start column. Most of the record is thirteen repeated
' groups of Rend, Dedc and IRRF fields, each field 15 wide. As in the other layouts, New(True)
' creates every field through InitializeUDT and Clone copies the structure field by field, so the
' two methods must name the same fields.
Option Strict Off
Option Explicit On
Imports VBLibrary
Friend Structure TD_Dirf02
	Implements System.ICloneable
	''' <summary>
	''' Start columns, derived from the widths in InitializeUDT: NumSeq 1, Tipo 9, Cgc 10, CodRet
	''' 24, EspBenef 28, CpfCgc 29, NomeBenef 43.
	''' </summary>
	Dim Dir02NumSeq As VB6FixedString
	Dim Dir02Tipo As VB6FixedString
	Dim Dir02Cgc As VB6FixedString
	Dim Dir02CodRet As VB6FixedString
	Dim Dir02EspBenef As VB6FixedString
	Dim Dir02CpfCgc As VB6FixedString
	Dim Dir02NomeBenef As VB6FixedString
	''' <summary>
	''' Each Rend/Dedc/IRRF group takes 3*15=45 columns and starts at 103+45*(n-1): group 01 starts
	''' at 103, group 13 at 643, and IRRF13 ends at 687.
	''' </summary>
	Dim Dir02Rend01 As VB6FixedString
	Dim Dir02Dedc01 As VB6FixedString
	Dim Dir02IRRF01 As VB6FixedString
	Dim Dir02Rend02 As VB6FixedString
	Dim Dir02Dedc02 As VB6FixedString
	Dim Dir02IRRF02 As VB6FixedString
	Dim Dir02Rend03 As VB6FixedString
	Dim Dir02Dedc03 As VB6FixedString
	Dim Dir02IRRF03 As VB6FixedString
	Dim Dir02Rend04 As VB6FixedString
	Dim Dir02Dedc04 As VB6FixedString
	Dim Dir02IRRF04 As VB6FixedString
	Dim Dir02Rend05 As VB6FixedString
	Dim Dir02Dedc05 As VB6FixedString
	Dim Dir02IRRF05 As VB6FixedString
	Dim Dir02Rend06 As VB6FixedString
	Dim Dir02Dedc06 As VB6FixedString
	Dim Dir02IRRF06 As VB6FixedString
	Dim Dir02Rend07 As VB6FixedString
	Dim Dir02Dedc07 As VB6FixedString
	Dim Dir02IRRF07 As VB6FixedString
	Dim Dir02Rend08 As VB6FixedString
	Dim Dir02Dedc08 As VB6FixedString
	Dim Dir02IRRF08 As VB6FixedString
	Dim Dir02Rend09 As VB6FixedString
	Dim Dir02Dedc09 As VB6FixedString
	Dim Dir02IRRF09 As VB6FixedString
	Dim Dir02Rend10 As VB6FixedString
	Dim Dir02Dedc10 As VB6FixedString
	Dim Dir02IRRF10 As VB6FixedString
	Dim Dir02Rend11 As VB6FixedString
	Dim Dir02Dedc11 As VB6FixedString
	Dim Dir02IRRF11 As VB6FixedString
	Dim Dir02Rend12 As VB6FixedString
	Dim Dir02Dedc12 As VB6FixedString
	Dim Dir02IRRF12 As VB6FixedString
	Dim Dir02Rend13 As VB6FixedString
	Dim Dir02Dedc13 As VB6FixedString
	Dim Dir02IRRF13 As VB6FixedString
	''' <summary>
	''' After the groups come IdSitRend at 688, UsoSRF at 689, TxMAtr at 698, Matri at 701, and the
	''' one-wide Fill02 at 730, the record's last column.
	''' </summary>
	Dim Dir02IdSitRend As VB6FixedString
	Dim Dir02UsoSRF As VB6FixedString
	Dim Dir02TxMAtr As VB6FixedString
	Dim Dir02Matri As VB6FixedString
	Dim Dir02Fill02 As VB6FixedString

	''' <summary>
	''' The Boolean only makes a constructor possible on a structure, which cannot declare a
	''' parameterless Sub New; it is never read.
	''' </summary>
	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	''' <summary>
	''' Widths total 102 for the first seven fields, 39*15=585 for the groups and 43 for the tail,
	''' giving 730; any change here moves every later start column and the total.
	''' </summary>
	Public Sub InitializeUDT()
		Dir02NumSeq = New VB6FixedString(8)
		Dir02Tipo = New VB6FixedString(1)
		Dir02Cgc = New VB6FixedString(14)
		Dir02CodRet = New VB6FixedString(4)
		Dir02EspBenef = New VB6FixedString(1)
		Dir02CpfCgc = New VB6FixedString(14)
		' This field is 60 wide, so the first Rend field starts at 43+60=103.
		Dir02NomeBenef = New VB6FixedString(60)
		Dir02Rend01 = New VB6FixedString(15)
		Dir02Dedc01 = New VB6FixedString(15)
		Dir02IRRF01 = New VB6FixedString(15)
		Dir02Rend02 = New VB6FixedString(15)
		Dir02Dedc02 = New VB6FixedString(15)
		Dir02IRRF02 = New VB6FixedString(15)
		Dir02Rend03 = New VB6FixedString(15)
		Dir02Dedc03 = New VB6FixedString(15)
		Dir02IRRF03 = New VB6FixedString(15)
		Dir02Rend04 = New VB6FixedString(15)
		Dir02Dedc04 = New VB6FixedString(15)
		Dir02IRRF04 = New VB6FixedString(15)
		Dir02Rend05 = New VB6FixedString(15)
		Dir02Dedc05 = New VB6FixedString(15)
		Dir02IRRF05 = New VB6FixedString(15)
		Dir02Rend06 = New VB6FixedString(15)
		Dir02Dedc06 = New VB6FixedString(15)
		Dir02IRRF06 = New VB6FixedString(15)
		Dir02Rend07 = New VB6FixedString(15)
		Dir02Dedc07 = New VB6FixedString(15)
		Dir02IRRF07 = New VB6FixedString(15)
		Dir02Rend08 = New VB6FixedString(15)
		Dir02Dedc08 = New VB6FixedString(15)
		Dir02IRRF08 = New VB6FixedString(15)
		Dir02Rend09 = New VB6FixedString(15)
		Dir02Dedc09 = New VB6FixedString(15)
		Dir02IRRF09 = New VB6FixedString(15)
		Dir02Rend10 = New VB6FixedString(15)
		Dir02Dedc10 = New VB6FixedString(15)
		Dir02IRRF10 = New VB6FixedString(15)
		Dir02Rend11 = New VB6FixedString(15)
		Dir02Dedc11 = New VB6FixedString(15)
		Dir02IRRF11 = New VB6FixedString(15)
		Dir02Rend12 = New VB6FixedString(15)
		Dir02Dedc12 = New VB6FixedString(15)
		Dir02IRRF12 = New VB6FixedString(15)
		Dir02Rend13 = New VB6FixedString(15)
		Dir02Dedc13 = New VB6FixedString(15)
		Dir02IRRF13 = New VB6FixedString(15)
		Dir02IdSitRend = New VB6FixedString(1)
		Dir02UsoSRF = New VB6FixedString(9)
		Dir02TxMAtr = New VB6FixedString(3)
		Dir02Matri = New VB6FixedString(29)
		Dir02Fill02 = New VB6FixedString(1)
	End Sub

	Public Function Clone() As TD_Dirf02
		' Copying Me shares the field references with the source until each is replaced below; a
		' field added to InitializeUDT but not here stays shared.
		Dim b As TD_Dirf02 = Me
		b.Dir02NumSeq = Dir02NumSeq.Clone()
		b.Dir02Tipo = Dir02Tipo.Clone()
		b.Dir02Cgc = Dir02Cgc.Clone()
		b.Dir02CodRet = Dir02CodRet.Clone()
		b.Dir02EspBenef = Dir02EspBenef.Clone()
		b.Dir02CpfCgc = Dir02CpfCgc.Clone()
		b.Dir02NomeBenef = Dir02NomeBenef.Clone()
		b.Dir02Rend01 = Dir02Rend01.Clone()
		b.Dir02Dedc01 = Dir02Dedc01.Clone()
		b.Dir02IRRF01 = Dir02IRRF01.Clone()
		b.Dir02Rend02 = Dir02Rend02.Clone()
		b.Dir02Dedc02 = Dir02Dedc02.Clone()
		b.Dir02IRRF02 = Dir02IRRF02.Clone()
		b.Dir02Rend03 = Dir02Rend03.Clone()
		b.Dir02Dedc03 = Dir02Dedc03.Clone()
		b.Dir02IRRF03 = Dir02IRRF03.Clone()
		b.Dir02Rend04 = Dir02Rend04.Clone()
		b.Dir02Dedc04 = Dir02Dedc04.Clone()
		b.Dir02IRRF04 = Dir02IRRF04.Clone()
		b.Dir02Rend05 = Dir02Rend05.Clone()
		b.Dir02Dedc05 = Dir02Dedc05.Clone()
		b.Dir02IRRF05 = Dir02IRRF05.Clone()
		b.Dir02Rend06 = Dir02Rend06.Clone()
		b.Dir02Dedc06 = Dir02Dedc06.Clone()
		b.Dir02IRRF06 = Dir02IRRF06.Clone()
		b.Dir02Rend07 = Dir02Rend07.Clone()
		b.Dir02Dedc07 = Dir02Dedc07.Clone()
		b.Dir02IRRF07 = Dir02IRRF07.Clone()
		b.Dir02Rend08 = Dir02Rend08.Clone()
		b.Dir02Dedc08 = Dir02Dedc08.Clone()
		b.Dir02IRRF08 = Dir02IRRF08.Clone()
		b.Dir02Rend09 = Dir02Rend09.Clone()
		b.Dir02Dedc09 = Dir02Dedc09.Clone()
		b.Dir02IRRF09 = Dir02IRRF09.Clone()
		b.Dir02Rend10 = Dir02Rend10.Clone()
		b.Dir02Dedc10 = Dir02Dedc10.Clone()
		b.Dir02IRRF10 = Dir02IRRF10.Clone()
		b.Dir02Rend11 = Dir02Rend11.Clone()
		b.Dir02Dedc11 = Dir02Dedc11.Clone()
		b.Dir02IRRF11 = Dir02IRRF11.Clone()
		b.Dir02Rend12 = Dir02Rend12.Clone()
		b.Dir02Dedc12 = Dir02Dedc12.Clone()
		b.Dir02IRRF12 = Dir02IRRF12.Clone()
		b.Dir02Rend13 = Dir02Rend13.Clone()
		b.Dir02Dedc13 = Dir02Dedc13.Clone()
		b.Dir02IRRF13 = Dir02IRRF13.Clone()
		b.Dir02IdSitRend = Dir02IdSitRend.Clone()
		b.Dir02UsoSRF = Dir02UsoSRF.Clone()
		b.Dir02TxMAtr = Dir02TxMAtr.Clone()
		b.Dir02Matri = Dir02Matri.Clone()
		b.Dir02Fill02 = Dir02Fill02.Clone()
		Return b
	End Function

	''' <summary>
	''' Explicit ICloneable member; returning the structure as Object boxes the copy made by the
	''' typed Clone.
	''' </summary>
	Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
		Return Clone()
	End Function
End Structure
