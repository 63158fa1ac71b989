''' <summary>
''' Defines fixed-width record layouts as structures of VBLibrary.VB6FixedString fields: TD_Dirf03
''' and TD_Dirf99 each span 730 columns, and TD_Rais0 and TD_Rais1 each span 550. Every structure
''' follows the same pattern: a field list whose comments give contiguous column ranges, an
''' InitializeUDT that gives each field the width of its range, and a Clone that value-copies the
''' structure and then reassigns every field from that field's own Clone. A structure only gets its
''' sized fields from New(anyBoolean) or from an explicit InitializeUDT call. A structure made any
''' other way keeps default field values. Adding or resizing a field means changing its declaration,
''' its range comment, its InitializeUDT width and its Clone line together.
''' </summary>
Friend Structure TD_Dirf03
  Implements System.ICloneable

  ''' <summary>
  ''' Fields are declared in column order and each range starts one column after the previous one
  ''' ends. Each width given in InitializeUDT must equal its range's length, e.g. 010-023 is 23 - 10
  ''' + 1 = 14, the width of Dir03Cgc.
  ''' </summary>
  Public Dir03NumSeq As VBLibrary.VB6FixedString ' 001-008
  Public Dir03Tipo As VBLibrary.VB6FixedString ' 009-009
  Public Dir03Cgc As VBLibrary.VB6FixedString ' 010-023
  Public Dir03CodRet As VBLibrary.VB6FixedString ' 024-027
  Public Dir03TotReg02 As VBLibrary.VB6FixedString ' 028-035
  Public Dir03Fill02 As VBLibrary.VB6FixedString ' 036-102
  ''' <summary>
  ''' From here, 13 groups of Rend, Dedc and IRRF follow, each field 15 columns wide. One group
  ''' takes 45 columns, so group n starts at 103 + 45 × (n - 1). Group 13 therefore starts at 103 +
  ''' 540 = 643, as the Dir03Rend13 range shows.
  ''' </summary>
  Public Dir03Rend01 As VBLibrary.VB6FixedString ' 103-117
  Public Dir03Dedc01 As VBLibrary.VB6FixedString ' 118-132
  Public Dir03IRRF01 As VBLibrary.VB6FixedString ' 133-147
  Public Dir03Rend02 As VBLibrary.VB6FixedString ' 148-162
  Public Dir03Dedc02 As VBLibrary.VB6FixedString ' 163-177
  Public Dir03IRRF02 As VBLibrary.VB6FixedString ' 178-192
  Public Dir03Rend03 As VBLibrary.VB6FixedString ' 193-207
  Public Dir03Dedc03 As VBLibrary.VB6FixedString ' 208-222
  Public Dir03IRRF03 As VBLibrary.VB6FixedString ' 223-237
  Public Dir03Rend04 As VBLibrary.VB6FixedString ' 238-252
  Public Dir03Dedc04 As VBLibrary.VB6FixedString ' 253-267
  Public Dir03IRRF04 As VBLibrary.VB6FixedString ' 268-282
  Public Dir03Rend05 As VBLibrary.VB6FixedString ' 283-297
  Public Dir03Dedc05 As VBLibrary.VB6FixedString ' 298-312
  Public Dir03IRRF05 As VBLibrary.VB6FixedString ' 313-327
  Public Dir03Rend06 As VBLibrary.VB6FixedString ' 328-342
  Public Dir03Dedc06 As VBLibrary.VB6FixedString ' 343-357
  Public Dir03IRRF06 As VBLibrary.VB6FixedString ' 358-372
  Public Dir03Rend07 As VBLibrary.VB6FixedString ' 373-387
  Public Dir03Dedc07 As VBLibrary.VB6FixedString ' 388-402
  Public Dir03IRRF07 As VBLibrary.VB6FixedString ' 403-417
  Public Dir03Rend08 As VBLibrary.VB6FixedString ' 418-432
  Public Dir03Dedc08 As VBLibrary.VB6FixedString ' 433-447
  Public Dir03IRRF08 As VBLibrary.VB6FixedString ' 448-462
  Public Dir03Rend09 As VBLibrary.VB6FixedString ' 463-477
  Public Dir03Dedc09 As VBLibrary.VB6FixedString ' 478-492
  Public Dir03IRRF09 As VBLibrary.VB6FixedString ' 493-507
  Public Dir03Rend10 As VBLibrary.VB6FixedString ' 508-522
  Public Dir03Dedc10 As VBLibrary.VB6FixedString ' 523-537
  Public Dir03IRRF10 As VBLibrary.VB6FixedString ' 538-552
  Public Dir03Rend11 As VBLibrary.VB6FixedString ' 553-567
  Public Dir03Dedc11 As VBLibrary.VB6FixedString ' 568-582
  Public Dir03IRRF11 As VBLibrary.VB6FixedString ' 583-597
  Public Dir03Rend12 As VBLibrary.VB6FixedString ' 598-612
  Public Dir03Dedc12 As VBLibrary.VB6FixedString ' 613-627
  Public Dir03IRRF12 As VBLibrary.VB6FixedString ' 628-642
  Public Dir03Rend13 As VBLibrary.VB6FixedString ' 643-657
  Public Dir03Dedc13 As VBLibrary.VB6FixedString ' 658-672
  Public Dir03IRRF13 As VBLibrary.VB6FixedString ' 673-687
  ''' <summary>
  ''' The last group ends at 687. Dir03Fill03's 42 columns then reach 729, and the single column of
  ''' Dir03Fill04 brings the record to exactly 730.
  ''' </summary>
  Public Dir03Fill03 As VBLibrary.VB6FixedString ' 688-729
  Public Dir03Fill04 As VBLibrary.VB6FixedString ' 730-730

  ''' <summary>
  ''' The Boolean is never read; it only gives the structure a constructor that runs InitializeUDT,
  ''' so New TD_Dirf03(True) and New TD_Dirf03(False) give the same result.
  ''' </summary>
  Public Sub New(ByVal dummyArg As Boolean)
    InitializeUDT()
  End Sub

  ''' <summary>
  ''' Assigns a newly constructed fixed string of the listed width to every field, replacing what
  ''' the fields held before, so calling it on a filled record discards its contents. The widths
  ''' total 102 + 585 + 43 = 730: the header fields, the 39 group fields and the two trailing
  ''' fillers.
  ''' </summary>
  Public Sub InitializeUDT()
    Dir03NumSeq = New VBLibrary.VB6FixedString(8)
    Dir03Tipo = New VBLibrary.VB6FixedString(1)
    Dir03Cgc = New VBLibrary.VB6FixedString(14)
    Dir03CodRet = New VBLibrary.VB6FixedString(4)
    Dir03TotReg02 = New VBLibrary.VB6FixedString(8)
    ' Width 67 covers 036-102, the gap between Dir03TotReg02 ending at 035 and the first group
    ' starting at 103.
    Dir03Fill02 = New VBLibrary.VB6FixedString(67)
    ' Each of the 39 group fields from here to Dir03IRRF13 is 15 wide. Changing one width without
    ' its range comments moves every later column.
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
    ' 42 = 729 - 688 + 1, the span between the last group field and the final single column.
    Dir03Fill03 = New VBLibrary.VB6FixedString(42)
    Dir03Fill04 = New VBLibrary.VB6FixedString(1)
  End Sub

  ''' <summary>
  ''' Builds the copy in two steps. Assigning Me to b copies the structure by value, then every
  ''' field of b is reassigned from the matching field's Clone, so b does not just hold what the
  ''' value copy gave it. A field added to the structure but left out of this list keeps only the
  ''' value-copy result.
  ''' </summary>
  Public Function Clone() As TD_Dirf03
    Dim b As TD_Dirf03 = Me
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
  ''' Implements ICloneable by returning the typed Clone as Object. Because TD_Dirf03 is a structure
  ''' the result is boxed, and a caller going through ICloneable must cast it back to TD_Dirf03 to
  ''' reach the fields.
  ''' </summary>
  Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
    Return Clone()
  End Function
End Structure

''' <summary>
''' Holds one 730-column field spanning the whole record, the same total width as the 001-730 layout
''' of TD_Dirf03, so this record type has no separate columns.
''' </summary>
Friend Structure TD_Dirf99
  Implements System.ICloneable

  Public Dir99Fill01 As VBLibrary.VB6FixedString

  ''' <summary>
  ''' As in TD_Dirf03, the argument is ignored and only serves to run InitializeUDT.
  ''' </summary>
  Public Sub New(ByVal dummyArg As Boolean)
    InitializeUDT()
  End Sub

  Public Sub InitializeUDT()
    Dir99Fill01 = New VBLibrary.VB6FixedString(730)
  End Sub

  ''' <summary>
  ''' Same two-step copy as TD_Dirf03.Clone, with a single field to reassign after the value copy.
  ''' </summary>
  Public Function Clone() As TD_Dirf99
    Dim b As TD_Dirf99 = Me
    b.Dir99Fill01 = Dir99Fill01.Clone()
    Return b
  End Function

  ''' <summary>
  ''' Returns the typed Clone boxed as Object for ICloneable callers, who must cast it back to
  ''' TD_Dirf99.
  ''' </summary>
  Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
    Return Clone()
  End Function
End Structure

''' <summary>
''' Lays out a 550-column record whose fields run contiguously from 001 to 550. Its first four
''' fields occupy 001-023 with widths 6, 14, 2 and 1, the same positions and widths as the first
''' four fields of TD_Rais1.
''' </summary>
Friend Structure TD_Rais0
  Implements System.ICloneable

  ''' <summary>
  ''' Each range starts one column after the previous one ends, e.g. Rais00NomeResp at 040-079 is 79
  ''' - 40 + 1 = 40 columns, the width InitializeUDT gives it.
  ''' </summary>
  Public Rais00NumSeq As VBLibrary.VB6FixedString ' 001-006
  Public Rais00Cgc As VBLibrary.VB6FixedString ' 007-020
  Public Rais00Prefixo As VBLibrary.VB6FixedString ' 021-022
  Public Rais00Tipo As VBLibrary.VB6FixedString ' 023-023
  Public Rais00IndResp As VBLibrary.VB6FixedString ' 024-024
  Public Rais00InscrResp As VBLibrary.VB6FixedString ' 025-038
  Public Rais00TpInscrResp As VBLibrary.VB6FixedString ' 039-039
  Public Rais00NomeResp As VBLibrary.VB6FixedString ' 040-079
  Public Rais00EndResp As VBLibrary.VB6FixedString ' 080-119
  Public Rais00EndNroResp As VBLibrary.VB6FixedString ' 120-125
  Public Rais00EndComplResp As VBLibrary.VB6FixedString ' 126-146
  Public Rais00BaiResp As VBLibrary.VB6FixedString ' 147-165
  Public Rais00CepResp As VBLibrary.VB6FixedString ' 166-173
  Public Rais00CdMunResp As VBLibrary.VB6FixedString ' 174-180
  Public Rais00NmMun As VBLibrary.VB6FixedString ' 181-210
  Public Rais00UFResp As VBLibrary.VB6FixedString ' 211-212
  Public Rais00DDDTelFax As VBLibrary.VB6FixedString ' 213-214
  Public Rais00NroTelFax As VBLibrary.VB6FixedString ' 215-222
  Public Rais00Retifica As VBLibrary.VB6FixedString ' 223-223
  Public Rais00DtRetif As VBLibrary.VB6FixedString ' 224-231
  Public Rais00DtGeracao As VBLibrary.VB6FixedString ' 232-239
  Public Rais00EmailResp As VBLibrary.VB6FixedString ' 240-284
  Public Rais00Responsavel As VBLibrary.VB6FixedString ' 285-336
  ''' <summary>
  ''' Rais00Fill01 (337-356), Rais00Fill02 (392-549) and Rais00UltPos (550) take the columns not
  ''' used by named fields, so the record's last column is the one-column Rais00UltPos.
  ''' </summary>
  Public Rais00Fill01 As VBLibrary.VB6FixedString ' 337-356
  Public Rais00TamReg As VBLibrary.VB6FixedString ' 357-360
  Public Rais00CpfRespEntrega As VBLibrary.VB6FixedString ' 361-371
  Public Rais00CreaRetif As VBLibrary.VB6FixedString ' 372-383
  Public Rais00DtNascResp As VBLibrary.VB6FixedString ' 384-391
  Public Rais00Fill02 As VBLibrary.VB6FixedString ' 392-549
  Public Rais00UltPos As VBLibrary.VB6FixedString ' 550-550

  ''' <summary>
  ''' The Boolean is not read; any value runs InitializeUDT and yields the same sized fields.
  ''' </summary>
  Public Sub New(ByVal dummyArg As Boolean)
    InitializeUDT()
  End Sub

  ''' <summary>
  ''' Replaces every field with a new fixed string of its range's width, and the 30 widths must add
  ''' up to 550. For example, Rais00Fill02 gets 158 because 549 - 392 + 1 = 158, the gap between
  ''' Rais00DtNascResp ending at 391 and Rais00UltPos at 550.
  ''' </summary>
  Public Sub InitializeUDT()
    Rais00NumSeq = New VBLibrary.VB6FixedString(6)
    Rais00Cgc = New VBLibrary.VB6FixedString(14)
    Rais00Prefixo = New VBLibrary.VB6FixedString(2)
    Rais00Tipo = New VBLibrary.VB6FixedString(1)
    Rais00IndResp = New VBLibrary.VB6FixedString(1)
    Rais00InscrResp = New VBLibrary.VB6FixedString(14)
    Rais00TpInscrResp = New VBLibrary.VB6FixedString(1)
    Rais00NomeResp = New VBLibrary.VB6FixedString(40)
    Rais00EndResp = New VBLibrary.VB6FixedString(40)
    Rais00EndNroResp = New VBLibrary.VB6FixedString(6)
    Rais00EndComplResp = New VBLibrary.VB6FixedString(21)
    Rais00BaiResp = New VBLibrary.VB6FixedString(19)
    Rais00CepResp = New VBLibrary.VB6FixedString(8)
    Rais00CdMunResp = New VBLibrary.VB6FixedString(7)
    Rais00NmMun = New VBLibrary.VB6FixedString(30)
    Rais00UFResp = New VBLibrary.VB6FixedString(2)
    Rais00DDDTelFax = New VBLibrary.VB6FixedString(2)
    Rais00NroTelFax = New VBLibrary.VB6FixedString(8)
    Rais00Retifica = New VBLibrary.VB6FixedString(1)
    Rais00DtRetif = New VBLibrary.VB6FixedString(8)
    Rais00DtGeracao = New VBLibrary.VB6FixedString(8)
    Rais00EmailResp = New VBLibrary.VB6FixedString(45)
    Rais00Responsavel = New VBLibrary.VB6FixedString(52)
    Rais00Fill01 = New VBLibrary.VB6FixedString(20)
    Rais00TamReg = New VBLibrary.VB6FixedString(4)
    Rais00CpfRespEntrega = New VBLibrary.VB6FixedString(11)
    Rais00CreaRetif = New VBLibrary.VB6FixedString(12)
    Rais00DtNascResp = New VBLibrary.VB6FixedString(8)
    Rais00Fill02 = New VBLibrary.VB6FixedString(158)
    Rais00UltPos = New VBLibrary.VB6FixedString(1)
  End Sub

  ''' <summary>
  ''' Value-copies the record into b, then reassigns all 30 fields from their own Clone calls. This
  ''' list must stay in step with the field declarations, or a new field keeps only the value-copy
  ''' result.
  ''' </summary>
  Public Function Clone() As TD_Rais0
    Dim b As TD_Rais0 = Me
    b.Rais00NumSeq = Rais00NumSeq.Clone()
    b.Rais00Cgc = Rais00Cgc.Clone()
    b.Rais00Prefixo = Rais00Prefixo.Clone()
    b.Rais00Tipo = Rais00Tipo.Clone()
    b.Rais00IndResp = Rais00IndResp.Clone()
    b.Rais00InscrResp = Rais00InscrResp.Clone()
    b.Rais00TpInscrResp = Rais00TpInscrResp.Clone()
    b.Rais00NomeResp = Rais00NomeResp.Clone()
    b.Rais00EndResp = Rais00EndResp.Clone()
    b.Rais00EndNroResp = Rais00EndNroResp.Clone()
    b.Rais00EndComplResp = Rais00EndComplResp.Clone()
    b.Rais00BaiResp = Rais00BaiResp.Clone()
    b.Rais00CepResp = Rais00CepResp.Clone()
    b.Rais00CdMunResp = Rais00CdMunResp.Clone()
    b.Rais00NmMun = Rais00NmMun.Clone()
    b.Rais00UFResp = Rais00UFResp.Clone()
    b.Rais00DDDTelFax = Rais00DDDTelFax.Clone()
    b.Rais00NroTelFax = Rais00NroTelFax.Clone()
    b.Rais00Retifica = Rais00Retifica.Clone()
    b.Rais00DtRetif = Rais00DtRetif.Clone()
    b.Rais00DtGeracao = Rais00DtGeracao.Clone()
    b.Rais00EmailResp = Rais00EmailResp.Clone()
    b.Rais00Responsavel = Rais00Responsavel.Clone()
    b.Rais00Fill01 = Rais00Fill01.Clone()
    b.Rais00TamReg = Rais00TamReg.Clone()
    b.Rais00CpfRespEntrega = Rais00CpfRespEntrega.Clone()
    b.Rais00CreaRetif = Rais00CreaRetif.Clone()
    b.Rais00DtNascResp = Rais00DtNascResp.Clone()
    b.Rais00Fill02 = Rais00Fill02.Clone()
    b.Rais00UltPos = Rais00UltPos.Clone()
    Return b
  End Function

  ''' <summary>
  ''' Returns the typed Clone boxed as Object; ICloneable callers must cast it back to TD_Rais0.
  ''' </summary>
  Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
    Return Clone()
  End Function
End Structure

''' <summary>
''' Lays out a second 550-column record with 53 contiguous fields. It matches TD_Rais0 only through
''' column 023 (Rais01NumSeq, Rais01Cgc, Rais01Prefixo, Rais01Tipo) and in its one-column
''' Rais01UltPos at 550, while everything in between is laid out differently.
''' </summary>
Friend Structure TD_Rais1
  Implements System.ICloneable

  Public Rais01NumSeq As VBLibrary.VB6FixedString ' 001-006
  Public Rais01Cgc As VBLibrary.VB6FixedString ' 007-020
  Public Rais01Prefixo As VBLibrary.VB6FixedString ' 021-022
  Public Rais01Tipo As VBLibrary.VB6FixedString ' 023-023
  ''' <summary>
  ''' Rais01NomEmp takes 024-075, 52 columns, so Rais01Endereco starts at 076. In TD_Rais0, column
  ''' 024 is instead a one-column Rais00IndResp, so the two layouts differ from here on.
  ''' </summary>
  Public Rais01NomEmp As VBLibrary.VB6FixedString ' 024-075
  Public Rais01Endereco As VBLibrary.VB6FixedString ' 076-115
  Public Rais01EndNroResp As VBLibrary.VB6FixedString ' 116-121
  Public Rais01EndComplResp As VBLibrary.VB6FixedString ' 122-142
  Public Rais01Bairro As VBLibrary.VB6FixedString ' 143-161
  Public Rais01Cep As VBLibrary.VB6FixedString ' 162-169
  Public Rais01CdMun As VBLibrary.VB6FixedString ' 170-176
  Public Rais01Munic As VBLibrary.VB6FixedString ' 177-206
  Public Rais01UF As VBLibrary.VB6FixedString ' 207-208
  Public Rais01DDDTelFax As VBLibrary.VB6FixedString ' 209-210
  Public Rais01NroTelFax As VBLibrary.VB6FixedString ' 211-218
  Public Rais01EmailEstabelecimento As VBLibrary.VB6FixedString ' 219-263
  Public Rais01Ativ As VBLibrary.VB6FixedString ' 264-270
  Public Rais01Nat As VBLibrary.VB6FixedString ' 271-274
  Public Rais01Prop As VBLibrary.VB6FixedString ' 275-276
  Public Rais01DtBase As VBLibrary.VB6FixedString ' 277-278
  Public Rais01TpInsc As VBLibrary.VB6FixedString ' 279-279
  Public Rais01TpRAIS As VBLibrary.VB6FixedString ' 280-280
  Public Rais01Fill00 As VBLibrary.VB6FixedString ' 281-282
  ''' <summary>
  ''' Rais01CgcAnt is 12 columns (283-294), two fewer than the 14 of Rais01Cgc at 007-020.
  ''' </summary>
  Public Rais01CgcAnt As VBLibrary.VB6FixedString ' 283-294
  Public Rais01AnoBase As VBLibrary.VB6FixedString ' 295-298
  Public Rais01IndPorte As VBLibrary.VB6FixedString ' 299-299
  Public Rais01Simples As VBLibrary.VB6FixedString ' 300-300
  Public Rais01PartPAT As VBLibrary.VB6FixedString ' 301-301
  Public Rais01Vinc5SM As VBLibrary.VB6FixedString ' 302-307
  Public Rais01VincAc5SM As VBLibrary.VB6FixedString ' 308-313
  ''' <summary>
  ''' Six Porc fields of 3 columns each run back to back from 314 to 331, 6 × 3 = 18 columns.
  ''' </summary>
  Public Rais01PorcServProprio As VBLibrary.VB6FixedString ' 314-316
  Public Rais01PorcAdmCozinha As VBLibrary.VB6FixedString ' 317-319
  Public Rais01PorcRefConvenio As VBLibrary.VB6FixedString ' 320-322
  Public Rais01PorcRefTransp As VBLibrary.VB6FixedString ' 323-325
  Public Rais01PorcCestaAlim As VBLibrary.VB6FixedString ' 326-328
  Public Rais01PorcAlimConvenio As VBLibrary.VB6FixedString ' 329-331
  Public Rais01IndEncerr As VBLibrary.VB6FixedString ' 332-332
  Public Rais01DataEncerr As VBLibrary.VB6FixedString ' 333-340
  ''' <summary>
  ''' Four CNPJ and Valor pairs follow, each 14 + 9 = 23 columns. Together they cover 341-432, 4 ×
  ''' 23 = 92 columns.
  ''' </summary>
  Public Rais01CNPJSindPatrContrAssoc As VBLibrary.VB6FixedString ' 341-354
  Public Rais01ValorSindPatrContrAssoc As VBLibrary.VB6FixedString ' 355-363
  Public Rais01CNPJSindPatrContrSind As VBLibrary.VB6FixedString ' 364-377
  Public Rais01ValorSindPatrContrSind As VBLibrary.VB6FixedString ' 378-386
  Public Rais01CNPJSindPatrContrAssist As VBLibrary.VB6FixedString ' 387-400
  Public Rais01ValorSindPatrContrAssist As VBLibrary.VB6FixedString ' 401-409
  Public Rais01CNPJSindPatrContrConfed As VBLibrary.VB6FixedString ' 410-423
  Public Rais01ValorSindPatrContrConfed As VBLibrary.VB6FixedString ' 424-432
  Public Rais01Atividade As VBLibrary.VB6FixedString ' 433-433
  Public Rais01IdCentralPgContrSind As VBLibrary.VB6FixedString ' 434-434
  Public Rais01CNPJCentralizadora As VBLibrary.VB6FixedString ' 435-448
  Public Rais01IndSindicalizada As VBLibrary.VB6FixedString ' 449-449
  ''' <summary>
  ''' Rais01Fill01 spans 450-538, 89 columns, which leaves 539-549 for Rais01UsoEmpr and column 550
  ''' for Rais01UltPos.
  ''' </summary>
  Public Rais01Fill01 As VBLibrary.VB6FixedString ' 450-538
  Public Rais01UsoEmpr As VBLibrary.VB6FixedString ' 539-549
  Public Rais01UltPos As VBLibrary.VB6FixedString ' 550-550

  ''' <summary>
  ''' As in the other structures, the argument is ignored and only triggers InitializeUDT.
  ''' </summary>
  Public Sub New(ByVal dummyArg As Boolean)
    InitializeUDT()
  End Sub

  ''' <summary>
  ''' Gives each of the 53 fields the width of its range, and the widths add up to 550. A width that
  ''' disagrees with its range comment shifts every later field away from the positions the comments
  ''' state.
  ''' </summary>
  Public Sub InitializeUDT()
    Rais01NumSeq = New VBLibrary.VB6FixedString(6)
    Rais01Cgc = New VBLibrary.VB6FixedString(14)
    Rais01Prefixo = New VBLibrary.VB6FixedString(2)
    Rais01Tipo = New VBLibrary.VB6FixedString(1)
    Rais01NomEmp = New VBLibrary.VB6FixedString(52)
    Rais01Endereco = New VBLibrary.VB6FixedString(40)
    Rais01EndNroResp = New VBLibrary.VB6FixedString(6)
    Rais01EndComplResp = New VBLibrary.VB6FixedString(21)
    Rais01Bairro = New VBLibrary.VB6FixedString(19)
    Rais01Cep = New VBLibrary.VB6FixedString(8)
    Rais01CdMun = New VBLibrary.VB6FixedString(7)
    Rais01Munic = New VBLibrary.VB6FixedString(30)
    Rais01UF = New VBLibrary.VB6FixedString(2)
    Rais01DDDTelFax = New VBLibrary.VB6FixedString(2)
    Rais01NroTelFax = New VBLibrary.VB6FixedString(8)
    Rais01EmailEstabelecimento = New VBLibrary.VB6FixedString(45)
    Rais01Ativ = New VBLibrary.VB6FixedString(7)
    Rais01Nat = New VBLibrary.VB6FixedString(4)
    Rais01Prop = New VBLibrary.VB6FixedString(2)
    Rais01DtBase = New VBLibrary.VB6FixedString(2)
    Rais01TpInsc = New VBLibrary.VB6FixedString(1)
    Rais01TpRAIS = New VBLibrary.VB6FixedString(1)
    Rais01Fill00 = New VBLibrary.VB6FixedString(2)
    Rais01CgcAnt = New VBLibrary.VB6FixedString(12)
    Rais01AnoBase = New VBLibrary.VB6FixedString(4)
    Rais01IndPorte = New VBLibrary.VB6FixedString(1)
    Rais01Simples = New VBLibrary.VB6FixedString(1)
    Rais01PartPAT = New VBLibrary.VB6FixedString(1)
    Rais01Vinc5SM = New VBLibrary.VB6FixedString(6)
    Rais01VincAc5SM = New VBLibrary.VB6FixedString(6)
    Rais01PorcServProprio = New VBLibrary.VB6FixedString(3)
    Rais01PorcAdmCozinha = New VBLibrary.VB6FixedString(3)
    Rais01PorcRefConvenio = New VBLibrary.VB6FixedString(3)
    Rais01PorcRefTransp = New VBLibrary.VB6FixedString(3)
    Rais01PorcCestaAlim = New VBLibrary.VB6FixedString(3)
    Rais01PorcAlimConvenio = New VBLibrary.VB6FixedString(3)
    Rais01IndEncerr = New VBLibrary.VB6FixedString(1)
    Rais01DataEncerr = New VBLibrary.VB6FixedString(8)
    Rais01CNPJSindPatrContrAssoc = New VBLibrary.VB6FixedString(14)
    Rais01ValorSindPatrContrAssoc = New VBLibrary.VB6FixedString(9)
    Rais01CNPJSindPatrContrSind = New VBLibrary.VB6FixedString(14)
    Rais01ValorSindPatrContrSind = New VBLibrary.VB6FixedString(9)
    Rais01CNPJSindPatrContrAssist = New VBLibrary.VB6FixedString(14)
    Rais01ValorSindPatrContrAssist = New VBLibrary.VB6FixedString(9)
    Rais01CNPJSindPatrContrConfed = New VBLibrary.VB6FixedString(14)
    Rais01ValorSindPatrContrConfed = New VBLibrary.VB6FixedString(9)
    Rais01Atividade = New VBLibrary.VB6FixedString(1)
    Rais01IdCentralPgContrSind = New VBLibrary.VB6FixedString(1)
    Rais01CNPJCentralizadora = New VBLibrary.VB6FixedString(14)
    Rais01IndSindicalizada = New VBLibrary.VB6FixedString(1)
    ' 89 = 538 - 450 + 1. Shrinking this filler by the amount an earlier field between 283 and 449
    ' grows keeps Rais01UsoEmpr and Rais01UltPos at their columns.
    Rais01Fill01 = New VBLibrary.VB6FixedString(89)
    Rais01UsoEmpr = New VBLibrary.VB6FixedString(11)
    Rais01UltPos = New VBLibrary.VB6FixedString(1)
  End Sub

  ''' <summary>
  ''' Value-copies the record into b, then reassigns all 53 fields from their own Clone calls, in
  ''' declaration order. A field missing from this list keeps only the value-copy result.
  ''' </summary>
  Public Function Clone() As TD_Rais1
    Dim b As TD_Rais1 = Me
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
  ''' Returns the typed Clone boxed as Object; ICloneable callers must cast it back to TD_Rais1.
  ''' </summary>
  Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
    Return Clone()
  End Function
End Structure
