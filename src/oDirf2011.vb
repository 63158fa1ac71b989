' Holds one record's values in private fields and exposes many of them through public properties.
' The fields are identification strings and codes, groups of Double amounts numbered 01 to 14, a
' few single amounts, and an ADODB connection and recordset with Boolean and Short state fields.
' Each property here reads or writes exactly one backing field, with no validation, rounding,
' conversion or database access, so the value set is the value later read. Within these properties
' data moves only from caller to setter to field to getter, and none of them touches mvarCn,
' mvarDset or the state flags. The properties can be set or read in any order, and a field never
' assigned reads back as 0, False or Nothing.
Option Strict Off
Option Explicit On

Imports ADODB

Imports VB = Microsoft.VisualBasic

Partial Friend Class oDirf2011
	Implements IDisposable
	
	''' <summary>
	''' Boolean state flag, False when the object is created and changed by none of the properties
	''' in this class.
	''' </summary>
	Private mvarChaveExiste As Boolean
	
	''' <summary>
	''' Another Boolean state flag that defaults to False and is left alone by every property in
	''' this class.
	''' </summary>
	Private mvarBuscaChave As Boolean
	
	''' <summary>
	''' Object field that is Nothing until a reference is stored in it; calling a member on it
	''' before then raises NullReferenceException.
	''' </summary>
	Private mvarCn As ADODB.Connection ' conexão externa com o objeto
	''' <summary>
	''' ADODB Recordset reference, Nothing until assigned. It is a COM object reached through
	''' interop, so its resources are released by Close or by releasing the wrapper, not promptly
	''' when this field goes out of scope.
	''' </summary>
	Private mvarDset As ADODB.Recordset
	
	''' <summary>
	''' Short field holding -32768 to 32767 and defaulting to 0. Because this file has Option Strict
	''' Off, an Integer can be assigned here without CShort, and a value such as 40000 then compiles
	''' but raises OverflowException at run time.
	''' </summary>
	Private mvarRetorno As Short
	
	''' <summary>
	''' Boolean flag, False until some member sets it.
	''' </summary>
	Private mvarTotalSet As Boolean
	
	''' <summary>
	''' Short field with the same -32768 to 32767 range and a default of 0 as mvarRetorno.
	''' </summary>
	Private mvarOrdemSet As Short
	
	''' <summary>
	''' Short field defaulting to 0 and subject to the same implicit-narrowing overflow as the other
	''' Short fields in this file.
	''' </summary>
	Private mvarTipoBanco As Short
	
	''' <summary>
	''' String field that is Nothing until assigned, so an instance call such as .Trim on it before
	''' then raises NullReferenceException.
	''' </summary>
	Private mvarBDEsquema As String
	
	''' <summary>
	''' Identification fields for the record. The strings start as Nothing and the Short starts at
	''' 0, and no property in this class writes them.
	''' </summary>
	Private mdrfCodEmpresa As String
	''' <summary>
	''' Short, so a value such as 40000 arriving through an implicit narrowing conversion in this
	''' file overflows.
	''' </summary>
	Private mdrfNroFilial As Short
	Private mdrfCodRetencao As String
	Private mdrfTipoPessoa As Short
	Private mdrfIdentificacao As String
	Private mdrfNomeBenef As String
	
	''' <summary>
	''' First of 98 Double fields arranged as 14 numbered slots, each holding seven amounts in the
	''' order Rend, Ded, DedDp, DedPrevOfic, DedPensaoAl, DedPrevPriv, IR (7 × 14 = 98). All start
	''' at 0.0. There is no array behind them, so slot n is reached only through the field whose
	''' name ends in n's two digits.
	''' </summary>
	Private mdrfRend01 As Double
	Private mdrfDed01 As Double
	Private mdrfDedDp01 As Double
	''' <summary>
	''' Only this field and the matching PensaoAl and PrevPriv fields of slot 01 are wrapped by
	''' properties in this class; the Rend, Ded, DedDp and IR fields of the slot have none.
	''' </summary>
	Private mdrfDedPrevOfic01 As Double
	Private mdrfDedPensaoAl01 As Double
	Private mdrfDedPrevPriv01 As Double
	Private mdrfIR01 As Double
	''' <summary>
	''' Slot 02 repeats slot 01's seven fields. Suffixes are always two digits, so slot 2 is written
	''' 02, and a name built as prefix &amp; Format(2, "00") matches it.
	''' </summary>
	Private mdrfRend02 As Double
	Private mdrfDed02 As Double
	Private mdrfDedDp02 As Double
	Private mdrfDedPrevOfic02 As Double
	Private mdrfDedPensaoAl02 As Double
	Private mdrfDedPrevPriv02 As Double
	Private mdrfIR02 As Double
	Private mdrfRend03 As Double
	Private mdrfDed03 As Double
	Private mdrfDedDp03 As Double
	Private mdrfDedPrevOfic03 As Double
	Private mdrfDedPensaoAl03 As Double
	Private mdrfDedPrevPriv03 As Double
	Private mdrfIR03 As Double
	''' <summary>
	''' Slot 04 has properties for DedPrevOfic04, DedPrevPriv04 and DedPensaoAl04 only; its other
	''' four fields have no property in this class.
	''' </summary>
	Private mdrfRend04 As Double
	Private mdrfDed04 As Double
	Private mdrfDedDp04 As Double
	Private mdrfDedPrevOfic04 As Double
	Private mdrfDedPensaoAl04 As Double
	Private mdrfDedPrevPriv04 As Double
	Private mdrfIR04 As Double
	Private mdrfRend05 As Double
	Private mdrfDed05 As Double
	Private mdrfDedDp05 As Double
	Private mdrfDedPrevOfic05 As Double
	Private mdrfDedPensaoAl05 As Double
	Private mdrfDedPrevPriv05 As Double
	Private mdrfIR05 As Double
	''' <summary>
	''' Slot 06 is laid out like slot 04, and its three deduction fields are likewise the only ones
	''' given properties.
	''' </summary>
	Private mdrfRend06 As Double
	Private mdrfDed06 As Double
	Private mdrfDedDp06 As Double
	Private mdrfDedPrevOfic06 As Double
	Private mdrfDedPensaoAl06 As Double
	Private mdrfDedPrevPriv06 As Double
	Private mdrfIR06 As Double
	Private mdrfRend07 As Double
	Private mdrfDed07 As Double
	Private mdrfDedDp07 As Double
	Private mdrfDedPrevOfic07 As Double
	Private mdrfDedPensaoAl07 As Double
	Private mdrfDedPrevPriv07 As Double
	Private mdrfIR07 As Double
	''' <summary>
	''' In slot 08 only mdrfDedPrevOfic08 is exposed, through the last property of the class.
	''' </summary>
	Private mdrfRend08 As Double
	Private mdrfDed08 As Double
	Private mdrfDedDp08 As Double
	Private mdrfDedPrevOfic08 As Double
	Private mdrfDedPensaoAl08 As Double
	Private mdrfDedPrevPriv08 As Double
	Private mdrfIR08 As Double
	Private mdrfRend09 As Double
	Private mdrfDed09 As Double
	Private mdrfDedDp09 As Double
	Private mdrfDedPrevOfic09 As Double
	Private mdrfDedPensaoAl09 As Double
	Private mdrfDedPrevPriv09 As Double
	Private mdrfIR09 As Double
	Private mdrfRend10 As Double
	Private mdrfDed10 As Double
	Private mdrfDedDp10 As Double
	Private mdrfDedPrevOfic10 As Double
	Private mdrfDedPensaoAl10 As Double
	Private mdrfDedPrevPriv10 As Double
	Private mdrfIR10 As Double
	Private mdrfRend11 As Double
	Private mdrfDed11 As Double
	Private mdrfDedDp11 As Double
	Private mdrfDedPrevOfic11 As Double
	Private mdrfDedPensaoAl11 As Double
	Private mdrfDedPrevPriv11 As Double
	Private mdrfIR11 As Double
	Private mdrfRend12 As Double
	Private mdrfDed12 As Double
	Private mdrfDedDp12 As Double
	Private mdrfDedPrevOfic12 As Double
	Private mdrfDedPensaoAl12 As Double
	Private mdrfDedPrevPriv12 As Double
	Private mdrfIR12 As Double
	Private mdrfRend13 As Double
	Private mdrfDed13 As Double
	Private mdrfDedDp13 As Double
	Private mdrfDedPrevOfic13 As Double
	Private mdrfDedPensaoAl13 As Double
	Private mdrfDedPrevPriv13 As Double
	Private mdrfIR13 As Double
	Private mdrfRend14 As Double
	Private mdrfDed14 As Double
	Private mdrfDedDp14 As Double
	Private mdrfDedPrevOfic14 As Double
	Private mdrfDedPensaoAl14 As Double
	Private mdrfDedPrevPriv14 As Double
	''' <summary>
	''' Last field of the block, the 98th, closing slot 14 of the seven-per-slot layout.
	''' </summary>
	Private mdrfIR14 As Double
	
	''' <summary>
	''' Start of a 14-slot category with one Double per slot. Each field is wrapped one-to-one by
	''' the public DiariasAjudaCusto property carrying the same two-digit suffix.
	''' </summary>
	Private mdrfDiariasAjudaCusto01 As Double
	Private mdrfDiariasAjudaCusto02 As Double
	Private mdrfDiariasAjudaCusto03 As Double
	Private mdrfDiariasAjudaCusto04 As Double
	Private mdrfDiariasAjudaCusto05 As Double
	Private mdrfDiariasAjudaCusto06 As Double
	Private mdrfDiariasAjudaCusto07 As Double
	Private mdrfDiariasAjudaCusto08 As Double
	Private mdrfDiariasAjudaCusto09 As Double
	Private mdrfDiariasAjudaCusto10 As Double
	Private mdrfDiariasAjudaCusto11 As Double
	Private mdrfDiariasAjudaCusto12 As Double
	Private mdrfDiariasAjudaCusto13 As Double
	Private mdrfDiariasAjudaCusto14 As Double
	
	''' <summary>
	''' Same 14-slot shape. Setting slot 01 to 1000 leaves slots 02 to 14 at 0, because nothing
	''' copies or spreads values between slots.
	''' </summary>
	Private mdrfIndenRescContrTrab01 As Double
	Private mdrfIndenRescContrTrab02 As Double
	Private mdrfIndenRescContrTrab03 As Double
	Private mdrfIndenRescContrTrab04 As Double
	Private mdrfIndenRescContrTrab05 As Double
	Private mdrfIndenRescContrTrab06 As Double
	Private mdrfIndenRescContrTrab07 As Double
	Private mdrfIndenRescContrTrab08 As Double
	Private mdrfIndenRescContrTrab09 As Double
	Private mdrfIndenRescContrTrab10 As Double
	Private mdrfIndenRescContrTrab11 As Double
	Private mdrfIndenRescContrTrab12 As Double
	Private mdrfIndenRescContrTrab13 As Double
	Private mdrfIndenRescContrTrab14 As Double
	
	''' <summary>
	''' Another one-per-slot category of 14 Doubles, each with a matching AbonoPecuniario property.
	''' </summary>
	Private mdrfAbonoPecuniario01 As Double
	Private mdrfAbonoPecuniario02 As Double
	Private mdrfAbonoPecuniario03 As Double
	Private mdrfAbonoPecuniario04 As Double
	Private mdrfAbonoPecuniario05 As Double
	Private mdrfAbonoPecuniario06 As Double
	Private mdrfAbonoPecuniario07 As Double
	Private mdrfAbonoPecuniario08 As Double
	Private mdrfAbonoPecuniario09 As Double
	Private mdrfAbonoPecuniario10 As Double
	Private mdrfAbonoPecuniario11 As Double
	Private mdrfAbonoPecuniario12 As Double
	Private mdrfAbonoPecuniario13 As Double
	Private mdrfAbonoPecuniario14 As Double
	
	''' <summary>
	''' 14 Doubles for PensaoAposRefor, each paired by suffix with its property.
	''' </summary>
	Private mdrfPensaoAposRefor01 As Double
	Private mdrfPensaoAposRefor02 As Double
	Private mdrfPensaoAposRefor03 As Double
	Private mdrfPensaoAposRefor04 As Double
	Private mdrfPensaoAposRefor05 As Double
	Private mdrfPensaoAposRefor06 As Double
	Private mdrfPensaoAposRefor07 As Double
	Private mdrfPensaoAposRefor08 As Double
	Private mdrfPensaoAposRefor09 As Double
	Private mdrfPensaoAposRefor10 As Double
	Private mdrfPensaoAposRefor11 As Double
	Private mdrfPensaoAposRefor12 As Double
	Private mdrfPensaoAposRefor13 As Double
	Private mdrfPensaoAposRefor14 As Double
	
	''' <summary>
	''' 14 Doubles for ParcIsentaAposent, each paired by suffix with its property.
	''' </summary>
	Private mdrfParcIsentaAposent01 As Double
	Private mdrfParcIsentaAposent02 As Double
	Private mdrfParcIsentaAposent03 As Double
	Private mdrfParcIsentaAposent04 As Double
	Private mdrfParcIsentaAposent05 As Double
	Private mdrfParcIsentaAposent06 As Double
	Private mdrfParcIsentaAposent07 As Double
	Private mdrfParcIsentaAposent08 As Double
	Private mdrfParcIsentaAposent09 As Double
	Private mdrfParcIsentaAposent10 As Double
	Private mdrfParcIsentaAposent11 As Double
	Private mdrfParcIsentaAposent12 As Double
	Private mdrfParcIsentaAposent13 As Double
	Private mdrfParcIsentaAposent14 As Double
	
	''' <summary>
	''' Standalone Double with no slot number, unlike the groups around it. It defaults to 0.0.
	''' </summary>
	Private mdrfLucrosDividPagos1996 As Double
	Private mdrfVlrPagTitualSocioEPP As Double
	''' <summary>
	''' String label declared next to the OutrRendIsentos amounts. As a String field it is Nothing
	''' until assigned, and no code ties it to any particular slot.
	''' </summary>
	Private mdrfOutrRendIsentosDenom As String
	''' <summary>
	''' 14 Doubles whose properties are declared in two places in the class. Declaration order has
	''' no effect, because each property is bound by name.
	''' </summary>
	Private mdrfOutrRendIsentos01 As Double
	Private mdrfOutrRendIsentos02 As Double
	Private mdrfOutrRendIsentos03 As Double
	Private mdrfOutrRendIsentos04 As Double
	Private mdrfOutrRendIsentos05 As Double
	Private mdrfOutrRendIsentos06 As Double
	Private mdrfOutrRendIsentos07 As Double
	Private mdrfOutrRendIsentos08 As Double
	Private mdrfOutrRendIsentos09 As Double
	Private mdrfOutrRendIsentos10 As Double
	Private mdrfOutrRendIsentos11 As Double
	Private mdrfOutrRendIsentos12 As Double
	Private mdrfOutrRendIsentos13 As Double
	Private mdrfOutrRendIsentos14 As Double
	
	''' <summary>
	''' 14 Doubles for MedicoResidente, each wrapped by a property of the same suffix.
	''' </summary>
	Private mdrfMedicoResidente01 As Double
	Private mdrfMedicoResidente02 As Double
	Private mdrfMedicoResidente03 As Double
	Private mdrfMedicoResidente04 As Double
	Private mdrfMedicoResidente05 As Double
	Private mdrfMedicoResidente06 As Double
	Private mdrfMedicoResidente07 As Double
	Private mdrfMedicoResidente08 As Double
	Private mdrfMedicoResidente09 As Double
	Private mdrfMedicoResidente10 As Double
	Private mdrfMedicoResidente11 As Double
	Private mdrfMedicoResidente12 As Double
	Private mdrfMedicoResidente13 As Double
	Private mdrfMedicoResidente14 As Double
	
	''' <summary>
	''' 14 Doubles for VoluntarioFifa, each wrapped by a property of the same suffix.
	''' </summary>
	Private mdrfVoluntarioFifa01 As Double
	Private mdrfVoluntarioFifa02 As Double
	Private mdrfVoluntarioFifa03 As Double
	Private mdrfVoluntarioFifa04 As Double
	Private mdrfVoluntarioFifa05 As Double
	Private mdrfVoluntarioFifa06 As Double
	Private mdrfVoluntarioFifa07 As Double
	Private mdrfVoluntarioFifa08 As Double
	Private mdrfVoluntarioFifa09 As Double
	Private mdrfVoluntarioFifa10 As Double
	Private mdrfVoluntarioFifa11 As Double
	Private mdrfVoluntarioFifa12 As Double
	Private mdrfVoluntarioFifa13 As Double
	Private mdrfVoluntarioFifa14 As Double
	
	''' <summary>
	''' Integer fields holding -2,147,483,648 to 2,147,483,647 and defaulting to 0. No property in
	''' this class reads or writes them.
	''' </summary>
	Private mdrfCodPessoa As Integer
	Private mdrfNroMatrExterno As Integer
	''' <summary>
	''' Exposes mdrfDiariasAjudaCusto01 unchanged. In the Get, assigning to the property's own name
	''' sets the value returned when the block ends, which is the VB equivalent of Return. The Set
	''' stores Value as given, so negatives, 0 and NaN are all accepted.
	''' </summary>
	Public Property DiariasAjudaCusto01() As Double
		Get
			DiariasAjudaCusto01 = mdrfDiariasAjudaCusto01
		End Get
		Set(Value As Double)
			' Setting 150.75 and reading it back returns exactly 150.75, since 150 + 3/4 is exact
			' in binary. A value like 0.1 is stored as the nearest Double, so adding 0.1 and 0.2
			' from two slots gives 0.30000000000000004.
			mdrfDiariasAjudaCusto01 = Value
		End Set
	End Property
	''' <summary>
	''' Each numbered property maps only to the field with the same suffix. Adding a slot therefore
	''' means declaring both a field and a property with matching digits, because nothing indexes
	''' them by number.
	''' </summary>
	Public Property DiariasAjudaCusto02() As Double
		Get
			DiariasAjudaCusto02 = mdrfDiariasAjudaCusto02
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto02 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto03() As Double
		Get
			DiariasAjudaCusto03 = mdrfDiariasAjudaCusto03
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto03 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto04() As Double
		Get
			DiariasAjudaCusto04 = mdrfDiariasAjudaCusto04
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto04 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto05() As Double
		Get
			DiariasAjudaCusto05 = mdrfDiariasAjudaCusto05
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto05 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto06() As Double
		Get
			DiariasAjudaCusto06 = mdrfDiariasAjudaCusto06
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto06 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto07() As Double
		Get
			DiariasAjudaCusto07 = mdrfDiariasAjudaCusto07
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto07 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto08() As Double
		Get
			DiariasAjudaCusto08 = mdrfDiariasAjudaCusto08
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto08 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto09() As Double
		Get
			DiariasAjudaCusto09 = mdrfDiariasAjudaCusto09
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto09 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto10() As Double
		Get
			DiariasAjudaCusto10 = mdrfDiariasAjudaCusto10
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto10 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto11() As Double
		Get
			DiariasAjudaCusto11 = mdrfDiariasAjudaCusto11
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto11 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto12() As Double
		Get
			DiariasAjudaCusto12 = mdrfDiariasAjudaCusto12
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto12 = Value
		End Set
	End Property
	Public Property DiariasAjudaCusto13() As Double
		Get
			DiariasAjudaCusto13 = mdrfDiariasAjudaCusto13
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto13 = Value
		End Set
	End Property
	''' <summary>
	''' Slot 14 is the last of this category. Since there is no array, reading all 14 values takes
	''' 14 separate property accesses.
	''' </summary>
	Public Property DiariasAjudaCusto14() As Double
		Get
			DiariasAjudaCusto14 = mdrfDiariasAjudaCusto14
		End Get
		Set(Value As Double)
			mdrfDiariasAjudaCusto14 = Value
		End Set
	End Property
	''' <summary>
	''' Starts the IndenRescContrTrab properties, which pass values straight through. A second Set
	''' replaces the first rather than adding to it, so setting 500 and then 200 leaves 200.
	''' </summary>
	Public Property IndenRescContrTrab01() As Double
		Get
			IndenRescContrTrab01 = mdrfIndenRescContrTrab01
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab01 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab02() As Double
		Get
			IndenRescContrTrab02 = mdrfIndenRescContrTrab02
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab02 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab03() As Double
		Get
			IndenRescContrTrab03 = mdrfIndenRescContrTrab03
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab03 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab04() As Double
		Get
			IndenRescContrTrab04 = mdrfIndenRescContrTrab04
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab04 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab05() As Double
		Get
			IndenRescContrTrab05 = mdrfIndenRescContrTrab05
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab05 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab06() As Double
		Get
			IndenRescContrTrab06 = mdrfIndenRescContrTrab06
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab06 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab07() As Double
		Get
			IndenRescContrTrab07 = mdrfIndenRescContrTrab07
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab07 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab08() As Double
		Get
			IndenRescContrTrab08 = mdrfIndenRescContrTrab08
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab08 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab09() As Double
		Get
			IndenRescContrTrab09 = mdrfIndenRescContrTrab09
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab09 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab10() As Double
		Get
			IndenRescContrTrab10 = mdrfIndenRescContrTrab10
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab10 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab11() As Double
		Get
			IndenRescContrTrab11 = mdrfIndenRescContrTrab11
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab11 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab12() As Double
		Get
			IndenRescContrTrab12 = mdrfIndenRescContrTrab12
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab12 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab13() As Double
		Get
			IndenRescContrTrab13 = mdrfIndenRescContrTrab13
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab13 = Value
		End Set
	End Property
	Public Property IndenRescContrTrab14() As Double
		Get
			IndenRescContrTrab14 = mdrfIndenRescContrTrab14
		End Get
		Set(Value As Double)
			mdrfIndenRescContrTrab14 = Value
		End Set
	End Property
	''' <summary>
	''' Before any Set, the Get returns 0.0 because Double fields are zero-initialised with the
	''' object. A caller therefore cannot tell an unset slot from one explicitly set to 0.
	''' </summary>
	Public Property AbonoPecuniario01() As Double
		Get
			AbonoPecuniario01 = mdrfAbonoPecuniario01
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario01 = Value
		End Set
	End Property
	Public Property AbonoPecuniario02() As Double
		Get
			AbonoPecuniario02 = mdrfAbonoPecuniario02
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario02 = Value
		End Set
	End Property
	Public Property AbonoPecuniario03() As Double
		Get
			AbonoPecuniario03 = mdrfAbonoPecuniario03
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario03 = Value
		End Set
	End Property
	Public Property AbonoPecuniario04() As Double
		Get
			AbonoPecuniario04 = mdrfAbonoPecuniario04
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario04 = Value
		End Set
	End Property
	Public Property AbonoPecuniario05() As Double
		Get
			AbonoPecuniario05 = mdrfAbonoPecuniario05
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario05 = Value
		End Set
	End Property
	Public Property AbonoPecuniario06() As Double
		Get
			AbonoPecuniario06 = mdrfAbonoPecuniario06
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario06 = Value
		End Set
	End Property
	Public Property AbonoPecuniario07() As Double
		Get
			AbonoPecuniario07 = mdrfAbonoPecuniario07
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario07 = Value
		End Set
	End Property
	Public Property AbonoPecuniario08() As Double
		Get
			AbonoPecuniario08 = mdrfAbonoPecuniario08
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario08 = Value
		End Set
	End Property
	Public Property AbonoPecuniario09() As Double
		Get
			AbonoPecuniario09 = mdrfAbonoPecuniario09
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario09 = Value
		End Set
	End Property
	Public Property AbonoPecuniario10() As Double
		Get
			AbonoPecuniario10 = mdrfAbonoPecuniario10
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario10 = Value
		End Set
	End Property
	Public Property AbonoPecuniario11() As Double
		Get
			AbonoPecuniario11 = mdrfAbonoPecuniario11
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario11 = Value
		End Set
	End Property
	Public Property AbonoPecuniario12() As Double
		Get
			AbonoPecuniario12 = mdrfAbonoPecuniario12
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario12 = Value
		End Set
	End Property
	Public Property AbonoPecuniario13() As Double
		Get
			AbonoPecuniario13 = mdrfAbonoPecuniario13
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario13 = Value
		End Set
	End Property
	Public Property AbonoPecuniario14() As Double
		Get
			AbonoPecuniario14 = mdrfAbonoPecuniario14
		End Get
		Set(Value As Double)
			mdrfAbonoPecuniario14 = Value
		End Set
	End Property
	''' <summary>
	''' Both Get and Set are public, so any code in the same assembly (the class is Friend) can
	''' change the amount at any time, and nothing records whether a slot was modified.
	''' </summary>
	Public Property PensaoAposRefor01() As Double
		Get
			PensaoAposRefor01 = mdrfPensaoAposRefor01
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor01 = Value
		End Set
	End Property
	Public Property PensaoAposRefor02() As Double
		Get
			PensaoAposRefor02 = mdrfPensaoAposRefor02
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor02 = Value
		End Set
	End Property
	Public Property PensaoAposRefor03() As Double
		Get
			PensaoAposRefor03 = mdrfPensaoAposRefor03
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor03 = Value
		End Set
	End Property
	Public Property PensaoAposRefor04() As Double
		Get
			PensaoAposRefor04 = mdrfPensaoAposRefor04
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor04 = Value
		End Set
	End Property
	Public Property PensaoAposRefor05() As Double
		Get
			PensaoAposRefor05 = mdrfPensaoAposRefor05
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor05 = Value
		End Set
	End Property
	Public Property PensaoAposRefor06() As Double
		Get
			PensaoAposRefor06 = mdrfPensaoAposRefor06
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor06 = Value
		End Set
	End Property
	Public Property PensaoAposRefor07() As Double
		Get
			PensaoAposRefor07 = mdrfPensaoAposRefor07
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor07 = Value
		End Set
	End Property
	Public Property PensaoAposRefor08() As Double
		Get
			PensaoAposRefor08 = mdrfPensaoAposRefor08
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor08 = Value
		End Set
	End Property
	Public Property PensaoAposRefor09() As Double
		Get
			PensaoAposRefor09 = mdrfPensaoAposRefor09
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor09 = Value
		End Set
	End Property
	Public Property PensaoAposRefor10() As Double
		Get
			PensaoAposRefor10 = mdrfPensaoAposRefor10
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor10 = Value
		End Set
	End Property
	Public Property PensaoAposRefor11() As Double
		Get
			PensaoAposRefor11 = mdrfPensaoAposRefor11
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor11 = Value
		End Set
	End Property
	Public Property PensaoAposRefor12() As Double
		Get
			PensaoAposRefor12 = mdrfPensaoAposRefor12
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor12 = Value
		End Set
	End Property
	Public Property PensaoAposRefor13() As Double
		Get
			PensaoAposRefor13 = mdrfPensaoAposRefor13
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor13 = Value
		End Set
	End Property
	Public Property PensaoAposRefor14() As Double
		Get
			PensaoAposRefor14 = mdrfPensaoAposRefor14
		End Get
		Set(Value As Double)
			mdrfPensaoAposRefor14 = Value
		End Set
	End Property
	''' <summary>
	''' The setter takes Value ByVal as a Double. A caller in a file with Option Strict Off may pass
	''' a String such as "abc", and that caller's own implicit conversion raises
	''' InvalidCastException before this setter runs.
	''' </summary>
	Public Property ParcIsentaAposent01() As Double
		Get
			ParcIsentaAposent01 = mdrfParcIsentaAposent01
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent01 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent02() As Double
		Get
			ParcIsentaAposent02 = mdrfParcIsentaAposent02
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent02 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent03() As Double
		Get
			ParcIsentaAposent03 = mdrfParcIsentaAposent03
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent03 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent04() As Double
		Get
			ParcIsentaAposent04 = mdrfParcIsentaAposent04
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent04 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent05() As Double
		Get
			ParcIsentaAposent05 = mdrfParcIsentaAposent05
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent05 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent06() As Double
		Get
			ParcIsentaAposent06 = mdrfParcIsentaAposent06
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent06 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent07() As Double
		Get
			ParcIsentaAposent07 = mdrfParcIsentaAposent07
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent07 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent08() As Double
		Get
			ParcIsentaAposent08 = mdrfParcIsentaAposent08
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent08 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent09() As Double
		Get
			ParcIsentaAposent09 = mdrfParcIsentaAposent09
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent09 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent10() As Double
		Get
			ParcIsentaAposent10 = mdrfParcIsentaAposent10
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent10 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent11() As Double
		Get
			ParcIsentaAposent11 = mdrfParcIsentaAposent11
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent11 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent12() As Double
		Get
			ParcIsentaAposent12 = mdrfParcIsentaAposent12
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent12 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent13() As Double
		Get
			ParcIsentaAposent13 = mdrfParcIsentaAposent13
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent13 = Value
		End Set
	End Property
	Public Property ParcIsentaAposent14() As Double
		Get
			ParcIsentaAposent14 = mdrfParcIsentaAposent14
		End Get
		Set(Value As Double)
			mdrfParcIsentaAposent14 = Value
		End Set
	End Property
	''' <summary>
	''' Single amount with no slot split. The Get returns mdrfLucrosDividPagos1996 exactly as
	''' stored.
	''' </summary>
	Public Property LucrosDividPagos1996() As Double
		Get
			LucrosDividPagos1996 = mdrfLucrosDividPagos1996
		End Get
		Set(Value As Double)
			mdrfLucrosDividPagos1996 = Value
		End Set
	End Property
	''' <summary>
	''' Single Double with no slot number, following the same pass-through get and store behaviour.
	''' The property name matches its field's spelling exactly.
	''' </summary>
	Public Property VlrPagTitualSocioEPP() As Double
		Get
			VlrPagTitualSocioEPP = mdrfVlrPagTitualSocioEPP
		End Get
		Set(Value As Double)
			mdrfVlrPagTitualSocioEPP = Value
		End Set
	End Property
	''' <summary>
	''' The only String property in the class. Its Get returns Nothing until a value is set, so
	''' calling .Length on the result first raises NullReferenceException. No code links it to the
	''' OutrRendIsentos amounts.
	''' </summary>
	Public Property OutrRendIsentosDenom() As String
		Get
			OutrRendIsentosDenom = mdrfOutrRendIsentosDenom
		End Get
		Set(Value As String)
			mdrfOutrRendIsentosDenom = Value
		End Set
	End Property
	''' <summary>
	''' Slot 01 of OutrRendIsentos. Its slots 02 to 14 are declared further down, after the
	''' VoluntarioFifa properties, and behave identically.
	''' </summary>
	Public Property OutrRendIsentos01() As Double
		Get
			OutrRendIsentos01 = mdrfOutrRendIsentos01
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos01 = Value
		End Set
	End Property
	''' <summary>
	''' Begins the MedicoResidente properties, which pass values straight through. Rounding, if any
	''' is wanted, is left to the caller, because a value such as 1234.567 is stored and returned
	''' unchanged.
	''' </summary>
	Public Property MedicoResidente01() As Double
		Get
			MedicoResidente01 = mdrfMedicoResidente01
		End Get
		Set(Value As Double)
			mdrfMedicoResidente01 = Value
		End Set
	End Property
	Public Property MedicoResidente02() As Double
		Get
			MedicoResidente02 = mdrfMedicoResidente02
		End Get
		Set(Value As Double)
			mdrfMedicoResidente02 = Value
		End Set
	End Property
	Public Property MedicoResidente03() As Double
		Get
			MedicoResidente03 = mdrfMedicoResidente03
		End Get
		Set(Value As Double)
			mdrfMedicoResidente03 = Value
		End Set
	End Property
	Public Property MedicoResidente04() As Double
		Get
			MedicoResidente04 = mdrfMedicoResidente04
		End Get
		Set(Value As Double)
			mdrfMedicoResidente04 = Value
		End Set
	End Property
	Public Property MedicoResidente05() As Double
		Get
			MedicoResidente05 = mdrfMedicoResidente05
		End Get
		Set(Value As Double)
			mdrfMedicoResidente05 = Value
		End Set
	End Property
	Public Property MedicoResidente06() As Double
		Get
			MedicoResidente06 = mdrfMedicoResidente06
		End Get
		Set(Value As Double)
			mdrfMedicoResidente06 = Value
		End Set
	End Property
	Public Property MedicoResidente07() As Double
		Get
			MedicoResidente07 = mdrfMedicoResidente07
		End Get
		Set(Value As Double)
			mdrfMedicoResidente07 = Value
		End Set
	End Property
	Public Property MedicoResidente08() As Double
		Get
			MedicoResidente08 = mdrfMedicoResidente08
		End Get
		Set(Value As Double)
			mdrfMedicoResidente08 = Value
		End Set
	End Property
	Public Property MedicoResidente09() As Double
		Get
			MedicoResidente09 = mdrfMedicoResidente09
		End Get
		Set(Value As Double)
			mdrfMedicoResidente09 = Value
		End Set
	End Property
	Public Property MedicoResidente10() As Double
		Get
			MedicoResidente10 = mdrfMedicoResidente10
		End Get
		Set(Value As Double)
			mdrfMedicoResidente10 = Value
		End Set
	End Property
	Public Property MedicoResidente11() As Double
		Get
			MedicoResidente11 = mdrfMedicoResidente11
		End Get
		Set(Value As Double)
			mdrfMedicoResidente11 = Value
		End Set
	End Property
	Public Property MedicoResidente12() As Double
		Get
			MedicoResidente12 = mdrfMedicoResidente12
		End Get
		Set(Value As Double)
			mdrfMedicoResidente12 = Value
		End Set
	End Property
	Public Property MedicoResidente13() As Double
		Get
			MedicoResidente13 = mdrfMedicoResidente13
		End Get
		Set(Value As Double)
			mdrfMedicoResidente13 = Value
		End Set
	End Property
	Public Property MedicoResidente14() As Double
		Get
			MedicoResidente14 = mdrfMedicoResidente14
		End Get
		Set(Value As Double)
			mdrfMedicoResidente14 = Value
		End Set
	End Property
	''' <summary>
	''' Begins the VoluntarioFifa properties. Like every slot property here, it keeps its slot apart
	''' from the others, so a total across 01 to 14 has to be built by the caller.
	''' </summary>
	Public Property VoluntarioFifa01() As Double
		Get
			VoluntarioFifa01 = mdrfVoluntarioFifa01
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa01 = Value
		End Set
	End Property
	Public Property VoluntarioFifa02() As Double
		Get
			VoluntarioFifa02 = mdrfVoluntarioFifa02
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa02 = Value
		End Set
	End Property
	Public Property VoluntarioFifa03() As Double
		Get
			VoluntarioFifa03 = mdrfVoluntarioFifa03
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa03 = Value
		End Set
	End Property
	Public Property VoluntarioFifa04() As Double
		Get
			VoluntarioFifa04 = mdrfVoluntarioFifa04
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa04 = Value
		End Set
	End Property
	Public Property VoluntarioFifa05() As Double
		Get
			VoluntarioFifa05 = mdrfVoluntarioFifa05
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa05 = Value
		End Set
	End Property
	Public Property VoluntarioFifa06() As Double
		Get
			VoluntarioFifa06 = mdrfVoluntarioFifa06
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa06 = Value
		End Set
	End Property
	Public Property VoluntarioFifa07() As Double
		Get
			VoluntarioFifa07 = mdrfVoluntarioFifa07
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa07 = Value
		End Set
	End Property
	Public Property VoluntarioFifa08() As Double
		Get
			VoluntarioFifa08 = mdrfVoluntarioFifa08
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa08 = Value
		End Set
	End Property
	Public Property VoluntarioFifa09() As Double
		Get
			VoluntarioFifa09 = mdrfVoluntarioFifa09
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa09 = Value
		End Set
	End Property
	Public Property VoluntarioFifa10() As Double
		Get
			VoluntarioFifa10 = mdrfVoluntarioFifa10
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa10 = Value
		End Set
	End Property
	Public Property VoluntarioFifa11() As Double
		Get
			VoluntarioFifa11 = mdrfVoluntarioFifa11
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa11 = Value
		End Set
	End Property
	Public Property VoluntarioFifa12() As Double
		Get
			VoluntarioFifa12 = mdrfVoluntarioFifa12
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa12 = Value
		End Set
	End Property
	Public Property VoluntarioFifa13() As Double
		Get
			VoluntarioFifa13 = mdrfVoluntarioFifa13
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa13 = Value
		End Set
	End Property
	Public Property VoluntarioFifa14() As Double
		Get
			VoluntarioFifa14 = mdrfVoluntarioFifa14
		End Get
		Set(Value As Double)
			mdrfVoluntarioFifa14 = Value
		End Set
	End Property
	''' <summary>
	''' Continues the OutrRendIsentos slots from slot 01, which is declared earlier next to the
	''' denomination string.
	''' </summary>
	Public Property OutrRendIsentos02() As Double
		Get
			OutrRendIsentos02 = mdrfOutrRendIsentos02
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos02 = Value
		End Set
	End Property
	Public Property OutrRendIsentos03() As Double
		Get
			OutrRendIsentos03 = mdrfOutrRendIsentos03
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos03 = Value
		End Set
	End Property
	Public Property OutrRendIsentos04() As Double
		Get
			OutrRendIsentos04 = mdrfOutrRendIsentos04
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos04 = Value
		End Set
	End Property
	Public Property OutrRendIsentos05() As Double
		Get
			OutrRendIsentos05 = mdrfOutrRendIsentos05
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos05 = Value
		End Set
	End Property
	Public Property OutrRendIsentos06() As Double
		Get
			OutrRendIsentos06 = mdrfOutrRendIsentos06
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos06 = Value
		End Set
	End Property
	Public Property OutrRendIsentos07() As Double
		Get
			OutrRendIsentos07 = mdrfOutrRendIsentos07
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos07 = Value
		End Set
	End Property
	Public Property OutrRendIsentos08() As Double
		Get
			OutrRendIsentos08 = mdrfOutrRendIsentos08
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos08 = Value
		End Set
	End Property
	Public Property OutrRendIsentos09() As Double
		Get
			OutrRendIsentos09 = mdrfOutrRendIsentos09
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos09 = Value
		End Set
	End Property
	Public Property OutrRendIsentos10() As Double
		Get
			OutrRendIsentos10 = mdrfOutrRendIsentos10
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos10 = Value
		End Set
	End Property
	Public Property OutrRendIsentos11() As Double
		Get
			OutrRendIsentos11 = mdrfOutrRendIsentos11
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos11 = Value
		End Set
	End Property
	Public Property OutrRendIsentos12() As Double
		Get
			OutrRendIsentos12 = mdrfOutrRendIsentos12
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos12 = Value
		End Set
	End Property
	Public Property OutrRendIsentos13() As Double
		Get
			OutrRendIsentos13 = mdrfOutrRendIsentos13
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos13 = Value
		End Set
	End Property
	''' <summary>
	''' Last OutrRendIsentos slot, completing the 14 amounts that sit beside OutrRendIsentosDenom.
	''' </summary>
	Public Property OutrRendIsentos14() As Double
		Get
			OutrRendIsentos14 = mdrfOutrRendIsentos14
		End Get
		Set(Value As Double)
			mdrfOutrRendIsentos14 = Value
		End Set
	End Property
	''' <summary>
	''' Exposes mdrfDedPrevOfic01 from the seven-field slot block. Setting it leaves mdrfDed01 and
	''' the other fields of slot 01 untouched, so any relation between them is kept only by callers.
	''' </summary>
	Public Property DedPrevOfic01() As Double
		Get
			DedPrevOfic01 = mdrfDedPrevOfic01
		End Get
		Set(Value As Double)
			mdrfDedPrevOfic01 = Value
		End Set
	End Property
	''' <summary>
	''' Pass-through property for slot 01's DedPensaoAl field in the slot block.
	''' </summary>
	Public Property DedPensaoAl01() As Double
		Get
			DedPensaoAl01 = mdrfDedPensaoAl01
		End Get
		Set(Value As Double)
			mdrfDedPensaoAl01 = Value
		End Set
	End Property
	''' <summary>
	''' Pass-through property for slot 01's DedPrevPriv field, the third of the three slot 01
	''' deduction properties.
	''' </summary>
	Public Property DedPrevPriv01() As Double
		Get
			DedPrevPriv01 = mdrfDedPrevPriv01
		End Get
		Set(Value As Double)
			mdrfDedPrevPriv01 = Value
		End Set
	End Property
	''' <summary>
	''' Slot 02 deduction properties follow the same PrevOfic, PensaoAl, PrevPriv order as slot 01.
	''' </summary>
	Public Property DedPrevOfic02() As Double
		Get
			DedPrevOfic02 = mdrfDedPrevOfic02
		End Get
		Set(Value As Double)
			mdrfDedPrevOfic02 = Value
		End Set
	End Property
	Public Property DedPensaoAl02() As Double
		Get
			DedPensaoAl02 = mdrfDedPensaoAl02
		End Get
		Set(Value As Double)
			mdrfDedPensaoAl02 = Value
		End Set
	End Property
	Public Property DedPrevPriv02() As Double
		Get
			DedPrevPriv02 = mdrfDedPrevPriv02
		End Get
		Set(Value As Double)
			mdrfDedPrevPriv02 = Value
		End Set
	End Property
	''' <summary>
	''' Slot 04 properties are declared in the order PrevOfic, PrevPriv, PensaoAl, unlike slots 01
	''' and 02. The order has no effect, since each property is bound by name.
	''' </summary>
	Public Property DedPrevOfic04() As Double
		Get
			DedPrevOfic04 = mdrfDedPrevOfic04
		End Get
		Set(Value As Double)
			mdrfDedPrevOfic04 = Value
		End Set
	End Property
	Public Property DedPrevPriv04() As Double
		Get
			DedPrevPriv04 = mdrfDedPrevPriv04
		End Get
		Set(Value As Double)
			mdrfDedPrevPriv04 = Value
		End Set
	End Property
	Public Property DedPensaoAl04() As Double
		Get
			DedPensaoAl04 = mdrfDedPensaoAl04
		End Get
		Set(Value As Double)
			mdrfDedPensaoAl04 = Value
		End Set
	End Property
	''' <summary>
	''' Slot 06 deduction properties return to the PrevOfic, PensaoAl, PrevPriv order.
	''' </summary>
	Public Property DedPrevOfic06() As Double
		Get
			DedPrevOfic06 = mdrfDedPrevOfic06
		End Get
		Set(Value As Double)
			mdrfDedPrevOfic06 = Value
		End Set
	End Property
	Public Property DedPensaoAl06() As Double
		Get
			DedPensaoAl06 = mdrfDedPensaoAl06
		End Get
		Set(Value As Double)
			mdrfDedPensaoAl06 = Value
		End Set
	End Property
	Public Property DedPrevPriv06() As Double
		Get
			DedPrevPriv06 = mdrfDedPrevPriv06
		End Get
		Set(Value As Double)
			mdrfDedPrevPriv06 = Value
		End Set
	End Property
	''' <summary>
	''' Slot 07 deduction properties, using the same pass-through behaviour and the same PrevOfic,
	''' PensaoAl, PrevPriv order as slot 06.
	''' </summary>
	Public Property DedPrevOfic07() As Double
		Get
			DedPrevOfic07 = mdrfDedPrevOfic07
		End Get
		Set(Value As Double)
			mdrfDedPrevOfic07 = Value
		End Set
	End Property
	Public Property DedPensaoAl07() As Double
		Get
			DedPensaoAl07 = mdrfDedPensaoAl07
		End Get
		Set(Value As Double)
			mdrfDedPensaoAl07 = Value
		End Set
	End Property
	Public Property DedPrevPriv07() As Double
		Get
			DedPrevPriv07 = mdrfDedPrevPriv07
		End Get
		Set(Value As Double)
			mdrfDedPrevPriv07 = Value
		End Set
	End Property
	''' <summary>
	''' Last property in the class, exposing only mdrfDedPrevOfic08 from slot 08. Like the others,
	''' it returns 0.0 until set and stores any Double it is given.
	''' </summary>
	Public Property DedPrevOfic08() As Double
		Get
			DedPrevOfic08 = mdrfDedPrevOfic08
		End Get
		Set(Value As Double)
			mdrfDedPrevOfic08 = Value
		End Set
	End Property

End Class
