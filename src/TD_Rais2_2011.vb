''' <summary>
''' Per-employee record holding identity, admission and termination, pay for each month, up to three
''' absence periods, termination amounts, five contribution pairs and hours per month. It opens with
''' the same four fields as the header and trailer: 6, 14, 2 and 1, which is 23 characters. In
''' declaration order the widths add up to 551 characters, the same as TD_Rais9_2011.
''' </summary>
Structure TD_Rais2_2011
    Implements ICloneable
    ' atributo de tamanho fixo com tamanho 6
    Dim Rais02NumSeq As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais02Cgc As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02Prefixo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02Tipo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 11
    Dim Rais02PisPasep As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 52
    Dim Rais02Nome As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02DtNasc As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02Nacion As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 4
    Dim Rais02AnoCheg As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02GrauInstr As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 11
    Dim Rais02CPF As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02NumCart As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 5
    Dim Rais02SerieCart As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02DtAdm As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02TpAdm As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02SalContr As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02TipoSal As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02Horas As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 6
    Dim Rais02CBO As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02VincEmpr As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02CausaDeslig As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 4
    Dim Rais02DtDeslig As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemJan As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemFev As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemMar As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemAbr As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemMai As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemJun As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemJul As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemAgo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemSet As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemOut As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemNov As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemDez As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02RemAd13 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02MesAd13 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02Rem13Sal As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02Mes13Sal As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02RacaCor As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02IdDeficiencia As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02DeficFisico As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02IndAlvara As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02AvPrevioInd As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02Sexo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02MotAf1 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 4
    Dim Rais02DtIniAf1 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 4
    Dim Rais02DtFimAf1 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02MotAf2 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 4
    Dim Rais02DtIniAf2 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 4
    Dim Rais02DtFimAf2 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02MotAf3 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 4
    Dim Rais02DtIniAf3 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 4
    Dim Rais02DtFimAf3 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02QtdeDiasAf As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ResFerias As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ResHorExtras As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02ResHorExtrasM As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ResAcrSalar As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02ResAcrSalarM As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ResOutrAcrSalar As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02ResOutrAcrSalarM As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ResMultaFGTS As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais02CNPJContrAssociativa1 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ValorContrAssociativa1 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais02CNPJContrAssociativa2 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ValorContrAssociativa2 As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais02CNPJContrSindical As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ValorContrSindical As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais02CNPJContrAssistencial As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ValorContrAssistencial As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 14
    Dim Rais02CNPJContrConfederativa As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 8
    Dim Rais02ValorContrConfederativa As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 7
    Dim Rais02CodMunicipioTrabalho As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabJan As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabFev As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabMar As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabAbr As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabMai As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabJun As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabJul As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabAgo As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabSet As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabOut As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabNov As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 3
    Dim Rais02HorasTrabDez As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02IndSindicalizado As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 2
    Dim Rais02MatrTx As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 9
    Dim Rais02Matric As VBLibrary.VB6FixedString
    ' atributo de tamanho fixo com tamanho 1
    Dim Rais02UltPos As VBLibrary.VB6FixedString
    ''' <summary>
    ''' The Boolean exists only so the structure can have a constructor that runs InitializeUDT; its
    ''' value is ignored. Dim without New leaves every field unset, and Clone cannot be used on such
    ''' a record.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub
    ''' <summary>
    ''' Gives every member a new fixed-width field, and calling it again discards the current
    ''' contents. The widths here are the record layout. Changing one moves every later field, so
    ''' the comment above the declaration and the 551 total must change with it.
    ''' </summary>
    Public Sub InitializeUDT()
        Rais02NumSeq = New VBLibrary.VB6FixedString(6)
        Rais02Cgc = New VBLibrary.VB6FixedString(14)
        Rais02Prefixo = New VBLibrary.VB6FixedString(2)
        Rais02Tipo = New VBLibrary.VB6FixedString(1)
        Rais02PisPasep = New VBLibrary.VB6FixedString(11)
        Rais02Nome = New VBLibrary.VB6FixedString(52)
        Rais02DtNasc = New VBLibrary.VB6FixedString(8)
        Rais02Nacion = New VBLibrary.VB6FixedString(2)
        Rais02AnoCheg = New VBLibrary.VB6FixedString(4)
        Rais02GrauInstr = New VBLibrary.VB6FixedString(2)
        Rais02CPF = New VBLibrary.VB6FixedString(11)
        Rais02NumCart = New VBLibrary.VB6FixedString(8)
        Rais02SerieCart = New VBLibrary.VB6FixedString(5)
        ' The admission date takes 8 characters, while DtDeslig and the absence start and end
        ' fields take 4. Values for these date fields are not interchangeable between the two
        ' widths.
        Rais02DtAdm = New VBLibrary.VB6FixedString(8)
        Rais02TpAdm = New VBLibrary.VB6FixedString(2)
        ' The contractual salary has 9 characters, like the monthly pay fields. Horas after it
        ' holds 2 characters, so at most 99, while the monthly hours fields further down hold 3.
        Rais02SalContr = New VBLibrary.VB6FixedString(9)
        Rais02TipoSal = New VBLibrary.VB6FixedString(1)
        Rais02Horas = New VBLibrary.VB6FixedString(2)
        Rais02CBO = New VBLibrary.VB6FixedString(6)
        Rais02VincEmpr = New VBLibrary.VB6FixedString(2)
        Rais02CausaDeslig = New VBLibrary.VB6FixedString(2)
        Rais02DtDeslig = New VBLibrary.VB6FixedString(4)
        ' There are twelve monthly pay fields of 9 characters, January to December, 108 characters
        ' in all. The 13th-salary advance and final amounts follow, each with its own 2-character
        ' month field.
        Rais02RemJan = New VBLibrary.VB6FixedString(9)
        Rais02RemFev = New VBLibrary.VB6FixedString(9)
        Rais02RemMar = New VBLibrary.VB6FixedString(9)
        Rais02RemAbr = New VBLibrary.VB6FixedString(9)
        Rais02RemMai = New VBLibrary.VB6FixedString(9)
        Rais02RemJun = New VBLibrary.VB6FixedString(9)
        Rais02RemJul = New VBLibrary.VB6FixedString(9)
        Rais02RemAgo = New VBLibrary.VB6FixedString(9)
        Rais02RemSet = New VBLibrary.VB6FixedString(9)
        Rais02RemOut = New VBLibrary.VB6FixedString(9)
        Rais02RemNov = New VBLibrary.VB6FixedString(9)
        Rais02RemDez = New VBLibrary.VB6FixedString(9)
        Rais02RemAd13 = New VBLibrary.VB6FixedString(9)
        Rais02MesAd13 = New VBLibrary.VB6FixedString(2)
        Rais02Rem13Sal = New VBLibrary.VB6FixedString(9)
        Rais02Mes13Sal = New VBLibrary.VB6FixedString(2)
        Rais02RacaCor = New VBLibrary.VB6FixedString(1)
        Rais02IdDeficiencia = New VBLibrary.VB6FixedString(1)
        Rais02DeficFisico = New VBLibrary.VB6FixedString(1)
        Rais02IndAlvara = New VBLibrary.VB6FixedString(1)
        Rais02AvPrevioInd = New VBLibrary.VB6FixedString(9)
        Rais02Sexo = New VBLibrary.VB6FixedString(1)
        ' There are three absence slots of the same shape: a 2-character reason, then a
        ' 4-character start and end. That is 10 characters each and 30 in all. QtdeDiasAf after
        ' them holds 3 characters, so at most 999 days fit.
        Rais02MotAf1 = New VBLibrary.VB6FixedString(2)
        Rais02DtIniAf1 = New VBLibrary.VB6FixedString(4)
        Rais02DtFimAf1 = New VBLibrary.VB6FixedString(4)
        Rais02MotAf2 = New VBLibrary.VB6FixedString(2)
        Rais02DtIniAf2 = New VBLibrary.VB6FixedString(4)
        Rais02DtFimAf2 = New VBLibrary.VB6FixedString(4)
        Rais02MotAf3 = New VBLibrary.VB6FixedString(2)
        Rais02DtIniAf3 = New VBLibrary.VB6FixedString(4)
        Rais02DtFimAf3 = New VBLibrary.VB6FixedString(4)
        Rais02QtdeDiasAf = New VBLibrary.VB6FixedString(3)
        ' Termination amounts are 8 characters wide, one less than the monthly pay fields.
        ' ResHorExtras, ResAcrSalar and ResOutrAcrSalar are each followed by a 2-character month
        ' field.
        Rais02ResFerias = New VBLibrary.VB6FixedString(8)
        Rais02ResHorExtras = New VBLibrary.VB6FixedString(8)
        Rais02ResHorExtrasM = New VBLibrary.VB6FixedString(2)
        Rais02ResAcrSalar = New VBLibrary.VB6FixedString(8)
        Rais02ResAcrSalarM = New VBLibrary.VB6FixedString(2)
        Rais02ResOutrAcrSalar = New VBLibrary.VB6FixedString(8)
        Rais02ResOutrAcrSalarM = New VBLibrary.VB6FixedString(2)
        Rais02ResMultaFGTS = New VBLibrary.VB6FixedString(8)
        ' There are five contribution pairs, each a 14-character CNPJ followed by an 8-character
        ' value. That is 22 characters per pair and 110 in all.
        Rais02CNPJContrAssociativa1 = New VBLibrary.VB6FixedString(14)
        Rais02ValorContrAssociativa1 = New VBLibrary.VB6FixedString(8)
        Rais02CNPJContrAssociativa2 = New VBLibrary.VB6FixedString(14)
        Rais02ValorContrAssociativa2 = New VBLibrary.VB6FixedString(8)
        Rais02CNPJContrSindical = New VBLibrary.VB6FixedString(14)
        Rais02ValorContrSindical = New VBLibrary.VB6FixedString(8)
        Rais02CNPJContrAssistencial = New VBLibrary.VB6FixedString(14)
        Rais02ValorContrAssistencial = New VBLibrary.VB6FixedString(8)
        Rais02CNPJContrConfederativa = New VBLibrary.VB6FixedString(14)
        Rais02ValorContrConfederativa = New VBLibrary.VB6FixedString(8)
        Rais02CodMunicipioTrabalho = New VBLibrary.VB6FixedString(7)
        ' Monthly hours take 3 characters each, so at most 999 per month, and the twelve months
        ' take 36 characters.
        Rais02HorasTrabJan = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabFev = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabMar = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabAbr = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabMai = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabJun = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabJul = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabAgo = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabSet = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabOut = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabNov = New VBLibrary.VB6FixedString(3)
        Rais02HorasTrabDez = New VBLibrary.VB6FixedString(3)
        Rais02IndSindicalizado = New VBLibrary.VB6FixedString(1)
        Rais02MatrTx = New VBLibrary.VB6FixedString(2)
        Rais02Matric = New VBLibrary.VB6FixedString(9)
        ' The last position is 1 character, and the header and trailer also end with a field of
        ' this name and width.
        Rais02UltPos = New VBLibrary.VB6FixedString(1)
    End Sub
    Public Function Clone() As TD_Rais2_2011
        ' Assigning Me copies the structure, so b starts with the same field instances as this
        ' record. Every field is then replaced with its own Clone so the copy and this record do
        ' not share them.
        Dim b As TD_Rais2_2011 = Me
        ' A field added to the structure needs a line here too. Without one, the copy keeps the
        ' instance it got from the structure assignment.
        b.Rais02NumSeq = Rais02NumSeq.Clone()
        b.Rais02Cgc = Rais02Cgc.Clone()
        b.Rais02Prefixo = Rais02Prefixo.Clone()
        b.Rais02Tipo = Rais02Tipo.Clone()
        b.Rais02PisPasep = Rais02PisPasep.Clone()
        b.Rais02Nome = Rais02Nome.Clone()
        b.Rais02DtNasc = Rais02DtNasc.Clone()
        b.Rais02Nacion = Rais02Nacion.Clone()
        b.Rais02AnoCheg = Rais02AnoCheg.Clone()
        b.Rais02GrauInstr = Rais02GrauInstr.Clone()
        b.Rais02CPF = Rais02CPF.Clone()
        b.Rais02NumCart = Rais02NumCart.Clone()
        b.Rais02SerieCart = Rais02SerieCart.Clone()
        b.Rais02DtAdm = Rais02DtAdm.Clone()
        b.Rais02TpAdm = Rais02TpAdm.Clone()
        b.Rais02SalContr = Rais02SalContr.Clone()
        b.Rais02TipoSal = Rais02TipoSal.Clone()
        b.Rais02Horas = Rais02Horas.Clone()
        b.Rais02CBO = Rais02CBO.Clone()
        b.Rais02VincEmpr = Rais02VincEmpr.Clone()
        b.Rais02CausaDeslig = Rais02CausaDeslig.Clone()
        b.Rais02DtDeslig = Rais02DtDeslig.Clone()
        b.Rais02RemJan = Rais02RemJan.Clone()
        b.Rais02RemFev = Rais02RemFev.Clone()
        b.Rais02RemMar = Rais02RemMar.Clone()
        b.Rais02RemAbr = Rais02RemAbr.Clone()
        b.Rais02RemMai = Rais02RemMai.Clone()
        b.Rais02RemJun = Rais02RemJun.Clone()
        b.Rais02RemJul = Rais02RemJul.Clone()
        b.Rais02RemAgo = Rais02RemAgo.Clone()
        b.Rais02RemSet = Rais02RemSet.Clone()
        b.Rais02RemOut = Rais02RemOut.Clone()
        b.Rais02RemNov = Rais02RemNov.Clone()
        b.Rais02RemDez = Rais02RemDez.Clone()
        b.Rais02RemAd13 = Rais02RemAd13.Clone()
        b.Rais02MesAd13 = Rais02MesAd13.Clone()
        b.Rais02Rem13Sal = Rais02Rem13Sal.Clone()
        b.Rais02Mes13Sal = Rais02Mes13Sal.Clone()
        b.Rais02RacaCor = Rais02RacaCor.Clone()
        b.Rais02IdDeficiencia = Rais02IdDeficiencia.Clone()
        b.Rais02DeficFisico = Rais02DeficFisico.Clone()
        b.Rais02IndAlvara = Rais02IndAlvara.Clone()
        b.Rais02AvPrevioInd = Rais02AvPrevioInd.Clone()
        b.Rais02Sexo = Rais02Sexo.Clone()
        b.Rais02MotAf1 = Rais02MotAf1.Clone()
        b.Rais02DtIniAf1 = Rais02DtIniAf1.Clone()
        b.Rais02DtFimAf1 = Rais02DtFimAf1.Clone()
        b.Rais02MotAf2 = Rais02MotAf2.Clone()
        b.Rais02DtIniAf2 = Rais02DtIniAf2.Clone()
        b.Rais02DtFimAf2 = Rais02DtFimAf2.Clone()
        b.Rais02MotAf3 = Rais02MotAf3.Clone()
        b.Rais02DtIniAf3 = Rais02DtIniAf3.Clone()
        b.Rais02DtFimAf3 = Rais02DtFimAf3.Clone()
        b.Rais02QtdeDiasAf = Rais02QtdeDiasAf.Clone()
        b.Rais02ResFerias = Rais02ResFerias.Clone()
        b.Rais02ResHorExtras = Rais02ResHorExtras.Clone()
        b.Rais02ResHorExtrasM = Rais02ResHorExtrasM.Clone()
        b.Rais02ResAcrSalar = Rais02ResAcrSalar.Clone()
        b.Rais02ResAcrSalarM = Rais02ResAcrSalarM.Clone()
        b.Rais02ResOutrAcrSalar = Rais02ResOutrAcrSalar.Clone()
        b.Rais02ResOutrAcrSalarM = Rais02ResOutrAcrSalarM.Clone()
        b.Rais02ResMultaFGTS = Rais02ResMultaFGTS.Clone()
        b.Rais02CNPJContrAssociativa1 = Rais02CNPJContrAssociativa1.Clone()
        b.Rais02ValorContrAssociativa1 = Rais02ValorContrAssociativa1.Clone()
        b.Rais02CNPJContrAssociativa2 = Rais02CNPJContrAssociativa2.Clone()
        b.Rais02ValorContrAssociativa2 = Rais02ValorContrAssociativa2.Clone()
        b.Rais02CNPJContrSindical = Rais02CNPJContrSindical.Clone()
        b.Rais02ValorContrSindical = Rais02ValorContrSindical.Clone()
        b.Rais02CNPJContrAssistencial = Rais02CNPJContrAssistencial.Clone()
        b.Rais02ValorContrAssistencial = Rais02ValorContrAssistencial.Clone()
        b.Rais02CNPJContrConfederativa = Rais02CNPJContrConfederativa.Clone()
        b.Rais02ValorContrConfederativa = Rais02ValorContrConfederativa.Clone()
        b.Rais02CodMunicipioTrabalho = Rais02CodMunicipioTrabalho.Clone()
        b.Rais02HorasTrabJan = Rais02HorasTrabJan.Clone()
        b.Rais02HorasTrabFev = Rais02HorasTrabFev.Clone()
        b.Rais02HorasTrabMar = Rais02HorasTrabMar.Clone()
        b.Rais02HorasTrabAbr = Rais02HorasTrabAbr.Clone()
        b.Rais02HorasTrabMai = Rais02HorasTrabMai.Clone()
        b.Rais02HorasTrabJun = Rais02HorasTrabJun.Clone()
        b.Rais02HorasTrabJul = Rais02HorasTrabJul.Clone()
        b.Rais02HorasTrabAgo = Rais02HorasTrabAgo.Clone()
        b.Rais02HorasTrabSet = Rais02HorasTrabSet.Clone()
        b.Rais02HorasTrabOut = Rais02HorasTrabOut.Clone()
        b.Rais02HorasTrabNov = Rais02HorasTrabNov.Clone()
        b.Rais02HorasTrabDez = Rais02HorasTrabDez.Clone()
        b.Rais02IndSindicalizado = Rais02IndSindicalizado.Clone()
        b.Rais02MatrTx = Rais02MatrTx.Clone()
        b.Rais02Matric = Rais02Matric.Clone()
        b.Rais02UltPos = Rais02UltPos.Clone()
        Return b
    End Function
    ''' <summary>
    ''' This is the ICloneable path. It returns the typed Clone boxed as Object, so callers cast
    ''' back to TD_Rais2_2011.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure
