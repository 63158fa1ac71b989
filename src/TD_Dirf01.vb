' Declares one 730-character fixed-width record layout of thirty VB6FixedString fields. Each field
' is sized by the X(nn) width in its comment and placed at the 1-based start column that follows
' it. New(True) runs InitializeUDT to create every field at that width, and Clone copies the
' structure and replaces each field with its own Clone, so both methods must list the same thirty
' fields. The Fill fields keep the later fields at their stated columns.
Option Strict Off
Option Explicit On
Imports VBLibrary
''' <summary>
''' Start columns chain by width: 1, 9, 10, 24, 28, then one-wide fields at 32 through 36, 37+4=41,
''' 42, 43, and 43+60=103.
''' </summary>
Friend Structure TD_Dirf01
	Implements System.ICloneable
	Dim Dir01NumSeq As VB6FixedString ' X(08)     1
	Dim Dir01Tipo As VB6FixedString ' X(01)     9
	Dim Dir01Cgc As VB6FixedString ' X(14)     10
	Dim Dir01NomArq As VB6FixedString ' X(04)     24
	Dim Dir01AnoRet As VB6FixedString ' X(04)     28
	Dim Dir01SEI As VB6FixedString ' X(01)      32
	Dim Dir01Decl As VB6FixedString ' X(01)     33
	Dim Dir01TpDecl As VB6FixedString ' X(01)     34
	Dim Dir01IdOrgaoFederal As VB6FixedString ' X(01) 35
	Dim Dir01IdTipoRend As VB6FixedString ' X(01) 36
	Dim Dir01AnoRef As VB6FixedString ' X(04)      37
	Dim Dir01IdDeclDep As VB6FixedString ' X(01)  41
	Dim Dir01Fill01 As VB6FixedString ' X(01)       42
	Dim Dir01NomEmp As VB6FixedString ' X(60)       43
	Dim Dir01CpfRespEst As VB6FixedString ' X(11) 103
	Dim Dir01DataEvento As VB6FixedString ' X(08)  114
	Dim Dir01TipoEvento As VB6FixedString ' X(01)  122
	Dim Dir01Fill02 As VB6FixedString ' X(28)        123
	Dim Dir01CgcResp As VB6FixedString ' X(14)     151
	Dim Dir01NroRecibo As VB6FixedString ' X(12)   165
	''' <summary>
	''' This 229-wide filler carries the layout from column 177 to 405, so the next field starts at
	''' 177+229=406.
	''' </summary>
	Dim Dir01Fill05 As VB6FixedString ' X(229)      177
	Dim Dir01CpfResp As VB6FixedString ' X(11)       406
	Dim Dir01NomeResp As VB6FixedString ' X(60)        417
	Dim Dir01DDDResp As VB6FixedString ' X(04)       477
	Dim Dir01TelefoneResp As VB6FixedString ' X(08) 481
	Dim Dir01RamalResp As VB6FixedString ' X(06)     489
	Dim Dir01FaxResp As VB6FixedString ' X(08)       495
	Dim Dir01E_mailResp As VB6FixedString ' X(50)   503
	''' <summary>
	''' 553+177=730, leaving the final one-wide field on column 730, the last of the record.
	''' </summary>
	Dim Dir01Fill03 As VB6FixedString ' X(177)      553
	Dim Dir01Fill04 As VB6FixedString ' X(01)       730

	''' <summary>
	''' The Boolean exists because a structure cannot declare a parameterless Sub New; its value is
	''' ignored.
	''' </summary>
	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	''' <summary>
	''' These widths fix the layout: altering one without moving a Fill width by the same amount
	''' shifts every later column and the 730 total.
	''' </summary>
	Public Sub InitializeUDT()
		Dir01NumSeq = New VB6FixedString(8)
		Dir01Tipo = New VB6FixedString(1)
		Dir01Cgc = New VB6FixedString(14)
		Dir01NomArq = New VB6FixedString(4)
		Dir01AnoRet = New VB6FixedString(4)
		Dir01SEI = New VB6FixedString(1)
		Dir01Decl = New VB6FixedString(1)
		Dir01TpDecl = New VB6FixedString(1)
		Dir01IdOrgaoFederal = New VB6FixedString(1)
		Dir01IdTipoRend = New VB6FixedString(1)
		Dir01AnoRef = New VB6FixedString(4)
		Dir01IdDeclDep = New VB6FixedString(1)
		Dir01Fill01 = New VB6FixedString(1)
		Dir01NomEmp = New VB6FixedString(60)
		Dir01CpfRespEst = New VB6FixedString(11)
		Dir01DataEvento = New VB6FixedString(8)
		Dir01TipoEvento = New VB6FixedString(1)
		Dir01Fill02 = New VB6FixedString(28)
		Dir01CgcResp = New VB6FixedString(14)
		Dir01NroRecibo = New VB6FixedString(12)
		Dir01Fill05 = New VB6FixedString(229)
		Dir01CpfResp = New VB6FixedString(11)
		Dir01NomeResp = New VB6FixedString(60)
		Dir01DDDResp = New VB6FixedString(4)
		Dir01TelefoneResp = New VB6FixedString(8)
		Dir01RamalResp = New VB6FixedString(6)
		Dir01FaxResp = New VB6FixedString(8)
		Dir01E_mailResp = New VB6FixedString(50)
		Dir01Fill03 = New VB6FixedString(177)
		Dir01Fill04 = New VB6FixedString(1)
	End Sub

	Public Function Clone() As TD_Dirf01
		' Copying Me duplicates only the field references; each line below gives the copy its own
		' field, and one left out would stay shared with the source.
		Dim b As TD_Dirf01 = Me
		b.Dir01NumSeq = Dir01NumSeq.Clone()
		b.Dir01Tipo = Dir01Tipo.Clone()
		b.Dir01Cgc = Dir01Cgc.Clone()
		b.Dir01NomArq = Dir01NomArq.Clone()
		b.Dir01AnoRet = Dir01AnoRet.Clone()
		b.Dir01SEI = Dir01SEI.Clone()
		b.Dir01Decl = Dir01Decl.Clone()
		b.Dir01TpDecl = Dir01TpDecl.Clone()
		b.Dir01IdOrgaoFederal = Dir01IdOrgaoFederal.Clone()
		b.Dir01IdTipoRend = Dir01IdTipoRend.Clone()
		b.Dir01AnoRef = Dir01AnoRef.Clone()
		b.Dir01IdDeclDep = Dir01IdDeclDep.Clone()
		b.Dir01Fill01 = Dir01Fill01.Clone()
		b.Dir01NomEmp = Dir01NomEmp.Clone()
		b.Dir01CpfRespEst = Dir01CpfRespEst.Clone()
		b.Dir01DataEvento = Dir01DataEvento.Clone()
		b.Dir01TipoEvento = Dir01TipoEvento.Clone()
		b.Dir01Fill02 = Dir01Fill02.Clone()
		b.Dir01CgcResp = Dir01CgcResp.Clone()
		b.Dir01NroRecibo = Dir01NroRecibo.Clone()
		b.Dir01Fill05 = Dir01Fill05.Clone()
		b.Dir01CpfResp = Dir01CpfResp.Clone()
		b.Dir01NomeResp = Dir01NomeResp.Clone()
		b.Dir01DDDResp = Dir01DDDResp.Clone()
		b.Dir01TelefoneResp = Dir01TelefoneResp.Clone()
		b.Dir01RamalResp = Dir01RamalResp.Clone()
		b.Dir01FaxResp = Dir01FaxResp.Clone()
		b.Dir01E_mailResp = Dir01E_mailResp.Clone()
		b.Dir01Fill03 = Dir01Fill03.Clone()
		b.Dir01Fill04 = Dir01Fill04.Clone()
		Return b
	End Function

	Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
		Return Clone()
	End Function
End Structure
