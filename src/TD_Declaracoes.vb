''' <summary>
''' Fixed-width record layouts in which every field is a VB6FixedString whose width is set in
''' InitializeUDT. There are four structures: a record with identification, name and
''' responsible-contact fields; a per-beneficiary detail record holding thirteen Rend/Dedc/IRRF
''' triplets; a trailer repeating those triplets next to a TotReg02 count; and a record made of one
''' filler. In every structure the widths passed in InitializeUDT add up to 730, so each record
''' spans positions 1 to 730 as the position comments show. A record must be built with New(...) or
''' have InitializeUDT called before its fields are used, because a structure's default value runs
''' no constructor. Clone copies the structure and then replaces each field with the result of that
''' field's own Clone, and the ICloneable method returns that same copy as Object.
''' </summary>
Friend Structure TD_Dirf012007
    Implements System.ICloneable

    ''' <summary>
    ''' Position comments read as 1-based inclusive start-end, width, then a picture where 9(n)
    ''' means n digits and X(n) n characters; each width must equal the size given to that field in
    ''' InitializeUDT or every later position shifts.
    ''' </summary>
    Dim Dir01NumSeq As VBLibrary.VB6FixedString        '1 - 8     8   9(08)
    Dim Dir01Tipo As VBLibrary.VB6FixedString        '9 - 9     1   X(01)
    Dim Dir01Cgc As VBLibrary.VB6FixedString        '10- 23    14   X(14)
    Dim Dir01NomArq As VBLibrary.VB6FixedString        '24- 27     4   X(04)
    Dim Dir01AnoRet As VBLibrary.VB6FixedString        '28- 31     4   9(04)

    '32  - 162   131  Campos necessários ao software receptor.

    Dim Dir01SEI As VBLibrary.VB6FixedString        '32- 32     1   9(01)
    ''' <summary>
    ''' Positions 32 to 42 hold one-character indicators plus the four-digit AnoRef at 37-40; the
    ''' indicators before AnoRef are 32-36 and those after it are 41-42.
    ''' </summary>
    Dim Dir01Decl As VBLibrary.VB6FixedString        '33- 33     1   9(01)
    Dim Dir01TpDecl As VBLibrary.VB6FixedString        '34- 34     1   9(01)
    Dim Dir01IdOrgaoFederal As VBLibrary.VB6FixedString        '35- 35     1   9(01)
    Dim Dir01IdTipoRend As VBLibrary.VB6FixedString        '36- 36     1   9(01)
    Dim Dir01AnoRef As VBLibrary.VB6FixedString        '37- 40     4   9(04)
    Dim Dir01IdDeclDep As VBLibrary.VB6FixedString        '41- 41     1   9(01)
    Dim Dir01IdSocioOst As VBLibrary.VB6FixedString        '42- 42     1   9(01)
    ''' <summary>
    ''' NomEmp is the widest named field before the contact block: 60 characters, 43 + 60 − 1 = 102.
    ''' </summary>
    Dim Dir01NomEmp As VBLibrary.VB6FixedString        '43-102    60   X(60)
    Dim Dir01CpfRespEst As VBLibrary.VB6FixedString        '103-113    11   9(11)
    Dim Dir01DataEvento As VBLibrary.VB6FixedString        '114-121    8   9(08)  
    Dim Dir01TipoEvento As VBLibrary.VB6FixedString        '122-122    1   9(01)
    ''' <summary>
    ''' Fill02 and Fill05 are padding with no other use in this structure, but they still fix
    ''' positions: without Fill02's 42 characters NroRecibo would start at 123 instead of 165.
    ''' </summary>
    Dim Dir01Fill02 As VBLibrary.VB6FixedString        '123-164   42   X(42)
    Dim Dir01NroRecibo As VBLibrary.VB6FixedString        '165-176   12   9(12)
    Dim Dir01Fill05 As VBLibrary.VB6FixedString        '177-405  229   X(229)

    '406 - 616   211  Campos necessários para contato de eventuais duvidas.
    Dim Dir01CpfResp As VBLibrary.VB6FixedString        '406-416    11   9(11)  CPF do responsavel
    Dim Dir01NomeResp As VBLibrary.VB6FixedString        '417-476    60   X(60)  Nome do responsavel.
    Dim Dir01DDDResp As VBLibrary.VB6FixedString        '477-480     4   9(04)  DDD resp
    Dim Dir01TelefoneResp As VBLibrary.VB6FixedString        '481-488     8   X(08)  Telefone do responsavel.
    Dim Dir01RamalResp As VBLibrary.VB6FixedString        '489-494     6   X(06)  Ramal.
    Dim Dir01FaxResp As VBLibrary.VB6FixedString        '495-502     8   X(08)  Fax.
    Dim Dir01E_mailResp As VBLibrary.VB6FixedString        '503-552    50   X(50)  e-mail
    ''' <summary>
    ''' Fill03 and Fill04 pad the record from 552 to exactly 730: 552 + 177 + 1 = 730.
    ''' </summary>
    Dim Dir01Fill03 As VBLibrary.VB6FixedString        '553-729   177   X(177)
    Dim Dir01Fill04 As VBLibrary.VB6FixedString        '730-730     1   X(1)

    ''' <summary>
    ''' The Boolean is never read, so New(True) and New(False) give the same record; both only run
    ''' InitializeUDT.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Widths sum to 730: 31 for positions 1-31, 374 for 32-405 and 325 for 406-730. Calling this
    ''' on a record already in use gives every field a new instance of its width, so it also
    ''' discards the values the record held.
    ''' </summary>
    Public Sub InitializeUDT()
        Dir01NumSeq = New VBLibrary.VB6FixedString(8)
        Dir01Tipo = New VBLibrary.VB6FixedString(1)
        Dir01Cgc = New VBLibrary.VB6FixedString(14)
        Dir01NomArq = New VBLibrary.VB6FixedString(4)
        Dir01AnoRet = New VBLibrary.VB6FixedString(4)
        Dir01SEI = New VBLibrary.VB6FixedString(1)
        Dir01Decl = New VBLibrary.VB6FixedString(1)
        Dir01TpDecl = New VBLibrary.VB6FixedString(1)
        Dir01IdOrgaoFederal = New VBLibrary.VB6FixedString(1)
        Dir01IdTipoRend = New VBLibrary.VB6FixedString(1)
        Dir01AnoRef = New VBLibrary.VB6FixedString(4)
        Dir01IdDeclDep = New VBLibrary.VB6FixedString(1)
        Dir01IdSocioOst = New VBLibrary.VB6FixedString(1)
        Dir01NomEmp = New VBLibrary.VB6FixedString(60)
        Dir01CpfRespEst = New VBLibrary.VB6FixedString(11)
        Dir01DataEvento = New VBLibrary.VB6FixedString(8)
        Dir01TipoEvento = New VBLibrary.VB6FixedString(1)
        Dir01Fill02 = New VBLibrary.VB6FixedString(42)
        Dir01NroRecibo = New VBLibrary.VB6FixedString(12)
        Dir01Fill05 = New VBLibrary.VB6FixedString(229)
        Dir01CpfResp = New VBLibrary.VB6FixedString(11)
        Dir01NomeResp = New VBLibrary.VB6FixedString(60)
        Dir01DDDResp = New VBLibrary.VB6FixedString(4)
        Dir01TelefoneResp = New VBLibrary.VB6FixedString(8)
        Dir01RamalResp = New VBLibrary.VB6FixedString(6)
        Dir01FaxResp = New VBLibrary.VB6FixedString(8)
        Dir01E_mailResp = New VBLibrary.VB6FixedString(50)
        Dir01Fill03 = New VBLibrary.VB6FixedString(177)
        Dir01Fill04 = New VBLibrary.VB6FixedString(1)
    End Sub

    ''' <summary>
    ''' Assigning Me to b copies the structure's field values, then each field of b is replaced by
    ''' the result of calling Clone on the same field of this record; all 29 fields are reassigned,
    ''' and a field added to the structure needs its own line here.
    ''' </summary>
    Public Function Clone() As TD_Dirf012007
        Dim b As TD_Dirf012007 = Me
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
        b.Dir01IdSocioOst = Dir01IdSocioOst.Clone()
        b.Dir01NomEmp = Dir01NomEmp.Clone()
        b.Dir01CpfRespEst = Dir01CpfRespEst.Clone()
        b.Dir01DataEvento = Dir01DataEvento.Clone()
        b.Dir01TipoEvento = Dir01TipoEvento.Clone()
        b.Dir01Fill02 = Dir01Fill02.Clone()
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

    ''' <summary>
    ''' Returns the typed copy from Clone boxed as Object; callers of the interface must cast back
    ''' to TD_Dirf012007 to reach the fields.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

End Structure


' Structure TD_Dirf022007 traz detalhes de beneficiários de retenção na fonte ou benefícios fiscais e apresenta:
'   1 registro por CPF/CNPJ por tipo de rendimento;
'   Registros por CPF's por tipo de rendimentos.

Friend Structure TD_Dirf022007
    Implements System.ICloneable

    ''' <summary>
    ''' Same positional convention as the record above: fields run contiguously from 1 to 730 and
    ''' each width matches InitializeUDT.
    ''' </summary>
    Dim Dir02NumSeq As VBLibrary.VB6FixedString        '1 - 8     8   9(08)
    Dim Dir02Tipo As VBLibrary.VB6FixedString        '9 - 9     1   X(01)
    Dim Dir02Cgc As VBLibrary.VB6FixedString        '10- 23    14   X(14)
    Dim Dir02CodRet As VBLibrary.VB6FixedString        '24- 27     4   X(04)
    Dim Dir02EspBenef As VBLibrary.VB6FixedString        '28- 28     1   9(01)
    ''' <summary>
    ''' CpfCgc is 14 digits wide; as its picture is 9(14), a shorter value needs padding to 14 to
    ''' keep NomeBenef at 43.
    ''' </summary>
    Dim Dir02CpfCgc As VBLibrary.VB6FixedString        '29- 42    14   9(14)
    Dim Dir02NomeBenef As VBLibrary.VB6FixedString        '43-102    60   X(60)

    ''' <summary>
    ''' Thirteen Rend/Dedc/IRRF triplets of 15 characters each follow, sized in InitializeUDT: 13 ×
    ''' 3 × 15 = 585 characters covering 103 to 687. Triplet n starts at 103 + 45 × (n − 1), so
    ''' Rend01 is 103-117, Dedc01 118-132, IRRF01 133-147, and Rend13 starts at 643.
    ''' </summary>
    Dim Dir02Rend01 As VBLibrary.VB6FixedString
    Dim Dir02Dedc01 As VBLibrary.VB6FixedString
    Dim Dir02IRRF01 As VBLibrary.VB6FixedString

    Dim Dir02Rend02 As VBLibrary.VB6FixedString
    Dim Dir02Dedc02 As VBLibrary.VB6FixedString
    Dim Dir02IRRF02 As VBLibrary.VB6FixedString

    Dim Dir02Rend03 As VBLibrary.VB6FixedString
    Dim Dir02Dedc03 As VBLibrary.VB6FixedString
    Dim Dir02IRRF03 As VBLibrary.VB6FixedString

    Dim Dir02Rend04 As VBLibrary.VB6FixedString
    Dim Dir02Dedc04 As VBLibrary.VB6FixedString
    Dim Dir02IRRF04 As VBLibrary.VB6FixedString

    Dim Dir02Rend05 As VBLibrary.VB6FixedString
    Dim Dir02Dedc05 As VBLibrary.VB6FixedString
    Dim Dir02IRRF05 As VBLibrary.VB6FixedString

    Dim Dir02Rend06 As VBLibrary.VB6FixedString
    Dim Dir02Dedc06 As VBLibrary.VB6FixedString
    Dim Dir02IRRF06 As VBLibrary.VB6FixedString

    Dim Dir02Rend07 As VBLibrary.VB6FixedString
    Dim Dir02Dedc07 As VBLibrary.VB6FixedString
    Dim Dir02IRRF07 As VBLibrary.VB6FixedString

    Dim Dir02Rend08 As VBLibrary.VB6FixedString
    Dim Dir02Dedc08 As VBLibrary.VB6FixedString
    Dim Dir02IRRF08 As VBLibrary.VB6FixedString

    Dim Dir02Rend09 As VBLibrary.VB6FixedString
    Dim Dir02Dedc09 As VBLibrary.VB6FixedString
    Dim Dir02IRRF09 As VBLibrary.VB6FixedString

    Dim Dir02Rend10 As VBLibrary.VB6FixedString
    Dim Dir02Dedc10 As VBLibrary.VB6FixedString
    Dim Dir02IRRF10 As VBLibrary.VB6FixedString

    Dim Dir02Rend11 As VBLibrary.VB6FixedString
    Dim Dir02Dedc11 As VBLibrary.VB6FixedString
    Dim Dir02IRRF11 As VBLibrary.VB6FixedString

    Dim Dir02Rend12 As VBLibrary.VB6FixedString
    Dim Dir02Dedc12 As VBLibrary.VB6FixedString
    Dim Dir02IRRF12 As VBLibrary.VB6FixedString

    Dim Dir02Rend13 As VBLibrary.VB6FixedString
    Dim Dir02Dedc13 As VBLibrary.VB6FixedString
    Dim Dir02IRRF13 As VBLibrary.VB6FixedString
    ''' <summary>
    ''' IdSitRend and IdSitDed take one character each at 688 and 689, right after IRRF13 ends at
    ''' 687, which is why UsoSRF starts at 690.
    ''' </summary>
    Dim Dir02IdSitRend As VBLibrary.VB6FixedString
    Dim Dir02IdSitDed As VBLibrary.VB6FixedString

    Dim Dir02UsoSRF As VBLibrary.VB6FixedString        '690-697     8   X(08)
    Dim Dir02TxMAtr As VBLibrary.VB6FixedString        '698-700     3   X(03)
    Dim Dir02Matri As VBLibrary.VB6FixedString        '701-729    29   X(29)
    Dim Dir02Fill02 As VBLibrary.VB6FixedString        '730-730     1   X(01)

    ''' <summary>
    ''' The Boolean is ignored; this only runs InitializeUDT.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Widths sum to 730: 102 for the seven identifying fields, 585 for the triplets, 2 for the two
    ''' one-character fields and 41 for the last four (8 + 3 + 29 + 1).
    ''' </summary>
    Public Sub InitializeUDT()
        Dir02NumSeq = New VBLibrary.VB6FixedString(8)
        Dir02Tipo = New VBLibrary.VB6FixedString(1)
        Dir02Cgc = New VBLibrary.VB6FixedString(14)
        Dir02CodRet = New VBLibrary.VB6FixedString(4)
        Dir02EspBenef = New VBLibrary.VB6FixedString(1)
        Dir02CpfCgc = New VBLibrary.VB6FixedString(14)
        Dir02NomeBenef = New VBLibrary.VB6FixedString(60)
        Dir02Rend01 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc01 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF01 = New VBLibrary.VB6FixedString(15)
        Dir02Rend02 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc02 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF02 = New VBLibrary.VB6FixedString(15)
        Dir02Rend03 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc03 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF03 = New VBLibrary.VB6FixedString(15)
        Dir02Rend04 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc04 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF04 = New VBLibrary.VB6FixedString(15)
        Dir02Rend05 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc05 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF05 = New VBLibrary.VB6FixedString(15)
        Dir02Rend06 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc06 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF06 = New VBLibrary.VB6FixedString(15)
        Dir02Rend07 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc07 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF07 = New VBLibrary.VB6FixedString(15)
        Dir02Rend08 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc08 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF08 = New VBLibrary.VB6FixedString(15)
        Dir02Rend09 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc09 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF09 = New VBLibrary.VB6FixedString(15)
        Dir02Rend10 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc10 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF10 = New VBLibrary.VB6FixedString(15)
        Dir02Rend11 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc11 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF11 = New VBLibrary.VB6FixedString(15)
        Dir02Rend12 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc12 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF12 = New VBLibrary.VB6FixedString(15)
        Dir02Rend13 = New VBLibrary.VB6FixedString(15)
        Dir02Dedc13 = New VBLibrary.VB6FixedString(15)
        Dir02IRRF13 = New VBLibrary.VB6FixedString(15)
        Dir02IdSitRend = New VBLibrary.VB6FixedString(1)
        Dir02IdSitDed = New VBLibrary.VB6FixedString(1)
        Dir02UsoSRF = New VBLibrary.VB6FixedString(8)
        Dir02TxMAtr = New VBLibrary.VB6FixedString(3)
        Dir02Matri = New VBLibrary.VB6FixedString(29)
        Dir02Fill02 = New VBLibrary.VB6FixedString(1)
    End Sub

    ''' <summary>
    ''' Same copy-then-replace pattern as the record above, reassigning all 52 fields; the order of
    ''' the lines has no effect, since each reads only this record's field.
    ''' </summary>
    Public Function Clone() As TD_Dirf022007
        Dim b As TD_Dirf022007 = Me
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
        b.Dir02IdSitDed = Dir02IdSitDed.Clone()
        b.Dir02UsoSRF = Dir02UsoSRF.Clone()
        b.Dir02TxMAtr = Dir02TxMAtr.Clone()
        b.Dir02Matri = Dir02Matri.Clone()
        b.Dir02Fill02 = Dir02Fill02.Clone()
        Return b
    End Function

    ''' <summary>
    ''' Boxes the typed copy from Clone as Object for ICloneable callers.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure

' Structure TD_Dirf032007 traz o trailer de detalhes de beneficiários de retenção na fonte ou benefícios fiscais e apresenta:
'   1 registro de trailer por CNPJ da pagadora/cessionária.

Friend Structure TD_Dirf032007
    Implements System.ICloneable

    Dim Dir03NumSeq As VBLibrary.VB6FixedString        '1 - 8     8   9(08)
    Dim Dir03Tipo As VBLibrary.VB6FixedString        '9 - 9     1   X(01)
    Dim Dir03Cgc As VBLibrary.VB6FixedString        '10- 23    14   9(14)
    Dim Dir03CodRet As VBLibrary.VB6FixedString        '24- 27     4   X(04)
    ''' <summary>
    ''' TotReg02 occupies 28-35, and Fill02 then pads to 102 so that Rend01 starts at 103, the same
    ''' position as in the detail record; triplet n therefore sits at the same positions in both
    ''' records.
    ''' </summary>
    Dim Dir03TotReg02 As VBLibrary.VB6FixedString        '28- 35     8   9(08)
    Dim Dir03Fill02 As VBLibrary.VB6FixedString        '36-102    67   X(67)
    ''' <summary>
    ''' The triplets use the same 15-character widths as the detail record, so the two records line
    ''' up field for field from 103 to 687.
    ''' </summary>
    Dim Dir03Rend01 As VBLibrary.VB6FixedString
    Dim Dir03Dedc01 As VBLibrary.VB6FixedString
    Dim Dir03IRRF01 As VBLibrary.VB6FixedString

    Dim Dir03Rend02 As VBLibrary.VB6FixedString
    Dim Dir03Dedc02 As VBLibrary.VB6FixedString
    Dim Dir03IRRF02 As VBLibrary.VB6FixedString

    Dim Dir03Rend03 As VBLibrary.VB6FixedString
    Dim Dir03Dedc03 As VBLibrary.VB6FixedString
    Dim Dir03IRRF03 As VBLibrary.VB6FixedString

    Dim Dir03Rend04 As VBLibrary.VB6FixedString
    Dim Dir03Dedc04 As VBLibrary.VB6FixedString
    Dim Dir03IRRF04 As VBLibrary.VB6FixedString

    Dim Dir03Rend05 As VBLibrary.VB6FixedString
    Dim Dir03Dedc05 As VBLibrary.VB6FixedString
    Dim Dir03IRRF05 As VBLibrary.VB6FixedString

    Dim Dir03Rend06 As VBLibrary.VB6FixedString
    Dim Dir03Dedc06 As VBLibrary.VB6FixedString
    Dim Dir03IRRF06 As VBLibrary.VB6FixedString

    Dim Dir03Rend07 As VBLibrary.VB6FixedString
    Dim Dir03Dedc07 As VBLibrary.VB6FixedString
    Dim Dir03IRRF07 As VBLibrary.VB6FixedString

    Dim Dir03Rend08 As VBLibrary.VB6FixedString
    Dim Dir03Dedc08 As VBLibrary.VB6FixedString
    Dim Dir03IRRF08 As VBLibrary.VB6FixedString

    Dim Dir03Rend09 As VBLibrary.VB6FixedString
    Dim Dir03Dedc09 As VBLibrary.VB6FixedString
    Dim Dir03IRRF09 As VBLibrary.VB6FixedString

    Dim Dir03Rend10 As VBLibrary.VB6FixedString
    Dim Dir03Dedc10 As VBLibrary.VB6FixedString
    Dim Dir03IRRF10 As VBLibrary.VB6FixedString

    Dim Dir03Rend11 As VBLibrary.VB6FixedString
    Dim Dir03Dedc11 As VBLibrary.VB6FixedString
    Dim Dir03IRRF11 As VBLibrary.VB6FixedString

    Dim Dir03Rend12 As VBLibrary.VB6FixedString
    Dim Dir03Dedc12 As VBLibrary.VB6FixedString
    Dim Dir03IRRF12 As VBLibrary.VB6FixedString

    Dim Dir03Rend13 As VBLibrary.VB6FixedString
    Dim Dir03Dedc13 As VBLibrary.VB6FixedString
    Dim Dir03IRRF13 As VBLibrary.VB6FixedString

    ''' <summary>
    ''' Fill03 starts at 688, where the detail record holds IdSitRend, IdSitDed and its last fields;
    ''' 688 + 42 − 1 = 729, leaving Fill04 for position 730.
    ''' </summary>
    Dim Dir03Fill03 As VBLibrary.VB6FixedString        '688-729    42   X(42)
    Dim Dir03Fill04 As VBLibrary.VB6FixedString        '730-730     1   X(1)

    ''' <summary>
    ''' The Boolean is ignored; this only runs InitializeUDT.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Widths sum to 730: 102 for the first six fields, 585 for the triplets, then 42 and 1 of
    ''' filler.
    ''' </summary>
    Public Sub InitializeUDT()
        Dir03NumSeq = New VBLibrary.VB6FixedString(8)
        Dir03Tipo = New VBLibrary.VB6FixedString(1)
        Dir03Cgc = New VBLibrary.VB6FixedString(14)
        Dir03CodRet = New VBLibrary.VB6FixedString(4)
        Dir03TotReg02 = New VBLibrary.VB6FixedString(8)
        Dir03Fill02 = New VBLibrary.VB6FixedString(67)
        Dir03Rend01 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc01 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF01 = New VBLibrary.VB6FixedString(15)
        Dir03Rend02 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc02 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF02 = New VBLibrary.VB6FixedString(15)
        Dir03Rend03 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc03 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF03 = New VBLibrary.VB6FixedString(15)
        Dir03Rend04 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc04 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF04 = New VBLibrary.VB6FixedString(15)
        Dir03Rend05 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc05 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF05 = New VBLibrary.VB6FixedString(15)
        Dir03Rend06 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc06 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF06 = New VBLibrary.VB6FixedString(15)
        Dir03Rend07 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc07 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF07 = New VBLibrary.VB6FixedString(15)
        Dir03Rend08 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc08 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF08 = New VBLibrary.VB6FixedString(15)
        Dir03Rend09 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc09 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF09 = New VBLibrary.VB6FixedString(15)
        Dir03Rend10 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc10 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF10 = New VBLibrary.VB6FixedString(15)
        Dir03Rend11 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc11 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF11 = New VBLibrary.VB6FixedString(15)
        Dir03Rend12 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc12 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF12 = New VBLibrary.VB6FixedString(15)
        Dir03Rend13 = New VBLibrary.VB6FixedString(15)
        Dir03Dedc13 = New VBLibrary.VB6FixedString(15)
        Dir03IRRF13 = New VBLibrary.VB6FixedString(15)
        Dir03Fill03 = New VBLibrary.VB6FixedString(42)
        Dir03Fill04 = New VBLibrary.VB6FixedString(1)
    End Sub

    ''' <summary>
    ''' Same copy-then-replace pattern as the other records, reassigning all 47 fields.
    ''' </summary>
    Public Function Clone() As TD_Dirf032007
        Dim b As TD_Dirf032007 = Me
        b.Dir03NumSeq = Dir03NumSeq.Clone()
        b.Dir03Tipo = Dir03Tipo.Clone()
        b.Dir03Cgc = Dir03Cgc.Clone()
        b.Dir03CodRet = Dir03CodRet.Clone()
        b.Dir03TotReg02 = Dir03TotReg02.Clone()
        b.Dir03Fill02 = Dir03Fill02.Clone()
        b.Dir03Rend01 = Dir03Rend01.Clone()
        b.Dir03Dedc01 = Dir03Dedc01.Clone()
        b.Dir03IRRF01 = Dir03IRRF01.Clone()
        b.Dir03Rend02 = Dir03Rend02.Clone()
        b.Dir03Dedc02 = Dir03Dedc02.Clone()
        b.Dir03IRRF02 = Dir03IRRF02.Clone()
        b.Dir03Rend03 = Dir03Rend03.Clone()
        b.Dir03Dedc03 = Dir03Dedc03.Clone()
        b.Dir03IRRF03 = Dir03IRRF03.Clone()
        b.Dir03Rend04 = Dir03Rend04.Clone()
        b.Dir03Dedc04 = Dir03Dedc04.Clone()
        b.Dir03IRRF04 = Dir03IRRF04.Clone()
        b.Dir03Rend05 = Dir03Rend05.Clone()
        b.Dir03Dedc05 = Dir03Dedc05.Clone()
        b.Dir03IRRF05 = Dir03IRRF05.Clone()
        b.Dir03Rend06 = Dir03Rend06.Clone()
        b.Dir03Dedc06 = Dir03Dedc06.Clone()
        b.Dir03IRRF06 = Dir03IRRF06.Clone()
        b.Dir03Rend07 = Dir03Rend07.Clone()
        b.Dir03Dedc07 = Dir03Dedc07.Clone()
        b.Dir03IRRF07 = Dir03IRRF07.Clone()
        b.Dir03Rend08 = Dir03Rend08.Clone()
        b.Dir03Dedc08 = Dir03Dedc08.Clone()
        b.Dir03IRRF08 = Dir03IRRF08.Clone()
        b.Dir03Rend09 = Dir03Rend09.Clone()
        b.Dir03Dedc09 = Dir03Dedc09.Clone()
        b.Dir03IRRF09 = Dir03IRRF09.Clone()
        b.Dir03Rend10 = Dir03Rend10.Clone()
        b.Dir03Dedc10 = Dir03Dedc10.Clone()
        b.Dir03IRRF10 = Dir03IRRF10.Clone()
        b.Dir03Rend11 = Dir03Rend11.Clone()
        b.Dir03Dedc11 = Dir03Dedc11.Clone()
        b.Dir03IRRF11 = Dir03IRRF11.Clone()
        b.Dir03Rend12 = Dir03Rend12.Clone()
        b.Dir03Dedc12 = Dir03Dedc12.Clone()
        b.Dir03IRRF12 = Dir03IRRF12.Clone()
        b.Dir03Rend13 = Dir03Rend13.Clone()
        b.Dir03Dedc13 = Dir03Dedc13.Clone()
        b.Dir03IRRF13 = Dir03IRRF13.Clone()
        b.Dir03Fill03 = Dir03Fill03.Clone()
        b.Dir03Fill04 = Dir03Fill04.Clone()
        Return b
    End Function

    ''' <summary>
    ''' Boxes the typed copy from Clone as Object for ICloneable callers.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure

' Structure TD_Dirf992007 = Trailer Geral_Mortagem de trailers finais.
' Traz somente a numeração de linhas válidas. 
' Carrega tambem, mesmo que zerados, mas sem uso, a mesma metragem utilizada pela RF, a GFIP e o SEFIP.
' FINALIDADE: Finalizar o arquivo com 730 Bytes, 4(QUATRO) a menos que a Dirf2007_RF por ser Grande e
'             ser menor que o tamanho padrao do Sefip e da Gfip(734).

Friend Structure TD_Dirf992007
    Implements System.ICloneable

    ''' <summary>
    ''' The whole record is one 730-character filler, so it matches the length of the other three
    ''' records without any named field.
    ''' </summary>
    Dim Dir99Fill01 As VBLibrary.VB6FixedString        '001-730   730   X(730)

    ''' <summary>
    ''' The Boolean is ignored; without this constructor or InitializeUDT the filler is never sized.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' A single width of 730 equals the sum of widths in each of the other three records.
    ''' </summary>
    Public Sub InitializeUDT()
        Dir99Fill01 = New VBLibrary.VB6FixedString(730)
    End Sub

    ''' <summary>
    ''' Copies the structure, then replaces its only field with that field's Clone result.
    ''' </summary>
    Public Function Clone() As TD_Dirf992007
        Dim b As TD_Dirf992007 = Me
        b.Dir99Fill01 = Dir99Fill01.Clone()
        Return b
    End Function

    ''' <summary>
    ''' Boxes the typed copy from Clone as Object for ICloneable callers.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
