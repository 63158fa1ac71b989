' Holds one fixed-width record as a structure of 53 VB6FixedString fields, each given a width by
' InitializeUDT; the widths add up to 551 characters. Callers create it with New(True), which runs
' InitializeUDT, and only after that does every field hold a value that Clone can copy. Clone
' starts from a by-value copy of the whole structure and then replaces each field with the result
' of its own Clone call. The ICloneable implementation forwards to Clone, so code that sees only
' the interface gets the same copy.
Option Strict Off
Option Explicit On
Imports VBLibrary
''' <summary>
''' Implementing System.ICloneable lets the record be copied through the interface; when the
''' concrete type is known, the typed Clone returns the structure directly without boxing.
''' </summary>
Friend Structure TD_Rais1_2011
	Implements System.ICloneable
	''' <summary>
	''' Dim inside a Structure declares Public fields, so other code reads and writes these
	''' directly; their order here matches the order of the widths in InitializeUDT and the copies
	''' in Clone, which keeps the three lists easy to compare.
	''' </summary>
	Dim Rais01NumSeq As VB6FixedString
	Dim Rais01Cgc As VB6FixedString
	Dim Rais01Prefixo As VB6FixedString
	Dim Rais01Tipo As VB6FixedString
	Dim Rais01NomEmp As VB6FixedString
	Dim Rais01Endereco As VB6FixedString
	Dim Rais01EndNroResp As VB6FixedString
	Dim Rais01EndComplResp As VB6FixedString
	Dim Rais01Bairro As VB6FixedString
	Dim Rais01Cep As VB6FixedString
	Dim Rais01CdMun As VB6FixedString
	Dim Rais01Munic As VB6FixedString
	Dim Rais01UF As VB6FixedString
	Dim Rais01DDDTelFax As VB6FixedString
	Dim Rais01NroTelFax As VB6FixedString
	Dim Rais01EmailEstabelecimento As VB6FixedString
	Dim Rais01Ativ As VB6FixedString
	Dim Rais01Nat As VB6FixedString
	Dim Rais01Prop As VB6FixedString
	Dim Rais01DtBase As VB6FixedString
	Dim Rais01TpInsc As VB6FixedString
	Dim Rais01TpRAIS As VB6FixedString
	Dim Rais01Fill00 As VB6FixedString
	Dim Rais01CgcAnt As VB6FixedString
	Dim Rais01AnoBase As VB6FixedString
	Dim Rais01IndPorte As VB6FixedString
	Dim Rais01Simples As VB6FixedString
	Dim Rais01PartPAT As VB6FixedString
	Dim Rais01Vinc5SM As VB6FixedString
	Dim Rais01VincAc5SM As VB6FixedString
	Dim Rais01PorcServProprio As VB6FixedString
	Dim Rais01PorcAdmCozinha As VB6FixedString
	Dim Rais01PorcRefConvenio As VB6FixedString
	Dim Rais01PorcRefTransp As VB6FixedString
	Dim Rais01PorcCestaAlim As VB6FixedString
	Dim Rais01PorcAlimConvenio As VB6FixedString
	Dim Rais01IndEncerr As VB6FixedString
	Dim Rais01DataEncerr As VB6FixedString
	Dim Rais01CNPJSindPatrContrAssoc As VB6FixedString
	Dim Rais01ValorSindPatrContrAssoc As VB6FixedString
	Dim Rais01CNPJSindPatrContrSind As VB6FixedString
	Dim Rais01ValorSindPatrContrSind As VB6FixedString
	Dim Rais01CNPJSindPatrContrAssist As VB6FixedString
	Dim Rais01ValorSindPatrContrAssist As VB6FixedString
	Dim Rais01CNPJSindPatrContrConfed As VB6FixedString
	Dim Rais01ValorSindPatrContrConfed As VB6FixedString
	Dim Rais01Atividade As VB6FixedString
	Dim Rais01IdCentralPgContrSind As VB6FixedString
	Dim Rais01CNPJCentralizadora As VB6FixedString
	Dim Rais01IndSindicalizada As VB6FixedString
	Dim Rais01Fill01 As VB6FixedString
	Dim Rais01UsoEmpr As VB6FixedString
	Dim Rais01UltPos As VB6FixedString

	''' <summary>
	''' Visual Basic structures cannot declare a parameterless constructor, so the Boolean is
	''' ignored and only selects this overload; a plain Dim or New TD_Rais1_2011() skips
	''' InitializeUDT and leaves every field at its default value.
	''' </summary>
	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	''' <summary>
	''' Assigns each field a new VB6FixedString of the given width, replacing whatever it held, so
	''' calling it again resets the whole record. The widths run from 1 to 90 and total 551; the
	''' first three alone give 6 + 14 + 2 = 22 characters before Rais01Tipo.
	''' </summary>
	Public Sub InitializeUDT()
		Rais01NumSeq = New VB6FixedString(6)
		Rais01Cgc = New VB6FixedString(14)
		Rais01Prefixo = New VB6FixedString(2)
		Rais01Tipo = New VB6FixedString(1)
		Rais01NomEmp = New VB6FixedString(52)
		Rais01Endereco = New VB6FixedString(40)
		Rais01EndNroResp = New VB6FixedString(6)
		Rais01EndComplResp = New VB6FixedString(21)
		Rais01Bairro = New VB6FixedString(19)
		Rais01Cep = New VB6FixedString(8)
		Rais01CdMun = New VB6FixedString(7)
		Rais01Munic = New VB6FixedString(30)
		Rais01UF = New VB6FixedString(2)
		Rais01DDDTelFax = New VB6FixedString(2)
		Rais01NroTelFax = New VB6FixedString(8)
		Rais01EmailEstabelecimento = New VB6FixedString(45)
		Rais01Ativ = New VB6FixedString(7)
		Rais01Nat = New VB6FixedString(4)
		Rais01Prop = New VB6FixedString(2)
		Rais01DtBase = New VB6FixedString(2)
		Rais01TpInsc = New VB6FixedString(1)
		Rais01TpRAIS = New VB6FixedString(1)
		Rais01Fill00 = New VB6FixedString(2)
		Rais01CgcAnt = New VB6FixedString(12)
		Rais01AnoBase = New VB6FixedString(4)
		Rais01IndPorte = New VB6FixedString(1)
		Rais01Simples = New VB6FixedString(1)
		Rais01PartPAT = New VB6FixedString(1)
		Rais01Vinc5SM = New VB6FixedString(6)
		Rais01VincAc5SM = New VB6FixedString(6)
		Rais01PorcServProprio = New VB6FixedString(3)
		Rais01PorcAdmCozinha = New VB6FixedString(3)
		Rais01PorcRefConvenio = New VB6FixedString(3)
		Rais01PorcRefTransp = New VB6FixedString(3)
		Rais01PorcCestaAlim = New VB6FixedString(3)
		Rais01PorcAlimConvenio = New VB6FixedString(3)
		Rais01IndEncerr = New VB6FixedString(1)
		Rais01DataEncerr = New VB6FixedString(8)
		' The four CNPJ/Valor pairs that follow each take 14 + 9 = 23 characters, 92 in all.
		Rais01CNPJSindPatrContrAssoc = New VB6FixedString(14)
		Rais01ValorSindPatrContrAssoc = New VB6FixedString(9)
		Rais01CNPJSindPatrContrSind = New VB6FixedString(14)
		Rais01ValorSindPatrContrSind = New VB6FixedString(9)
		Rais01CNPJSindPatrContrAssist = New VB6FixedString(14)
		Rais01ValorSindPatrContrAssist = New VB6FixedString(9)
		Rais01CNPJSindPatrContrConfed = New VB6FixedString(14)
		Rais01ValorSindPatrContrConfed = New VB6FixedString(9)
		Rais01Atividade = New VB6FixedString(1)
		Rais01IdCentralPgContrSind = New VB6FixedString(1)
		Rais01CNPJCentralizadora = New VB6FixedString(14)
		Rais01IndSindicalizada = New VB6FixedString(1)
		' At 90 characters this is the largest single width; the cumulative total reaches 539
		' here, and the last two fields add 11 and 1 to end at 551.
		Rais01Fill01 = New VB6FixedString(90)
		Rais01UsoEmpr = New VB6FixedString(11)
		Rais01UltPos = New VB6FixedString(1)
	End Sub

	''' <summary>
	''' Assigning Me copies every field at once. The lines below then replace each field with its
	''' own Clone result, so a field added to InitializeUDT needs a matching line here, or the copy
	''' keeps only what this assignment gave it. Every field must already be set by InitializeUDT,
	''' since each line calls Clone on it.
	''' </summary>
	Public Function Clone() As TD_Rais1_2011
		Dim b As TD_Rais1_2011 = Me
		b.Rais01NumSeq = Rais01NumSeq.Clone()
		b.Rais01Cgc = Rais01Cgc.Clone()
		b.Rais01Prefixo = Rais01Prefixo.Clone()
		b.Rais01Tipo = Rais01Tipo.Clone()
		b.Rais01NomEmp = Rais01NomEmp.Clone()
		b.Rais01Endereco = Rais01Endereco.Clone()
		b.Rais01EndNroResp = Rais01EndNroResp.Clone()
		b.Rais01EndComplResp = Rais01EndComplResp.Clone()
		b.Rais01Bairro = Rais01Bairro.Clone()
		b.Rais01Cep = Rais01Cep.Clone()
		b.Rais01CdMun = Rais01CdMun.Clone()
		b.Rais01Munic = Rais01Munic.Clone()
		b.Rais01UF = Rais01UF.Clone()
		b.Rais01DDDTelFax = Rais01DDDTelFax.Clone()
		b.Rais01NroTelFax = Rais01NroTelFax.Clone()
		b.Rais01EmailEstabelecimento = Rais01EmailEstabelecimento.Clone()
		b.Rais01Ativ = Rais01Ativ.Clone()
		b.Rais01Nat = Rais01Nat.Clone()
		b.Rais01Prop = Rais01Prop.Clone()
		b.Rais01DtBase = Rais01DtBase.Clone()
		b.Rais01TpInsc = Rais01TpInsc.Clone()
		b.Rais01TpRAIS = Rais01TpRAIS.Clone()
		b.Rais01Fill00 = Rais01Fill00.Clone()
		b.Rais01CgcAnt = Rais01CgcAnt.Clone()
		b.Rais01AnoBase = Rais01AnoBase.Clone()
		b.Rais01IndPorte = Rais01IndPorte.Clone()
		b.Rais01Simples = Rais01Simples.Clone()
		b.Rais01PartPAT = Rais01PartPAT.Clone()
		b.Rais01Vinc5SM = Rais01Vinc5SM.Clone()
		b.Rais01VincAc5SM = Rais01VincAc5SM.Clone()
		b.Rais01PorcServProprio = Rais01PorcServProprio.Clone()
		b.Rais01PorcAdmCozinha = Rais01PorcAdmCozinha.Clone()
		b.Rais01PorcRefConvenio = Rais01PorcRefConvenio.Clone()
		b.Rais01PorcRefTransp = Rais01PorcRefTransp.Clone()
		b.Rais01PorcCestaAlim = Rais01PorcCestaAlim.Clone()
		b.Rais01PorcAlimConvenio = Rais01PorcAlimConvenio.Clone()
		b.Rais01IndEncerr = Rais01IndEncerr.Clone()
		b.Rais01DataEncerr = Rais01DataEncerr.Clone()
		b.Rais01CNPJSindPatrContrAssoc = Rais01CNPJSindPatrContrAssoc.Clone()
		b.Rais01ValorSindPatrContrAssoc = Rais01ValorSindPatrContrAssoc.Clone()
		b.Rais01CNPJSindPatrContrSind = Rais01CNPJSindPatrContrSind.Clone()
		b.Rais01ValorSindPatrContrSind = Rais01ValorSindPatrContrSind.Clone()
		b.Rais01CNPJSindPatrContrAssist = Rais01CNPJSindPatrContrAssist.Clone()
		b.Rais01ValorSindPatrContrAssist = Rais01ValorSindPatrContrAssist.Clone()
		b.Rais01CNPJSindPatrContrConfed = Rais01CNPJSindPatrContrConfed.Clone()
		b.Rais01ValorSindPatrContrConfed = Rais01ValorSindPatrContrConfed.Clone()
		b.Rais01Atividade = Rais01Atividade.Clone()
		b.Rais01IdCentralPgContrSind = Rais01IdCentralPgContrSind.Clone()
		b.Rais01CNPJCentralizadora = Rais01CNPJCentralizadora.Clone()
		b.Rais01IndSindicalizada = Rais01IndSindicalizada.Clone()
		b.Rais01Fill01 = Rais01Fill01.Clone()
		b.Rais01UsoEmpr = Rais01UsoEmpr.Clone()
		b.Rais01UltPos = Rais01UltPos.Clone()
		Return b
	End Function

	''' <summary>
	''' Being Private and bound with Implements, this is reached only through an ICloneable
	''' reference; the structure returned by Clone is boxed into an Object on return.
	''' </summary>
	Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
		Return Clone()
	End Function
End Structure
