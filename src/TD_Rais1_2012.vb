' Holds one 584-character fixed-width record as a sequence of fixed-length string fields whose
' declaration order matches their positions in the record. InitializeUDT gives each field its
' length. It must run, directly or through the Boolean constructor, before any field is used or
' the record is cloned. Clone builds a copy by assigning the whole structure and then replacing
' every field with that field's own Clone result, and the ICloneable member forwards to it. Each
' field's trailing comment gives its length and then its 1-based starting position, and the
' entries chain: Rais01Cgc starts at 7 because Rais01NumSeq covers positions 1 through 6.
Option Strict Off
Option Explicit On
''' <summary>
''' Being a Structure, plain assignment copies its field values; Clone is the route that also clones
''' each field, and implementing ICloneable lets code holding the record as an object ask for that
''' copy.
''' </summary>
Friend Structure TD_Rais1_2012
    Implements System.ICloneable

    ''' <summary>
    ''' Fields declared with Dim inside a Structure are Public, so code in this assembly reads and
    ''' writes them directly. In each trailing comment, the next field's start equals this start
    ''' plus this length (1 + 6 = 7 for Rais01Cgc).
    ''' </summary>
    Dim Rais01NumSeq As VBLibrary.VB6FixedString                     'RAIS01-TM-NR-SEQ...... 6  01 
    Dim Rais01Cgc As VBLibrary.VB6FixedString                        'RAIS01-CGC............ 14 07 
    Dim Rais01Prefixo As VBLibrary.VB6FixedString                    'RAIS01-PREFIXO........ 02 21 
    Dim Rais01Tipo As VBLibrary.VB6FixedString                       'RAIS01-TIPO........... 01 23 
    Dim Rais01NomEmp As VBLibrary.VB6FixedString                     'RAIS01-NOM-EMP........ 52 24 
    Dim Rais01Endereco As VBLibrary.VB6FixedString                   'RAIS01-ENDERECO....... 40 76 
    Dim Rais01EndNroResp As VBLibrary.VB6FixedString                 'RAIS01-END-NRO-RESP... 06 116 
    Dim Rais01EndComplResp As VBLibrary.VB6FixedString               'RAIS01-END-COMPL-RESP 21 122 
    Dim Rais01Bairro As VBLibrary.VB6FixedString                     'RAIS01-BAIRRO......... 19 143 
    Dim Rais01Cep As VBLibrary.VB6FixedString                        'RAIS01-CEP............ 08 162 
    Dim Rais01CdMun As VBLibrary.VB6FixedString                      'RAIS01-CD-MUN......... 07 170 
    Dim Rais01Munic As VBLibrary.VB6FixedString                      'RAIS01-MUNIC.......... 30 177 
    Dim Rais01UF As VBLibrary.VB6FixedString                         'RAIS01-UF............. 02 207 
    Dim Rais01DDDTelFax As VBLibrary.VB6FixedString                  'RAIS01-DDD-TEL-FAX.... 02 209 
    Dim Rais01NroTelFax As VBLibrary.VB6FixedString                  'RAIS01-NRO-TEL-FAX.... 09 211 
    Dim Rais01EmailEstabelecimento As VBLibrary.VB6FixedString       'RAIS01-E-MAIL-ESTABELECIMENTO..... 45 220 
    Dim Rais01Ativ As VBLibrary.VB6FixedString                       'RAIS01-ATIV........... 07 265 
    Dim Rais01Nat As VBLibrary.VB6FixedString                        'RAIS01-NAT............ 04 272 
    Dim Rais01Prop As VBLibrary.VB6FixedString                       'RAIS01-PROP........... 04 276 
    Dim Rais01DtBase As VBLibrary.VB6FixedString                     'RAIS01-DT-BASE........ 02 280 
    Dim Rais01TpInsc As VBLibrary.VB6FixedString                     'RAIS01-TP-INSC........ 01 282 
    Dim Rais01TpRAIS As VBLibrary.VB6FixedString                     'RAIS01-TP-RAIS........ 01 283 
    ''' <summary>
    ''' Unnamed two-character gap at positions 284 and 285; keeping it declared keeps every later
    ''' field at its listed start, so Rais01CgcAnt begins at 286 (284 + 2).
    ''' </summary>
    Dim Rais01Fill00 As VBLibrary.VB6FixedString                     '...................... 02 284
    ''' <summary>
    ''' Takes 12 positions, not the 14 of Rais01Cgc, so the two fields differ in length even though
    ''' their names are alike.
    ''' </summary>
    Dim Rais01CgcAnt As VBLibrary.VB6FixedString                     'RAIS01-CGC-ANT........ 12 286 
    Dim Rais01AnoBase As VBLibrary.VB6FixedString                    'RAIS01-ANO-BASE....... 04 298 
    Dim Rais01IndPorte As VBLibrary.VB6FixedString                   'RAIS01-IND-PORTE...... 01 302 
    Dim Rais01Simples As VBLibrary.VB6FixedString                    'RAIS01-SIMPLES........ 01 303 
    Dim Rais01PartPAT As VBLibrary.VB6FixedString                    'RAIS01-PART-PAT....... 01 304 
    Dim Rais01Vinc5SM As VBLibrary.VB6FixedString                    'RAIS01-VINC-5-SM...... 06 305 
    Dim Rais01VincAc5SM As VBLibrary.VB6FixedString                  'RAIS01-VINC-AC-5SM.... 06 311 
    ''' <summary>
    ''' First of six consecutive three-character fields running from 317 to 334; 317 + 6 × 3 = 335,
    ''' which is where Rais01IndEncerr starts.
    ''' </summary>
    Dim Rais01PorcServProprio As VBLibrary.VB6FixedString            'RAIS01-PORC-SERV-PROPRIO 03 317 
    Dim Rais01PorcAdmCozinha As VBLibrary.VB6FixedString             'RAIS01-PORC-ADM-COZINHA.. 03 320 
    Dim Rais01PorcRefConvenio As VBLibrary.VB6FixedString            'RAIS01-PORC-REF-CONVENIO. 03 323 
    Dim Rais01PorcRefTransp As VBLibrary.VB6FixedString              'RAIS01-PORC-REF-TRANSP... 03 326 
    Dim Rais01PorcCestaAlim As VBLibrary.VB6FixedString              'RAIS01-PORC-CESTA-ALIM... 03 329 
    Dim Rais01PorcAlimConvenio As VBLibrary.VB6FixedString           'RAIS01-PORC-ALIM-CONVENIO 03 332 
    Dim Rais01IndEncerr As VBLibrary.VB6FixedString                  'RAIS01-IND-ENCERR..... 01 335 
    Dim Rais01DataEncerr As VBLibrary.VB6FixedString                 'RAIS01-DATA-ENCERR.... 08 336 
    ''' <summary>
    ''' Four pairs of a 14-character field and a 9-character field follow, each pair taking 23
    ''' positions: 344 + 4 × 23 = 436, where Rais01Atividade begins.
    ''' </summary>
    Dim Rais01CNPJSindPatrContrAssoc As VBLibrary.VB6FixedString     'RAIS01-CNPJ-SIND-PATR-CONTR-ASSOC 14 344 
    Dim Rais01ValorSindPatrContrAssoc As VBLibrary.VB6FixedString    'RAIS01-VALOR-SIND-PATR-CONTR-ASSOC 09 358 
    Dim Rais01CNPJSindPatrContrSind As VBLibrary.VB6FixedString      'RAIS01-CNPJ-SIND-PATR-CONTR-SIND 14 367 
    Dim Rais01ValorSindPatrContrSind As VBLibrary.VB6FixedString     'RAIS01-VALOR-SIND-PATR-CONTR-SIND 09 381 
    Dim Rais01CNPJSindPatrContrAssist As VBLibrary.VB6FixedString    'RAIS01-CNPJ-SIND-PATR-CONTR-ASSIST 14 390 
    Dim Rais01ValorSindPatrContrAssist As VBLibrary.VB6FixedString   'RAIS01-VALOR-SIND-PATR-CONTR-ASSIST 09 404 
    Dim Rais01CNPJSindPatrContrConfed As VBLibrary.VB6FixedString    'RAIS01-CNPJ-SIND-PATR-CONTR-CONFED 14 413 
    Dim Rais01ValorSindPatrContrConfed As VBLibrary.VB6FixedString   'RAIS01-VALOR-SIND-PATR-CONTR-CONFED 09 427 
    Dim Rais01Atividade As VBLibrary.VB6FixedString                  'RAIS01-ATIVIDADE 01 436 
    Dim Rais01IdCentralPgContrSind As VBLibrary.VB6FixedString       'RAIS01-ID-CENTRAL-PG-CONTR-SIND 01 437 
    Dim Rais01CNPJCentralizadora As VBLibrary.VB6FixedString         'RAIS01-CNPJ-CENTRALIZADORA 14 438 
    Dim Rais01IndSindicalizada As VBLibrary.VB6FixedString           'RAIS01-IND-SINDICALIZADA 01 452 
    Dim Rais01TpCtrlPonto As VBLibrary.VB6FixedString                'RAIS01-TP-CTRL-PONTO 02 453 
    ''' <summary>
    ''' 85-character gap covering positions 455 through 539; resizing or dropping it would move
    ''' Rais01UsoEmpr off 540 and change the 584 total.
    ''' </summary>
    Dim Rais01Fill01 As VBLibrary.VB6FixedString                     '...................... 85 455
    Dim Rais01UsoEmpr As VBLibrary.VB6FixedString                    'RAIS01-USO-EMPR....... 44 540
    ''' <summary>
    ''' Final single position: Rais01UsoEmpr ends at 540 + 44 − 1 = 583, so this field occupies 584
    ''' and makes the record 584 characters long. Nothing in this structure assigns its content.
    ''' </summary>
    Dim Rais01UltPos As VBLibrary.VB6FixedString                     ' CHR(26)                                      584

    ''' <summary>
    ''' A Structure cannot declare a parameterless instance constructor, so this overload takes an
    ''' argument it never reads just to run InitializeUDT. New TD_Rais1_2012(True) and New
    ''' TD_Rais1_2012(False) give the same result. Declaring the structure without it leaves every
    ''' field at its type's default, with no length assigned.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' Assigns every field a newly constructed fixed-length string of the size listed beside it,
    ''' and those sizes sum to 584. Calling it again on an existing record replaces each field, so
    ''' values set before the call are not kept in this record.
    ''' </summary>
    Public Sub InitializeUDT()
        ' Each size passed here must agree with the length in the matching declaration comment,
        ' because the start positions listed for all later fields are computed from these lengths.
        Rais01NumSeq = New VBLibrary.VB6FixedString(6)                     'RAIS01-TM-NR-SEQ...... 6  01 
        Rais01Cgc = New VBLibrary.VB6FixedString(14)                       'RAIS01-CGC............ 14 07 
        Rais01Prefixo = New VBLibrary.VB6FixedString(2)                    'RAIS01-PREFIXO........ 02 21 
        Rais01Tipo = New VBLibrary.VB6FixedString(1)                       'RAIS01-TIPO........... 01 23 
        Rais01NomEmp = New VBLibrary.VB6FixedString(52)                    'RAIS01-NOM-EMP........ 52 24 
        Rais01Endereco = New VBLibrary.VB6FixedString(40)                  'RAIS01-ENDERECO....... 40 76 
        Rais01EndNroResp = New VBLibrary.VB6FixedString(6)                 'RAIS01-END-NRO-RESP... 06 116 
        Rais01EndComplResp = New VBLibrary.VB6FixedString(21)              'RAIS01-END-COMPL-RESP 21 122 
        Rais01Bairro = New VBLibrary.VB6FixedString(19)                    'RAIS01-BAIRRO......... 19 143 
        Rais01Cep = New VBLibrary.VB6FixedString(8)                        'RAIS01-CEP............ 08 162 
        Rais01CdMun = New VBLibrary.VB6FixedString(7)                      'RAIS01-CD-MUN......... 07 170 
        Rais01Munic = New VBLibrary.VB6FixedString(30)                     'RAIS01-MUNIC.......... 30 177 
        Rais01UF = New VBLibrary.VB6FixedString(2)                         'RAIS01-UF............. 02 207 
        Rais01DDDTelFax = New VBLibrary.VB6FixedString(2)                  'RAIS01-DDD-TEL-FAX.... 02 209 
        Rais01NroTelFax = New VBLibrary.VB6FixedString(9)                  'RAIS01-NRO-TEL-FAX.... 09 211 
        Rais01EmailEstabelecimento = New VBLibrary.VB6FixedString(45)      'RAIS01-E-MAIL-ESTABELECIMENTO..... 45 220 
        Rais01Ativ = New VBLibrary.VB6FixedString(7)                       'RAIS01-ATIV........... 07 265 
        Rais01Nat = New VBLibrary.VB6FixedString(4)                        'RAIS01-NAT............ 04 272 
        Rais01Prop = New VBLibrary.VB6FixedString(4)                       'RAIS01-PROP........... 04 276 
        Rais01DtBase = New VBLibrary.VB6FixedString(2)                     'RAIS01-DT-BASE........ 02 280 
        Rais01TpInsc = New VBLibrary.VB6FixedString(1)                     'RAIS01-TP-INSC........ 01 282 
        Rais01TpRAIS = New VBLibrary.VB6FixedString(1)                     'RAIS01-TP-RAIS........ 01 283 
        Rais01Fill00 = New VBLibrary.VB6FixedString(2)                     '...................... 02 284
        Rais01CgcAnt = New VBLibrary.VB6FixedString(12)                    'RAIS01-CGC-ANT........ 12 286 
        Rais01AnoBase = New VBLibrary.VB6FixedString(4)                    'RAIS01-ANO-BASE....... 04 298 
        Rais01IndPorte = New VBLibrary.VB6FixedString(1)                   'RAIS01-IND-PORTE...... 01 302 
        Rais01Simples = New VBLibrary.VB6FixedString(1)                    'RAIS01-SIMPLES........ 01 303 
        Rais01PartPAT = New VBLibrary.VB6FixedString(1)                    'RAIS01-PART-PAT....... 01 304 
        Rais01Vinc5SM = New VBLibrary.VB6FixedString(6)                    'RAIS01-VINC-5-SM...... 06 305 
        Rais01VincAc5SM = New VBLibrary.VB6FixedString(6)                  'RAIS01-VINC-AC-5SM.... 06 311 
        Rais01PorcServProprio = New VBLibrary.VB6FixedString(3)            'RAIS01-PORC-SERV-PROPRIO 03 317 
        Rais01PorcAdmCozinha = New VBLibrary.VB6FixedString(3)             'RAIS01-PORC-ADM-COZINHA.. 03 320 
        Rais01PorcRefConvenio = New VBLibrary.VB6FixedString(3)            'RAIS01-PORC-REF-CONVENIO. 03 323 
        Rais01PorcRefTransp = New VBLibrary.VB6FixedString(3)              'RAIS01-PORC-REF-TRANSP... 03 326 
        Rais01PorcCestaAlim = New VBLibrary.VB6FixedString(3)              'RAIS01-PORC-CESTA-ALIM... 03 329 
        Rais01PorcAlimConvenio = New VBLibrary.VB6FixedString(3)           'RAIS01-PORC-ALIM-CONVENIO 03 332 
        Rais01IndEncerr = New VBLibrary.VB6FixedString(1)                  'RAIS01-IND-ENCERR..... 01 335 
        Rais01DataEncerr = New VBLibrary.VB6FixedString(8)                 'RAIS01-DATA-ENCERR.... 08 336 
        Rais01CNPJSindPatrContrAssoc = New VBLibrary.VB6FixedString(14)    'RAIS01-CNPJ-SIND-PATR-CONTR-ASSOC 14 344 
        Rais01ValorSindPatrContrAssoc = New VBLibrary.VB6FixedString(9)    'RAIS01-VALOR-SIND-PATR-CONTR-ASSOC 09 358 
        Rais01CNPJSindPatrContrSind = New VBLibrary.VB6FixedString(14)     'RAIS01-CNPJ-SIND-PATR-CONTR-SIND 14 367 
        Rais01ValorSindPatrContrSind = New VBLibrary.VB6FixedString(9)     'RAIS01-VALOR-SIND-PATR-CONTR-SIND 09 381 
        Rais01CNPJSindPatrContrAssist = New VBLibrary.VB6FixedString(14)   'RAIS01-CNPJ-SIND-PATR-CONTR-ASSIST 14 390 
        Rais01ValorSindPatrContrAssist = New VBLibrary.VB6FixedString(9)   'RAIS01-VALOR-SIND-PATR-CONTR-ASSIST 09 404 
        Rais01CNPJSindPatrContrConfed = New VBLibrary.VB6FixedString(14)   'RAIS01-CNPJ-SIND-PATR-CONTR-CONFED 14 413 
        Rais01ValorSindPatrContrConfed = New VBLibrary.VB6FixedString(9)   'RAIS01-VALOR-SIND-PATR-CONTR-CONFED 09 427 
        Rais01Atividade = New VBLibrary.VB6FixedString(1)                               'RAIS01-ATIVIDADE 01 436 
        Rais01IdCentralPgContrSind = New VBLibrary.VB6FixedString(1)   'RAIS01-ID-CENTRAL-PG-CONTR-SIND 01 437 
        Rais01CNPJCentralizadora = New VBLibrary.VB6FixedString(14)    'RAIS01-CNPJ-CENTRALIZADORA 14 438 
        Rais01IndSindicalizada = New VBLibrary.VB6FixedString(1)       'RAIS01-IND-SINDICALIZADA 01 452 
        Rais01TpCtrlPonto = New VBLibrary.VB6FixedString(2)           'RAIS01-TP-CTRL-PONTO 02 453 
        ' The 85 positions here are what keep Rais01UsoEmpr at 540: 455 + 85 = 540.
        Rais01Fill01 = New VBLibrary.VB6FixedString(85)                    '...................... 85 455
        Rais01UsoEmpr = New VBLibrary.VB6FixedString(44)                   'RAIS01-USO-EMPR....... 44 540
        Rais01UltPos = New VBLibrary.VB6FixedString(1)                     ' CHR(26)                                      584

    End Sub

    ''' <summary>
    ''' Strongly typed copy, used directly by callers and also by the ICloneable member below.
    ''' </summary>
    Public Function Clone() As TD_Rais1_2012
        Dim tmp As TD_Rais1_2012
        ' Copies the entire structure first, so tmp starts with the same field values as Me; each
        ' line below then overwrites one of them.
        tmp = Me
        ' Each field is replaced by its own Clone result, so tmp gets per-field copies instead of
        ' the values taken by the structure assignment. A field added to the structure but not
        ' listed here keeps whatever that assignment copied. Every field must already have been
        ' set by InitializeUDT, because each one has Clone called on it here.
        tmp.Rais01NumSeq = Rais01NumSeq.Clone()
        tmp.Rais01Cgc = Rais01Cgc.Clone()
        tmp.Rais01Prefixo = Rais01Prefixo.Clone()
        tmp.Rais01Tipo = Rais01Tipo.Clone()
        tmp.Rais01NomEmp = Rais01NomEmp.Clone()
        tmp.Rais01Endereco = Rais01Endereco.Clone()
        tmp.Rais01EndNroResp = Rais01EndNroResp.Clone()
        tmp.Rais01EndComplResp = Rais01EndComplResp.Clone()
        tmp.Rais01Bairro = Rais01Bairro.Clone()
        tmp.Rais01Cep = Rais01Cep.Clone()
        tmp.Rais01CdMun = Rais01CdMun.Clone()
        tmp.Rais01Munic = Rais01Munic.Clone()
        tmp.Rais01UF = Rais01UF.Clone()
        tmp.Rais01DDDTelFax = Rais01DDDTelFax.Clone()
        tmp.Rais01NroTelFax = Rais01NroTelFax.Clone()
        tmp.Rais01EmailEstabelecimento = Rais01EmailEstabelecimento.Clone()
        tmp.Rais01Ativ = Rais01Ativ.Clone()
        tmp.Rais01Nat = Rais01Nat.Clone()
        tmp.Rais01Prop = Rais01Prop.Clone()
        tmp.Rais01DtBase = Rais01DtBase.Clone()
        tmp.Rais01TpInsc = Rais01TpInsc.Clone()
        tmp.Rais01TpRAIS = Rais01TpRAIS.Clone()
        tmp.Rais01Fill00 = Rais01Fill00.Clone()
        tmp.Rais01CgcAnt = Rais01CgcAnt.Clone()
        tmp.Rais01AnoBase = Rais01AnoBase.Clone()
        tmp.Rais01IndPorte = Rais01IndPorte.Clone()
        tmp.Rais01Simples = Rais01Simples.Clone()
        tmp.Rais01PartPAT = Rais01PartPAT.Clone()
        tmp.Rais01Vinc5SM = Rais01Vinc5SM.Clone()
        tmp.Rais01VincAc5SM = Rais01VincAc5SM.Clone()
        tmp.Rais01PorcServProprio = Rais01PorcServProprio.Clone()
        tmp.Rais01PorcAdmCozinha = Rais01PorcAdmCozinha.Clone()
        tmp.Rais01PorcRefConvenio = Rais01PorcRefConvenio.Clone()
        tmp.Rais01PorcRefTransp = Rais01PorcRefTransp.Clone()
        tmp.Rais01PorcCestaAlim = Rais01PorcCestaAlim.Clone()
        tmp.Rais01PorcAlimConvenio = Rais01PorcAlimConvenio.Clone()
        tmp.Rais01IndEncerr = Rais01IndEncerr.Clone()
        tmp.Rais01DataEncerr = Rais01DataEncerr.Clone()
        tmp.Rais01CNPJSindPatrContrAssoc = Rais01CNPJSindPatrContrAssoc.Clone()
        tmp.Rais01ValorSindPatrContrAssoc = Rais01ValorSindPatrContrAssoc.Clone()
        tmp.Rais01CNPJSindPatrContrSind = Rais01CNPJSindPatrContrSind.Clone()
        tmp.Rais01ValorSindPatrContrSind = Rais01ValorSindPatrContrSind.Clone()
        tmp.Rais01CNPJSindPatrContrAssist = Rais01CNPJSindPatrContrAssist.Clone()
        tmp.Rais01ValorSindPatrContrAssist = Rais01ValorSindPatrContrAssist.Clone()
        tmp.Rais01CNPJSindPatrContrConfed = Rais01CNPJSindPatrContrConfed.Clone()
        tmp.Rais01ValorSindPatrContrConfed = Rais01ValorSindPatrContrConfed.Clone()
        tmp.Rais01Atividade = Rais01Atividade.Clone()
        tmp.Rais01IdCentralPgContrSind = Rais01IdCentralPgContrSind.Clone()
        tmp.Rais01CNPJCentralizadora = Rais01CNPJCentralizadora.Clone()
        tmp.Rais01IndSindicalizada = Rais01IndSindicalizada.Clone()
        tmp.Rais01TpCtrlPonto = Rais01TpCtrlPonto.Clone()
        tmp.Rais01Fill01 = Rais01Fill01.Clone()
        tmp.Rais01UsoEmpr = Rais01UsoEmpr.Clone()
        tmp.Rais01UltPos = Rais01UltPos.Clone()
        ' All 54 declared fields have been replaced, in declaration order, by this point; the
        ' structure is returned by value, so the caller receives its own copy holding the cloned
        ' fields.
        Return tmp
    End Function

    ''' <summary>
    ''' Private, so it is reached only through an ICloneable reference. It returns the typed Clone
    ''' result boxed as Object, and callers must cast it back to TD_Rais1_2012 to reach the fields.
    ''' </summary>
    Private Function System_ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Structure
