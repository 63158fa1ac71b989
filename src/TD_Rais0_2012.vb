''' <summary>
''' Header record for the responsible party. It is a Structure, so plain assignment copies the
''' value; Clone gives a copy with its own field instances. In declaration order the widths add up
''' to 584 characters, against 551 for TD_Rais2_2011 and TD_Rais9_2011.
''' </summary>
Structure TD_Rais0_2012
    Implements ICloneable
    ' atributo de tamanho fixo com tamanho 6
    Dim Rais00NumSeq As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais00Cgc As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais00Prefixo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais00Tipo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais00IndResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais00InscrResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais00TpInscrResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 40
    Dim Rais00NomeResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 40
    Dim Rais00EndResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 6
    Dim Rais00EndNroResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 21
    Dim Rais00EndComplResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 19
    Dim Rais00BaiResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais00CepResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 7
    Dim Rais00CdMunResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 30
    Dim Rais00NmMun As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais00UFResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais00DDDTelFax As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais00NroTelFax As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais00Retifica As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais00DtRetif As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais00DtGeracao As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 45
    Dim Rais00EmailResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 52
    Dim Rais00Responsavel As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 24
    Dim Rais00Fill01 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 11
    Dim Rais00CpfRespEntrega As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 12
    Dim Rais00CreaRetif As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais00DtNascResp As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 191
    Dim Rais00Fill02 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais00UltPos As VBLibrary.VB6FixedString
    ''' <summary>
    ''' A structure here cannot declare a parameterless Sub New, so the Boolean only selects this
    ''' constructor and its value is ignored. A record declared with Dim alone keeps every field
    ''' unset until InitializeUDT runs.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub
    ''' <summary>
    ''' Assigns a new fixed-width field to every member, so calling it again discards the current
    ''' contents. A width changed here must also change in the comment above its declaration and in
    ''' the 584 total.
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
        Rais00NroTelFax = New VBLibrary.VB6FixedString(9)
        Rais00Retifica = New VBLibrary.VB6FixedString(1)
        Rais00DtRetif = New VBLibrary.VB6FixedString(8)
        Rais00DtGeracao = New VBLibrary.VB6FixedString(8)
        Rais00EmailResp = New VBLibrary.VB6FixedString(45)
        Rais00Responsavel = New VBLibrary.VB6FixedString(52)
        Rais00Fill01 = New VBLibrary.VB6FixedString(24)
        Rais00CpfRespEntrega = New VBLibrary.VB6FixedString(11)
        Rais00CreaRetif = New VBLibrary.VB6FixedString(12)
        Rais00DtNascResp = New VBLibrary.VB6FixedString(8)
        ' At 191 characters this is the widest field. It and Rais00Fill01 (24) carry no named data
        ' but take up their width, so the fields after them stay at the same positions.
        Rais00Fill02 = New VBLibrary.VB6FixedString(191)
        Rais00UltPos = New VBLibrary.VB6FixedString(1)
    End Sub
    Public Function Clone() As TD_Rais0_2012
        ' The assignment copies the structure, so b starts with the same field instances as this
        ' record. Each one is then replaced with its own Clone so changes to the copy do not reach
        ' the original. Call Clone only after InitializeUDT, when every field is set.
        Dim b As TD_Rais0_2012 = Me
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
        b.Rais00CpfRespEntrega = Rais00CpfRespEntrega.Clone()
        b.Rais00CreaRetif = Rais00CreaRetif.Clone()
        b.Rais00DtNascResp = Rais00DtNascResp.Clone()
        b.Rais00Fill02 = Rais00Fill02.Clone()
        b.Rais00UltPos = Rais00UltPos.Clone()
        Return b
    End Function
    ''' <summary>
    ''' This is the ICloneable path. The typed copy comes back boxed as Object and must be cast back
    ''' to TD_Rais0_2012.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure
