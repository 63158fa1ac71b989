' Declares fixed-layout record structures, visible only inside this assembly. Two of them use only
' fixed-width string fields, and their widths each add up to 584 characters. The others mix
' fixed-width fields with plain String fields. Every structure follows one pattern: New(dummyArg)
' runs InitializeUDT, which gives each VB6FixedString field an instance of its declared width.
' Clone copies the structure and then replaces each fixed-string field with that field's own Clone
' result, and ICloneable.Clone forwards to the typed Clone. VB6FixedString comes from the imported
' VBLibrary namespace.
Imports VBLibrary

''' <summary>
''' Ninety-three fixed-width fields whose widths, in declaration order, add up to 584 characters.
''' The first four widths (6, 14, 2, 1) are the same as the first four of TD_Rais9_2012, so both
''' structures start with the same 23-character run of fields.
''' </summary>
Friend Structure TD_Rais2_2012
Implements ICloneable
    ''' <summary>
    ''' Fields declared with Dim inside a Structure are Public, so callers read and write these
    ''' directly; any field added here also needs a line in InitializeUDT and in Clone.
    ''' </summary>
    Dim Rais02NumSeq As VB6FixedString
    Dim Rais02Cgc As VB6FixedString
    Dim Rais02Prefixo As VB6FixedString
    Dim Rais02Tipo As VB6FixedString
    Dim Rais02PisPasep As VB6FixedString
    Dim Rais02Nome As VB6FixedString
    Dim Rais02DtNasc As VB6FixedString
    Dim Rais02Nacion As VB6FixedString
    Dim Rais02AnoCheg As VB6FixedString
    Dim Rais02GrauInstr As VB6FixedString
    Dim Rais02CPF As VB6FixedString
    Dim Rais02NumCart As VB6FixedString
    Dim Rais02SerieCart As VB6FixedString
    Dim Rais02DtAdm As VB6FixedString
    Dim Rais02TpAdm As VB6FixedString
    Dim Rais02SalContr As VB6FixedString
    Dim Rais02TipoSal As VB6FixedString
    Dim Rais02Horas As VB6FixedString
    Dim Rais02CBO As VB6FixedString
    Dim Rais02VincEmpr As VB6FixedString
    Dim Rais02CausaDeslig As VB6FixedString
    Dim Rais02DtDeslig As VB6FixedString
    Dim Rais02RemJan As VB6FixedString
    Dim Rais02RemFev As VB6FixedString
    Dim Rais02RemMar As VB6FixedString
    Dim Rais02RemAbr As VB6FixedString
    Dim Rais02RemMai As VB6FixedString
    Dim Rais02RemJun As VB6FixedString
    Dim Rais02RemJul As VB6FixedString
    Dim Rais02RemAgo As VB6FixedString
    Dim Rais02RemSet As VB6FixedString
    Dim Rais02RemOut As VB6FixedString
    Dim Rais02RemNov As VB6FixedString
    Dim Rais02RemDez As VB6FixedString
    Dim Rais02RemAd13 As VB6FixedString
    Dim Rais02MesAd13 As VB6FixedString
    Dim Rais02Rem13Sal As VB6FixedString
    Dim Rais02Mes13Sal As VB6FixedString
    Dim Rais02RacaCor As VB6FixedString
    Dim Rais02IdDeficiencia As VB6FixedString
    Dim Rais02DeficFisico As VB6FixedString
    Dim Rais02IndAlvara As VB6FixedString
    Dim Rais02AvPrevioInd As VB6FixedString
    Dim Rais02Sexo As VB6FixedString
    Dim Rais02MotAf1 As VB6FixedString
    Dim Rais02DtIniAf1 As VB6FixedString
    Dim Rais02DtFimAf1 As VB6FixedString
    Dim Rais02MotAf2 As VB6FixedString
    Dim Rais02DtIniAf2 As VB6FixedString
    Dim Rais02DtFimAf2 As VB6FixedString
    Dim Rais02MotAf3 As VB6FixedString
    Dim Rais02DtIniAf3 As VB6FixedString
    Dim Rais02DtFimAf3 As VB6FixedString
    Dim Rais02QtdeDiasAf As VB6FixedString
    Dim Rais02ResFerias As VB6FixedString
    Dim Rais02ResHorExtras As VB6FixedString
    Dim Rais02ResHorExtrasM As VB6FixedString
    Dim Rais02ResAcrSalar As VB6FixedString
    Dim Rais02ResAcrSalarM As VB6FixedString
    Dim Rais02ResOutrAcrSalar As VB6FixedString
    Dim Rais02ResOutrAcrSalarM As VB6FixedString
    Dim Rais02ResMultaFGTS As VB6FixedString
    Dim Rais02CNPJContrAssociativa1 As VB6FixedString
    Dim Rais02ValorContrAssociativa1 As VB6FixedString
    Dim Rais02CNPJContrAssociativa2 As VB6FixedString
    Dim Rais02ValorContrAssociativa2 As VB6FixedString
    Dim Rais02CNPJContrSindical As VB6FixedString
    Dim Rais02ValorContrSindical As VB6FixedString
    Dim Rais02CNPJContrAssistencial As VB6FixedString
    Dim Rais02ValorContrAssistencial As VB6FixedString
    Dim Rais02CNPJContrConfederativa As VB6FixedString
    Dim Rais02ValorContrConfederativa As VB6FixedString
    Dim Rais02CodMunicipioTrabalho As VB6FixedString
    Dim Rais02HorasTrabJan As VB6FixedString
    Dim Rais02HorasTrabFev As VB6FixedString
    Dim Rais02HorasTrabMar As VB6FixedString
    Dim Rais02HorasTrabAbr As VB6FixedString
    Dim Rais02HorasTrabMai As VB6FixedString
    Dim Rais02HorasTrabJun As VB6FixedString
    Dim Rais02HorasTrabJul As VB6FixedString
    Dim Rais02HorasTrabAgo As VB6FixedString
    Dim Rais02HorasTrabSet As VB6FixedString
    Dim Rais02HorasTrabOut As VB6FixedString
    Dim Rais02HorasTrabNov As VB6FixedString
    Dim Rais02HorasTrabDez As VB6FixedString
    Dim Rais02IndSindicalizado As VB6FixedString
    Dim Rais02VincAprGrav As VB6FixedString
    Dim Rais02IdTrabParcial As VB6FixedString
    Dim Rais02IdTeletrabalho As VB6FixedString
    Dim Rais02IdTrabInterm As VB6FixedString
    Dim Rais02MatrTx As VB6FixedString
    Dim Rais02Matric As VB6FixedString
    Dim Rais02UltPos As VB6FixedString

    ''' <summary>
    ''' The Boolean's value is ignored. Its only job is to give callers a constructor that runs
    ''' InitializeUDT, because a Structure cannot declare its own parameterless Sub New. Writing New
    ''' TD_Rais2_2012() skips InitializeUDT and leaves every fixed-string field at its default
    ''' value.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

	''' <summary>
	''' Assigns a new VB6FixedString of a set width to every field. Calling it on a filled instance
	''' replaces each field with a fresh instance, so the structure no longer refers to the old
	''' contents. Counting in declaration order, Rais02Nome covers characters 35 to 86: 6 + 14 + 2 +
	''' 1 + 11 = 34 characters come before it, and it is 52 wide.
	''' </summary>
	Public Sub InitializeUDT()
		Rais02NumSeq = new VB6FixedString(6I)
		Rais02Cgc = new VB6FixedString(14I)
		Rais02Prefixo = new VB6FixedString(2I)
		Rais02Tipo = new VB6FixedString(1I)
		Rais02PisPasep = new VB6FixedString(11I)
		Rais02Nome = new VB6FixedString(52I)
		Rais02DtNasc = new VB6FixedString(8I)
		Rais02Nacion = new VB6FixedString(2I)
		Rais02AnoCheg = new VB6FixedString(4I)
		Rais02GrauInstr = new VB6FixedString(2I)
		Rais02CPF = new VB6FixedString(11I)
		Rais02NumCart = new VB6FixedString(8I)
		Rais02SerieCart = new VB6FixedString(5I)
		Rais02DtAdm = new VB6FixedString(8I)
		Rais02TpAdm = new VB6FixedString(2I)
		' From here the numeric-looking fields are still strings of fixed width, so any value
		' placed in them is limited by these widths rather than by a numeric type.
		Rais02SalContr = new VB6FixedString(9I)
		Rais02TipoSal = new VB6FixedString(1I)
		Rais02Horas = new VB6FixedString(2I)
		Rais02CBO = new VB6FixedString(6I)
		Rais02VincEmpr = new VB6FixedString(2I)
		Rais02CausaDeslig = new VB6FixedString(2I)
		Rais02DtDeslig = new VB6FixedString(4I)
		' Twelve monthly fields of width 9 follow, taking 108 characters. They run from character
		' 163 to 270, since the fields before them add up to 162.
		Rais02RemJan = new VB6FixedString(9I)
		Rais02RemFev = new VB6FixedString(9I)
		Rais02RemMar = new VB6FixedString(9I)
		Rais02RemAbr = new VB6FixedString(9I)
		Rais02RemMai = new VB6FixedString(9I)
		Rais02RemJun = new VB6FixedString(9I)
		Rais02RemJul = new VB6FixedString(9I)
		Rais02RemAgo = new VB6FixedString(9I)
		Rais02RemSet = new VB6FixedString(9I)
		Rais02RemOut = new VB6FixedString(9I)
		Rais02RemNov = new VB6FixedString(9I)
		Rais02RemDez = new VB6FixedString(9I)
		Rais02RemAd13 = new VB6FixedString(9I)
		Rais02MesAd13 = new VB6FixedString(2I)
		Rais02Rem13Sal = new VB6FixedString(9I)
		Rais02Mes13Sal = new VB6FixedString(2I)

        ' These five fields are grouped apart, but they are still part of the same sequence.
        ' Rais02AvPrevioInd is 9 wide while the four before it are 1 wide, and the running total
        ' reaches 305 at its end.
        Rais02RacaCor = new VB6FixedString(1I)
        Rais02IdDeficiencia = new VB6FixedString(1I)
        Rais02DeficFisico = new VB6FixedString(1I)
        Rais02IndAlvara = new VB6FixedString(1I)
        Rais02AvPrevioInd = new VB6FixedString(9I)

		Rais02Sexo = new VB6FixedString(1I)
		Rais02MotAf1 = new VB6FixedString(2I)
		Rais02DtIniAf1 = new VB6FixedString(4I)
		Rais02DtFimAf1 = new VB6FixedString(4I)
		Rais02MotAf2 = new VB6FixedString(2I)
		Rais02DtIniAf2 = new VB6FixedString(4I)
		Rais02DtFimAf2 = new VB6FixedString(4I)
		Rais02MotAf3 = new VB6FixedString(2I)
		Rais02DtIniAf3 = new VB6FixedString(4I)
		Rais02DtFimAf3 = new VB6FixedString(4I)
		Rais02QtdeDiasAf = new VB6FixedString(3I)
		Rais02ResFerias = new VB6FixedString(8I)
		Rais02ResHorExtras = new VB6FixedString(8I)
		Rais02ResHorExtrasM = new VB6FixedString(2I)
		Rais02ResAcrSalar = new VB6FixedString(8I)
		Rais02ResAcrSalarM = new VB6FixedString(2I)
		Rais02ResOutrAcrSalar = new VB6FixedString(8I)
		Rais02ResOutrAcrSalarM = new VB6FixedString(2I)
		Rais02ResMultaFGTS = new VB6FixedString(8I)
		' Five pairs of a 14-wide field followed by an 8-wide field, 22 characters each and 110 in
		' all, taking the total from 385 to 495.
		Rais02CNPJContrAssociativa1 = new VB6FixedString(14I)
		Rais02ValorContrAssociativa1 = new VB6FixedString(8I)
		Rais02CNPJContrAssociativa2 = new VB6FixedString(14I)
		Rais02ValorContrAssociativa2 = new VB6FixedString(8I)
		Rais02CNPJContrSindical = new VB6FixedString(14I)
		Rais02ValorContrSindical = new VB6FixedString(8I)
		Rais02CNPJContrAssistencial = new VB6FixedString(14I)
		Rais02ValorContrAssistencial = new VB6FixedString(8I)
		Rais02CNPJContrConfederativa = new VB6FixedString(14I)
		Rais02ValorContrConfederativa = new VB6FixedString(8I)
		Rais02CodMunicipioTrabalho = new VB6FixedString(7I)
		' Twelve monthly fields of width 3 add 36 characters. After the 7-wide field before them,
		' they take the running total from 502 to 538.
		Rais02HorasTrabJan = new VB6FixedString(3I)
		Rais02HorasTrabFev = new VB6FixedString(3I)
		Rais02HorasTrabMar = new VB6FixedString(3I)
		Rais02HorasTrabAbr = new VB6FixedString(3I)
		Rais02HorasTrabMai = new VB6FixedString(3I)
		Rais02HorasTrabJun = new VB6FixedString(3I)
		Rais02HorasTrabJul = new VB6FixedString(3I)
		Rais02HorasTrabAgo = new VB6FixedString(3I)
		Rais02HorasTrabSet = new VB6FixedString(3I)
		Rais02HorasTrabOut = new VB6FixedString(3I)
		Rais02HorasTrabNov = new VB6FixedString(3I)
		Rais02HorasTrabDez = new VB6FixedString(3I)
		Rais02IndSindicalizado = new VB6FixedString(1I)
		Rais02VincAprGrav = new VB6FixedString(1I)
		Rais02IdTrabParcial = new VB6FixedString(1I)
        Rais02IdTeletrabalho = new VB6FixedString(1I)
        Rais02IdTrabInterm = new VB6FixedString(1I)
		Rais02MatrTx = new VB6FixedString(1I)
		' Rais02Matric (39) and Rais02UltPos (1) close the layout: 543 + 1 + 39 + 1 = 584, the
		' same total as TD_Rais9_2012.
		Rais02Matric = new VB6FixedString(39I)
		Rais02UltPos = new VB6FixedString(1I)

	End Sub

    ''' <summary>
    ''' Assigning Me to a local copies the structure field by field. Each VB6FixedString field is
    ''' then overwritten with the result of its own Clone, so the returned value holds those clone
    ''' results instead of what plain assignment gave it. The list must name every field declared
    ''' above; one left out keeps only the plain-assignment copy.
    ''' </summary>
    Public Function Clone() As TD_Rais2_2012
        Dim cloned As TD_Rais2_2012 = Me

        cloned.Rais02NumSeq = cloned.Rais02NumSeq.Clone()
        cloned.Rais02Cgc = cloned.Rais02Cgc.Clone()
        cloned.Rais02Prefixo = cloned.Rais02Prefixo.Clone()
        cloned.Rais02Tipo = cloned.Rais02Tipo.Clone()
        cloned.Rais02PisPasep = cloned.Rais02PisPasep.Clone()
        cloned.Rais02Nome = cloned.Rais02Nome.Clone()
        cloned.Rais02DtNasc = cloned.Rais02DtNasc.Clone()
        cloned.Rais02Nacion = cloned.Rais02Nacion.Clone()
        cloned.Rais02AnoCheg = cloned.Rais02AnoCheg.Clone()
        cloned.Rais02GrauInstr = cloned.Rais02GrauInstr.Clone()
        cloned.Rais02CPF = cloned.Rais02CPF.Clone()
        cloned.Rais02NumCart = cloned.Rais02NumCart.Clone()
        cloned.Rais02SerieCart = cloned.Rais02SerieCart.Clone()
        cloned.Rais02DtAdm = cloned.Rais02DtAdm.Clone()
        cloned.Rais02TpAdm = cloned.Rais02TpAdm.Clone()
        cloned.Rais02SalContr = cloned.Rais02SalContr.Clone()
        cloned.Rais02TipoSal = cloned.Rais02TipoSal.Clone()
        cloned.Rais02Horas = cloned.Rais02Horas.Clone()
        cloned.Rais02CBO = cloned.Rais02CBO.Clone()
        cloned.Rais02VincEmpr = cloned.Rais02VincEmpr.Clone()
        cloned.Rais02CausaDeslig = cloned.Rais02CausaDeslig.Clone()
        cloned.Rais02DtDeslig = cloned.Rais02DtDeslig.Clone()
        cloned.Rais02RemJan = cloned.Rais02RemJan.Clone()
        cloned.Rais02RemFev = cloned.Rais02RemFev.Clone()
        cloned.Rais02RemMar = cloned.Rais02RemMar.Clone()
        cloned.Rais02RemAbr = cloned.Rais02RemAbr.Clone()
        cloned.Rais02RemMai = cloned.Rais02RemMai.Clone()
        cloned.Rais02RemJun = cloned.Rais02RemJun.Clone()
        cloned.Rais02RemJul = cloned.Rais02RemJul.Clone()
        cloned.Rais02RemAgo = cloned.Rais02RemAgo.Clone()
        cloned.Rais02RemSet = cloned.Rais02RemSet.Clone()
        cloned.Rais02RemOut = cloned.Rais02RemOut.Clone()
        cloned.Rais02RemNov = cloned.Rais02RemNov.Clone()
        cloned.Rais02RemDez = cloned.Rais02RemDez.Clone()
        cloned.Rais02RemAd13 = cloned.Rais02RemAd13.Clone()
        cloned.Rais02MesAd13 = cloned.Rais02MesAd13.Clone()
        cloned.Rais02Rem13Sal = cloned.Rais02Rem13Sal.Clone()
        cloned.Rais02Mes13Sal = cloned.Rais02Mes13Sal.Clone()

        cloned.Rais02RacaCor = cloned.Rais02RacaCor.Clone()
        cloned.Rais02IdDeficiencia = cloned.Rais02IdDeficiencia.Clone()
        cloned.Rais02DeficFisico = cloned.Rais02DeficFisico.Clone()
        cloned.Rais02IndAlvara = cloned.Rais02IndAlvara.Clone()
        cloned.Rais02AvPrevioInd = cloned.Rais02AvPrevioInd.Clone()

        cloned.Rais02Sexo = cloned.Rais02Sexo.Clone()
        cloned.Rais02MotAf1 = cloned.Rais02MotAf1.Clone()
        cloned.Rais02DtIniAf1 = cloned.Rais02DtIniAf1.Clone()
        cloned.Rais02DtFimAf1 = cloned.Rais02DtFimAf1.Clone()
        cloned.Rais02MotAf2 = cloned.Rais02MotAf2.Clone()
        cloned.Rais02DtIniAf2 = cloned.Rais02DtIniAf2.Clone()
        cloned.Rais02DtFimAf2 = cloned.Rais02DtFimAf2.Clone()
        cloned.Rais02MotAf3 = cloned.Rais02MotAf3.Clone()
        cloned.Rais02DtIniAf3 = cloned.Rais02DtIniAf3.Clone()
        cloned.Rais02DtFimAf3 = cloned.Rais02DtFimAf3.Clone()
        cloned.Rais02QtdeDiasAf = cloned.Rais02QtdeDiasAf.Clone()
        cloned.Rais02ResFerias = cloned.Rais02ResFerias.Clone()
        cloned.Rais02ResHorExtras = cloned.Rais02ResHorExtras.Clone()
        cloned.Rais02ResHorExtrasM = cloned.Rais02ResHorExtrasM.Clone()
        cloned.Rais02ResAcrSalar = cloned.Rais02ResAcrSalar.Clone()
        cloned.Rais02ResAcrSalarM = cloned.Rais02ResAcrSalarM.Clone()
        cloned.Rais02ResOutrAcrSalar = cloned.Rais02ResOutrAcrSalar.Clone()
        cloned.Rais02ResOutrAcrSalarM = cloned.Rais02ResOutrAcrSalarM.Clone()
        cloned.Rais02ResMultaFGTS = cloned.Rais02ResMultaFGTS.Clone()
        cloned.Rais02CNPJContrAssociativa1 = cloned.Rais02CNPJContrAssociativa1.Clone()
        cloned.Rais02ValorContrAssociativa1 = cloned.Rais02ValorContrAssociativa1.Clone()
        cloned.Rais02CNPJContrAssociativa2 = cloned.Rais02CNPJContrAssociativa2.Clone()
        cloned.Rais02ValorContrAssociativa2 = cloned.Rais02ValorContrAssociativa2.Clone()
        cloned.Rais02CNPJContrSindical = cloned.Rais02CNPJContrSindical.Clone()
        cloned.Rais02ValorContrSindical = cloned.Rais02ValorContrSindical.Clone()
        cloned.Rais02CNPJContrAssistencial = cloned.Rais02CNPJContrAssistencial.Clone()
        cloned.Rais02ValorContrAssistencial = cloned.Rais02ValorContrAssistencial.Clone()
        cloned.Rais02CNPJContrConfederativa = cloned.Rais02CNPJContrConfederativa.Clone()
        cloned.Rais02ValorContrConfederativa = cloned.Rais02ValorContrConfederativa.Clone()
        cloned.Rais02CodMunicipioTrabalho = cloned.Rais02CodMunicipioTrabalho.Clone()
        cloned.Rais02HorasTrabJan = cloned.Rais02HorasTrabJan.Clone()
        cloned.Rais02HorasTrabFev = cloned.Rais02HorasTrabFev.Clone()
        cloned.Rais02HorasTrabMar = cloned.Rais02HorasTrabMar.Clone()
        cloned.Rais02HorasTrabAbr = cloned.Rais02HorasTrabAbr.Clone()
        cloned.Rais02HorasTrabMai = cloned.Rais02HorasTrabMai.Clone()
        cloned.Rais02HorasTrabJun = cloned.Rais02HorasTrabJun.Clone()
        cloned.Rais02HorasTrabJul = cloned.Rais02HorasTrabJul.Clone()
        cloned.Rais02HorasTrabAgo = cloned.Rais02HorasTrabAgo.Clone()
        cloned.Rais02HorasTrabSet = cloned.Rais02HorasTrabSet.Clone()
        cloned.Rais02HorasTrabOut = cloned.Rais02HorasTrabOut.Clone()
        cloned.Rais02HorasTrabNov = cloned.Rais02HorasTrabNov.Clone()
        cloned.Rais02HorasTrabDez = cloned.Rais02HorasTrabDez.Clone()
        cloned.Rais02IndSindicalizado = cloned.Rais02IndSindicalizado.Clone()
        cloned.Rais02VincAprGrav = cloned.Rais02VincAprGrav.Clone()
        cloned.Rais02IdTrabParcial = cloned.Rais02IdTrabParcial.Clone()
        cloned.Rais02IdTeletrabalho = cloned.Rais02IdTeletrabalho.Clone()
        cloned.Rais02IdTrabInterm = cloned.Rais02IdTrabInterm.Clone()
        cloned.Rais02MatrTx = cloned.Rais02MatrTx.Clone()
        cloned.Rais02Matric = cloned.Rais02Matric.Clone()
        cloned.Rais02UltPos = cloned.Rais02UltPos.Clone()

        ' The caller receives a separate structure value; Me is not modified by any step above.
        Return cloned

    End Function


    ''' <summary>
    ''' Private, so it is reachable only through an ICloneable reference. Returning the structure as
    ''' Object boxes the copy made by the typed Clone.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function
End Structure


''' <summary>
''' Eight fixed-width fields totalling 584 characters, the same length as TD_Rais2_2012. The first
''' four have the same widths as that structure's first four, followed by two 6-wide fields, one
''' long field and a final 1-wide field.
''' </summary>
Friend Structure TD_Rais9_2012
Implements ICloneable

    Dim Rais09NumSeq As VB6FixedString
    Dim Rais09Cgc As VB6FixedString
    Dim Rais09Prefixo As VB6FixedString
    Dim Rais09Tipo As VB6FixedString
	Dim Rais09TotRegTp1 As VB6FixedString
    Dim Rais09TotRegTp2 As VB6FixedString
    Dim Rais09Fill01 As VB6FixedString
    Dim Rais09UltPos As VB6FixedString

    ''' <summary>
    ''' As in TD_Rais2_2012, the argument is ignored and exists only so a constructor can run
    ''' InitializeUDT.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

	''' <summary>
	''' Same allocation pattern as TD_Rais2_2012.InitializeUDT. Rebuilding the fields drops their
	''' earlier instances.
	''' </summary>
	Public Sub InitializeUDT()
		Rais09NumSeq = new VB6FixedString(6I)
		Rais09Cgc = new VB6FixedString(14I)
		Rais09Prefixo = new VB6FixedString(2I)
		Rais09Tipo = new VB6FixedString(1I)
		Rais09TotRegTp1 = new VB6FixedString(6I)
        Rais09TotRegTp2 = new VB6FixedString(6I)
        ' The width 548 is what makes the total 584: 584 minus the 23-character opening run, the
        ' two 6-wide fields (12) and the final 1-wide field gives 548.
        Rais09Fill01 = new VB6FixedString(548I)
        Rais09UltPos = new VB6FixedString(1I)

	End Sub

    ''' <summary>
    ''' Copies the structure, then reassigns all eight fixed-string fields from their own Clone, in
    ''' the same way as TD_Rais2_2012.Clone.
    ''' </summary>
    Public Function Clone() As TD_Rais9_2012
        Dim cloned As TD_Rais9_2012 = Me
        cloned.Rais09NumSeq = cloned.Rais09NumSeq.Clone()
        cloned.Rais09Cgc = cloned.Rais09Cgc.Clone()
        cloned.Rais09Prefixo = cloned.Rais09Prefixo.Clone()
        cloned.Rais09Tipo = cloned.Rais09Tipo.Clone()
		cloned.Rais09TotRegTp1 = cloned.Rais09TotRegTp1.Clone()
        cloned.Rais09TotRegTp2 = cloned.Rais09TotRegTp2.Clone()
        cloned.Rais09Fill01 = cloned.Rais09Fill01.Clone()
        cloned.Rais09UltPos = cloned.Rais09UltPos.Clone()

        Return cloned
    End Function


    ''' <summary>
    ''' Interface entry point; it boxes the typed copy as Object.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function
End Structure

''' <summary>
''' Fourteen fixed-width fields plus three plain String fields: Nome, IE and IM. InitializeUDT and
''' Clone handle only the fixed-width ones. The plain strings hold any length, start as Nothing
''' until assigned, and are carried into a clone by the structure copy alone; .NET strings are
''' immutable, so sharing them between copies cannot let one copy change the other.
''' </summary>
Friend Structure TD_ManadReg0000
Implements ICloneable

	''' <summary>
	''' REG is 4 wide here and in every other structure of this kind below.
	''' </summary>
	Dim REG As VB6FixedString
	Dim Nome As String
	Dim CNPJ As VB6FixedString
	Dim CPF As VB6FixedString
	Dim CEI As VB6FixedString
	Dim NIT As VB6FixedString
	Dim UF As VB6FixedString
	Dim IE As String
	Dim COD_MUN As VB6FixedString
	Dim IM As String
	Dim SUFRAMA As VB6FixedString
	Dim IND_CENTER As VB6FixedString
	Dim DT_INI As VB6FixedString
	Dim DT_FIN As VB6FixedString
	Dim COD_VER As VB6FixedString
	Dim COD_FIN As VB6FixedString
	Dim IND_ED As VB6FixedString

	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	''' <summary>
	''' Allocates only the 14 fixed-width fields, whose widths add up to 91 characters. Nome, IE and
	''' IM are not touched and stay Nothing until a caller sets them.
	''' </summary>
	Public Sub InitializeUDT()
		REG = new VB6FixedString(4I)
		CNPJ = new VB6FixedString(14I)
		CPF = new VB6FixedString(11I)
		CEI = new VB6FixedString(12I)
		NIT = new VB6FixedString(11I)
		UF = new VB6FixedString(2I)
		COD_MUN = new VB6FixedString(5I)
		SUFRAMA = new VB6FixedString(9I)
		IND_CENTER = new VB6FixedString(1I)
		DT_INI = new VB6FixedString(8I)
		DT_FIN = new VB6FixedString(8I)
		COD_VER = new VB6FixedString(3I)
		COD_FIN = new VB6FixedString(2I)
		IND_ED = new VB6FixedString(1I)

	End Sub

	''' <summary>
	''' Reassigns the 14 fixed-width fields from their own Clone. Nome, IE and IM keep the values
	''' copied by the initial assignment from Me.
	''' </summary>
	Public Function Clone() As TD_ManadReg0000
		Dim cloned As TD_ManadReg0000 = Me

		cloned.REG = cloned.REG.Clone()
		cloned.CNPJ = cloned.CNPJ.Clone()
		cloned.CPF = cloned.CPF.Clone()
		cloned.CEI = cloned.CEI.Clone()
		cloned.NIT = cloned.NIT.Clone()
		cloned.UF = cloned.UF.Clone()
		cloned.COD_MUN = cloned.COD_MUN.Clone()
		cloned.SUFRAMA = cloned.SUFRAMA.Clone()
		cloned.IND_CENTER = cloned.IND_CENTER.Clone()
		cloned.DT_INI = cloned.DT_INI.Clone()
		cloned.DT_FIN = cloned.DT_FIN.Clone()
		cloned.COD_VER = cloned.COD_VER.Clone()
		cloned.COD_FIN = cloned.COD_FIN.Clone()
		cloned.IND_ED = cloned.IND_ED.Clone()

		Return cloned
	End Function


	''' <summary>
	''' Boxes the typed copy for ICloneable callers.
	''' </summary>
	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.Clone()
	End Function
End Structure

''' <summary>
''' Two fixed-width fields of widths 4 and 1. TD_ManadRegK001 has the same shape, but it is a
''' distinct type, so a value of one cannot be assigned to a variable of the other.
''' </summary>
Friend Structure TD_ManadReg0001
Implements ICloneable

	Dim REG As VB6FixedString
	Dim IND_MOV As VB6FixedString

	''' <summary>
	''' The argument is ignored; the constructor exists to run InitializeUDT.
	''' </summary>
	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	Public Sub InitializeUDT()
		REG = new VB6FixedString(4I)
		IND_MOV = new VB6FixedString(1I)

	End Sub

	''' <summary>
	''' Both fields are fixed-width, so both are reassigned from their own Clone.
	''' </summary>
	Public Function Clone() As TD_ManadReg0001
		Dim cloned As TD_ManadReg0001 = Me

		cloned.REG = cloned.REG.Clone()
		cloned.IND_MOV = cloned.IND_MOV.Clone()

		Return cloned
	End Function


	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.Clone()
	End Function
End Structure

''' <summary>
''' Five fixed-width fields (REG, two 8-wide fields, a 14-wide field and an 11-wide field) and five
''' plain String fields: EMP_TEC, Cargo, FONE, Fax and Email. Only the fixed-width five are
''' allocated and cloned.
''' </summary>
Friend Structure TD_ManadReg0100
Implements ICloneable

	Dim REG As VB6FixedString
	Dim EMP_TEC As String
	Dim Cargo As String
	Dim DT_INI_SERV_INF As VB6FixedString
	Dim DT_FIM_SERV_INF As VB6FixedString
	Dim CNPJ As VB6FixedString
	Dim CPF As VB6FixedString
	Dim FONE As String
	Dim Fax As String
	Dim Email As String

	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	''' <summary>
	''' The five String fields are left as Nothing here. Code that reads them before assigning them
	''' gets Nothing, not an empty string.
	''' </summary>
	Public Sub InitializeUDT()
		REG = new VB6FixedString(4I)
		DT_INI_SERV_INF = new VB6FixedString(8I)
		DT_FIM_SERV_INF = new VB6FixedString(8I)
		CNPJ = new VB6FixedString(14I)
		CPF = new VB6FixedString(11I)

	End Sub

	''' <summary>
	''' Clones the five fixed-width fields only; the String fields ride along with the structure
	''' copy.
	''' </summary>
	Public Function Clone() As TD_ManadReg0100
		Dim cloned As TD_ManadReg0100 = Me

		cloned.REG = cloned.REG.Clone()
		cloned.DT_INI_SERV_INF = cloned.DT_INI_SERV_INF.Clone()
		cloned.DT_FIM_SERV_INF = cloned.DT_FIM_SERV_INF.Clone()
		cloned.CNPJ = cloned.CNPJ.Clone()
		cloned.CPF = cloned.CPF.Clone()

		Return cloned
	End Function


	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.Clone()
	End Function
End Structure

''' <summary>
''' Only REG is fixed-width. QTD_LIN_0 is a plain String, so its length is not limited by this
''' structure.
''' </summary>
Friend Structure TD_ManadReg0990
Implements ICloneable

	Dim REG As VB6FixedString
	Dim QTD_LIN_0 As String

	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	''' <summary>
	''' Allocates REG alone; QTD_LIN_0 stays Nothing until assigned.
	''' </summary>
	Public Sub InitializeUDT()
		REG = new VB6FixedString(4I)

	End Sub

	''' <summary>
	''' Only REG needs its own Clone; QTD_LIN_0 is copied by the structure assignment.
	''' </summary>
	Public Function Clone() As TD_ManadReg0990
		Dim cloned As TD_ManadReg0990 = Me

		cloned.REG = cloned.REG.Clone()

		Return cloned
	End Function


	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.Clone()
	End Function
End Structure

''' <summary>
''' Same two widths (4 and 1) and the same pattern as TD_ManadReg0001, kept as a separate type.
''' </summary>
Friend Structure TD_ManadRegK001
Implements ICloneable

	Dim REG As VB6FixedString
	Dim IND_MOV As VB6FixedString

	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	Public Sub InitializeUDT()
		REG = new VB6FixedString(4I)
		IND_MOV = new VB6FixedString(1I)

	End Sub

	''' <summary>
	''' Reassigns both fixed-width fields from their own Clone.
	''' </summary>
	Public Function Clone() As TD_ManadRegK001
		Dim cloned As TD_ManadRegK001 = Me

		cloned.REG = cloned.REG.Clone()
		cloned.IND_MOV = cloned.IND_MOV.Clone()

		Return cloned
	End Function


	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.Clone()
	End Function
End Structure

''' <summary>
''' Twelve fixed-width fields and three plain String fields: COD_REG_TRAB, NOME_TRAB and NM_ATO_NOM.
''' Six of the fixed-width fields are 8 wide.
''' </summary>
Friend Structure TD_ManadRegK050
Implements ICloneable

	Dim REG As VB6FixedString
	Dim CNPJ As VB6FixedString
	Dim DT_ATUALIZ As VB6FixedString
	Dim COD_REG_TRAB As String
	Dim CPF As VB6FixedString
	Dim NIT As VB6FixedString
	Dim COD_CATEG As VB6FixedString
	Dim NOME_TRAB As String
	Dim DT_NASC As VB6FixedString
	Dim DT_ADMISSAO As VB6FixedString
	Dim DT_DEMISSAO As VB6FixedString
	Dim IND_VINC As VB6FixedString
	Dim TIPO_ATO_NOM As VB6FixedString
	Dim NM_ATO_NOM As String
	Dim DT_ATO_NOM As VB6FixedString

	Public Sub New(ByVal dummyArg As Boolean)
		InitializeUDT()
	End Sub

	''' <summary>
	''' Allocates the twelve fixed-width fields, whose widths add up to 4 + 14 + 8 + 11 + 11 + 2 + 8
	''' + 8 + 8 + 1 + 1 + 8 = 84. The three String fields stay Nothing until assigned.
	''' </summary>
	Public Sub InitializeUDT()
		REG = new VB6FixedString(4I)
		CNPJ = new VB6FixedString(14I)
		DT_ATUALIZ = new VB6FixedString(8I)
		CPF = new VB6FixedString(11I)
		NIT = new VB6FixedString(11I)
		COD_CATEG = new VB6FixedString(2I)
		DT_NASC = new VB6FixedString(8I)
		DT_ADMISSAO = new VB6FixedString(8I)
		DT_DEMISSAO = new VB6FixedString(8I)
		IND_VINC = new VB6FixedString(1I)
		TIPO_ATO_NOM = new VB6FixedString(1I)
		DT_ATO_NOM = new VB6FixedString(8I)

	End Sub

	''' <summary>
	''' Reassigns the same twelve fields that InitializeUDT allocates, so the two lists must be kept
	''' in step when a field is added or removed.
	''' </summary>
	Public Function Clone() As TD_ManadRegK050
		Dim cloned As TD_ManadRegK050 = Me

		cloned.REG = cloned.REG.Clone()
		cloned.CNPJ = cloned.CNPJ.Clone()
		cloned.DT_ATUALIZ = cloned.DT_ATUALIZ.Clone()
		cloned.CPF = cloned.CPF.Clone()
		cloned.NIT = cloned.NIT.Clone()
		cloned.COD_CATEG = cloned.COD_CATEG.Clone()
		cloned.DT_NASC = cloned.DT_NASC.Clone()
		cloned.DT_ADMISSAO = cloned.DT_ADMISSAO.Clone()
		cloned.DT_DEMISSAO = cloned.DT_DEMISSAO.Clone()
		cloned.IND_VINC = cloned.IND_VINC.Clone()
		cloned.TIPO_ATO_NOM = cloned.TIPO_ATO_NOM.Clone()
		cloned.DT_ATO_NOM = cloned.DT_ATO_NOM.Clone()

		Return cloned
	End Function


	''' <summary>
	''' Boxes the typed copy for callers holding an ICloneable reference.
	''' </summary>
	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.Clone()
	End Function
End Structure
