Imports VBLibrary

Friend Structure TD_Rais2
    Implements ICloneable

    Public Rais02NumSeq As VB6FixedString
    Public Rais02Cgc As VB6FixedString
    Public Rais02Prefixo As VB6FixedString
    Public Rais02Tipo As VB6FixedString
    Public Rais02PisPasep As VB6FixedString
    Public Rais02Nome As VB6FixedString
    Public Rais02DtNasc As VB6FixedString
    Public Rais02Nacion As VB6FixedString
    Public Rais02AnoCheg As VB6FixedString
    Public Rais02GrauInstr As VB6FixedString
    Public Rais02CPF As VB6FixedString
    Public Rais02NumCart As VB6FixedString
    Public Rais02SerieCart As VB6FixedString
    Public Rais02DtAdm As VB6FixedString
    Public Rais02TpAdm As VB6FixedString
    Public Rais02SalContr As VB6FixedString
    Public Rais02TipoSal As VB6FixedString
    Public Rais02Horas As VB6FixedString
    Public Rais02CBO As VB6FixedString
    Public Rais02VincEmpr As VB6FixedString
    Public Rais02CausaDeslig As VB6FixedString
    Public Rais02DtDeslig As VB6FixedString
    Public Rais02RemJan As VB6FixedString
    Public Rais02RemFev As VB6FixedString
    Public Rais02RemMar As VB6FixedString
    Public Rais02RemAbr As VB6FixedString
    Public Rais02RemMai As VB6FixedString
    Public Rais02RemJun As VB6FixedString
    Public Rais02RemJul As VB6FixedString
    Public Rais02RemAgo As VB6FixedString
    Public Rais02RemSet As VB6FixedString
    Public Rais02RemOut As VB6FixedString
    Public Rais02RemNov As VB6FixedString
    Public Rais02RemDez As VB6FixedString
    Public Rais02RemAd13 As VB6FixedString
    Public Rais02MesAd13 As VB6FixedString
    Public Rais02Rem13Sal As VB6FixedString
    Public Rais02Mes13Sal As VB6FixedString
    Public Rais02RacaCor As VB6FixedString
    Public Rais02IdDeficiencia As VB6FixedString
    Public Rais02DeficFisico As VB6FixedString
    Public Rais02IndAlvara As VB6FixedString
    Public Rais02AvPrevioInd As VB6FixedString
    Public Rais02Sexo As VB6FixedString
    Public Rais02MotAf1 As VB6FixedString
    Public Rais02DtIniAf1 As VB6FixedString
    Public Rais02DtFimAf1 As VB6FixedString
    Public Rais02MotAf2 As VB6FixedString
    Public Rais02DtIniAf2 As VB6FixedString
    Public Rais02DtFimAf2 As VB6FixedString
    Public Rais02MotAf3 As VB6FixedString
    Public Rais02DtIniAf3 As VB6FixedString
    Public Rais02DtFimAf3 As VB6FixedString
    Public Rais02QtdeDiasAf As VB6FixedString
    Public Rais02ResFerias As VB6FixedString
    Public Rais02ResHorExtras As VB6FixedString
    Public Rais02ResHorExtrasM As VB6FixedString
    Public Rais02ResAcrSalar As VB6FixedString
    Public Rais02ResAcrSalarM As VB6FixedString
    Public Rais02ResOutrAcrSalar As VB6FixedString
    Public Rais02ResOutrAcrSalarM As VB6FixedString
    Public Rais02ResMultaFGTS As VB6FixedString
    Public Rais02CNPJContrAssociativa1 As VB6FixedString
    Public Rais02ValorContrAssociativa1 As VB6FixedString
    Public Rais02CNPJContrAssociativa2 As VB6FixedString
    Public Rais02ValorContrAssociativa2 As VB6FixedString
    Public Rais02CNPJContrSindical As VB6FixedString
    Public Rais02ValorContrSindical As VB6FixedString
    Public Rais02CNPJContrAssistencial As VB6FixedString
    Public Rais02ValorContrAssistencial As VB6FixedString
    Public Rais02CNPJContrConfederativa As VB6FixedString
    Public Rais02ValorContrConfederativa As VB6FixedString
    Public Rais02CodMunicipioTrabalho As VB6FixedString
    Public Rais02HorasTrabJan As VB6FixedString
    Public Rais02HorasTrabFev As VB6FixedString
    Public Rais02HorasTrabMar As VB6FixedString
    Public Rais02HorasTrabAbr As VB6FixedString
    Public Rais02HorasTrabMai As VB6FixedString
    Public Rais02HorasTrabJun As VB6FixedString
    Public Rais02HorasTrabJul As VB6FixedString
    Public Rais02HorasTrabAgo As VB6FixedString
    Public Rais02HorasTrabSet As VB6FixedString
    Public Rais02HorasTrabOut As VB6FixedString
    Public Rais02HorasTrabNov As VB6FixedString
    Public Rais02HorasTrabDez As VB6FixedString
    Public Rais02IndSindicalizado As VB6FixedString
    Public Rais02MatrTx As VB6FixedString
    Public Rais02Matric As VB6FixedString
    Public Rais02UltPos As VB6FixedString

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        Rais02NumSeq = New VB6FixedString(6)
        Rais02Cgc = New VB6FixedString(14)
        Rais02Prefixo = New VB6FixedString(2)
        Rais02Tipo = New VB6FixedString(1)
        Rais02PisPasep = New VB6FixedString(11)
        Rais02Nome = New VB6FixedString(52)
        Rais02DtNasc = New VB6FixedString(8)
        Rais02Nacion = New VB6FixedString(2)
        Rais02AnoCheg = New VB6FixedString(4)
        Rais02GrauInstr = New VB6FixedString(2)
        Rais02CPF = New VB6FixedString(11)
        Rais02NumCart = New VB6FixedString(8)
        Rais02SerieCart = New VB6FixedString(5)
        Rais02DtAdm = New VB6FixedString(8)
        Rais02TpAdm = New VB6FixedString(1)
        Rais02SalContr = New VB6FixedString(9)
        Rais02TipoSal = New VB6FixedString(1)
        Rais02Horas = New VB6FixedString(2)
        Rais02CBO = New VB6FixedString(6)
        Rais02VincEmpr = New VB6FixedString(2)
        Rais02CausaDeslig = New VB6FixedString(2)
        Rais02DtDeslig = New VB6FixedString(4)
        Rais02RemJan = New VB6FixedString(9)
        Rais02RemFev = New VB6FixedString(9)
        Rais02RemMar = New VB6FixedString(9)
        Rais02RemAbr = New VB6FixedString(9)
        Rais02RemMai = New VB6FixedString(9)
        Rais02RemJun = New VB6FixedString(9)
        Rais02RemJul = New VB6FixedString(9)
        Rais02RemAgo = New VB6FixedString(9)
        Rais02RemSet = New VB6FixedString(9)
        Rais02RemOut = New VB6FixedString(9)
        Rais02RemNov = New VB6FixedString(9)
        Rais02RemDez = New VB6FixedString(9)
        Rais02RemAd13 = New VB6FixedString(9)
        Rais02MesAd13 = New VB6FixedString(2)
        Rais02Rem13Sal = New VB6FixedString(9)
        Rais02Mes13Sal = New VB6FixedString(2)
        Rais02RacaCor = New VB6FixedString(1)
        Rais02IdDeficiencia = New VB6FixedString(1)
        Rais02DeficFisico = New VB6FixedString(1)
        Rais02IndAlvara = New VB6FixedString(1)
        Rais02AvPrevioInd = New VB6FixedString(9)
        Rais02Sexo = New VB6FixedString(1)
        Rais02MotAf1 = New VB6FixedString(2)
        Rais02DtIniAf1 = New VB6FixedString(4)
        Rais02DtFimAf1 = New VB6FixedString(4)
        Rais02MotAf2 = New VB6FixedString(2)
        Rais02DtIniAf2 = New VB6FixedString(4)
        Rais02DtFimAf2 = New VB6FixedString(4)
        Rais02MotAf3 = New VB6FixedString(2)
        Rais02DtIniAf3 = New VB6FixedString(4)
        Rais02DtFimAf3 = New VB6FixedString(4)
        Rais02QtdeDiasAf = New VB6FixedString(3)
        Rais02ResFerias = New VB6FixedString(8)
        Rais02ResHorExtras = New VB6FixedString(8)
        Rais02ResHorExtrasM = New VB6FixedString(2)
        Rais02ResAcrSalar = New VB6FixedString(8)
        Rais02ResAcrSalarM = New VB6FixedString(2)
        Rais02ResOutrAcrSalar = New VB6FixedString(8)
        Rais02ResOutrAcrSalarM = New VB6FixedString(2)
        Rais02ResMultaFGTS = New VB6FixedString(8)
        Rais02CNPJContrAssociativa1 = New VB6FixedString(14)
        Rais02ValorContrAssociativa1 = New VB6FixedString(8)
        Rais02CNPJContrAssociativa2 = New VB6FixedString(14)
        Rais02ValorContrAssociativa2 = New VB6FixedString(8)
        Rais02CNPJContrSindical = New VB6FixedString(14)
        Rais02ValorContrSindical = New VB6FixedString(8)
        Rais02CNPJContrAssistencial = New VB6FixedString(14)
        Rais02ValorContrAssistencial = New VB6FixedString(8)
        Rais02CNPJContrConfederativa = New VB6FixedString(14)
        Rais02ValorContrConfederativa = New VB6FixedString(8)
        Rais02CodMunicipioTrabalho = New VB6FixedString(7)
        Rais02HorasTrabJan = New VB6FixedString(3)
        Rais02HorasTrabFev = New VB6FixedString(3)
        Rais02HorasTrabMar = New VB6FixedString(3)
        Rais02HorasTrabAbr = New VB6FixedString(3)
        Rais02HorasTrabMai = New VB6FixedString(3)
        Rais02HorasTrabJun = New VB6FixedString(3)
        Rais02HorasTrabJul = New VB6FixedString(3)
        Rais02HorasTrabAgo = New VB6FixedString(3)
        Rais02HorasTrabSet = New VB6FixedString(3)
        Rais02HorasTrabOut = New VB6FixedString(3)
        Rais02HorasTrabNov = New VB6FixedString(3)
        Rais02HorasTrabDez = New VB6FixedString(3)
        Rais02IndSindicalizado = New VB6FixedString(1)
        Rais02MatrTx = New VB6FixedString(2)
        Rais02Matric = New VB6FixedString(9)
        Rais02UltPos = New VB6FixedString(1)
    End Sub

    Public Function Clone() As TD_Rais2
        Dim b As TD_Rais2 = Me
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

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure

Friend Structure TD_Rais9
    Implements ICloneable

    Public Rais09NumSeq As VB6FixedString
    Public Rais09Cgc As VB6FixedString
    Public Rais09Prefixo As VB6FixedString
    Public Rais09Tipo As VB6FixedString
    Public Rais09TotRegTp1 As VB6FixedString
    Public Rais09TotRegTp2 As VB6FixedString
    Public Rais09Fill01 As VB6FixedString
    Public Rais09UltPos As VB6FixedString

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        Rais09NumSeq = New VB6FixedString(6)
        Rais09Cgc = New VB6FixedString(14)
        Rais09Prefixo = New VB6FixedString(2)
        Rais09Tipo = New VB6FixedString(1)
        Rais09TotRegTp1 = New VB6FixedString(6)
        Rais09TotRegTp2 = New VB6FixedString(6)
        Rais09Fill01 = New VB6FixedString(514)
        Rais09UltPos = New VB6FixedString(1)
    End Sub

    Public Function Clone() As TD_Rais9
        Dim b As TD_Rais9 = Me
        b.Rais09NumSeq = Rais09NumSeq.Clone()
        b.Rais09Cgc = Rais09Cgc.Clone()
        b.Rais09Prefixo = Rais09Prefixo.Clone()
        b.Rais09Tipo = Rais09Tipo.Clone()
        b.Rais09TotRegTp1 = Rais09TotRegTp1.Clone()
        b.Rais09TotRegTp2 = Rais09TotRegTp2.Clone()
        b.Rais09Fill01 = Rais09Fill01.Clone()
        b.Rais09UltPos = Rais09UltPos.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure

Friend Structure TD_Rais0_2011
    Implements ICloneable

    Public Rais00NumSeq As VB6FixedString           '  1 a   6 - 6 - N - 000000 - Numero da Seq
    Public Rais00Cgc As VB6FixedString               '  7 a  20 - 14 - X - Numérico alfanumérico à esquerda. - Ver desc. campo CGC.
    Public Rais00Prefixo As VB6FixedString           ' 21 a  22 - 02 - X - Preencher com 00.
    Public Rais00Tipo As VB6FixedString            ' 23 a  23 - 01 - X - T
    Public Rais00IndResp As VB6FixedString  ' 24 a  24 - 01 - X - 1= Empresa
    ' 2=SH Pública
    ' 3=SH Privada
    Public Rais00InscrResp As VB6FixedString '25 a 38 - Numérico alfanumérico à esquerda.
    '-               Mesmo conteúdo do CGC se IndResp = 1. No caso de 2, preencher
    '              com o CGC/CPF da SH Pública e no caso de 3 com o CNPJ/CPF
    '                Empregador da Obra Própria (OP/CEI).Se campo IndResp = 1 =>
    '                Empresa, este campo deve ter o Tipo de Inscrição do campo
    '                Empregador padronizado:
    '                '1’=CNPJ; ‘2’=CPF ou '0'.Para campos '2' e '3' este campo
    '                deve ter '0' (Zero).
    Public Rais00TpInscrResp As VB6FixedString ' 39 a  39 - 01 - X"
    Public Rais00NomeResp As VB6FixedString        ' 40 a  79 - 40 - X - Nome do Responsável
    Public Rais00EndResp As VB6FixedString      ' 80 a 119 - 40 - X - Logradouro e Nrº do imóvel do endereço do Resp.
    Public Rais00EndNroResp As VB6FixedString
    Public Rais00EndComplResp As VB6FixedString
    Public Rais00BaiResp As VB6FixedString
    Public Rais00CepResp As VB6FixedString
    Public Rais00CdMunResp As VB6FixedString
    Public Rais00NmMun As VB6FixedString
    Public Rais00UFResp As VB6FixedString
    Public Rais00DDDTelFax As VB6FixedString
    Public Rais00NroTelFax As VB6FixedString
    Public Rais00Retifica As VB6FixedString
    Public Rais00DtRetif As VB6FixedString
    Public Rais00DtGeracao As VB6FixedString
    Public Rais00EmailResp As VB6FixedString
    Public Rais00Responsavel As VB6FixedString '285 a 336 - 52 - X - Nome do Responsável pela Remessa

    Public Rais00Fill01 As VB6FixedString          '337 a 356 - 20 - X
    Public Rais00TamReg As VB6FixedString           '357 a 360 - 04 - X - Tamanho de Registro
    Public Rais00CpfRespEntrega As VB6FixedString    '361 a 371 - CPF do Responsável pela Entrega da RAIS
    Public Rais00CreaRetif As VB6FixedString      '372 a 383 - Nº do registro Crea de obras novas como responsável pela foram da declaração.
    Public Rais00DtNascResp As VB6FixedString       '384 a 391 - AAAAMMDD - Data de Nascimento do Responsável pela RAIS da empresa no caso de tipo Pessoa “2”
    Public Rais00Fill02 As VB6FixedString         '392 a 550 - 159 - X - Filler
    Public Rais00UltPos As VB6FixedString           '551 a 551 - 01 - X - '

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        Rais00NumSeq = New VB6FixedString(6)
        Rais00Cgc = New VB6FixedString(14)
        Rais00Prefixo = New VB6FixedString(2)
        Rais00Tipo = New VB6FixedString(1)
        Rais00IndResp = New VB6FixedString(1)
        Rais00InscrResp = New VB6FixedString(14)
        Rais00TpInscrResp = New VB6FixedString(1)
        Rais00NomeResp = New VB6FixedString(40)
        Rais00EndResp = New VB6FixedString(40)
        Rais00EndNroResp = New VB6FixedString(6)
        Rais00EndComplResp = New VB6FixedString(21)
        Rais00BaiResp = New VB6FixedString(19)
        Rais00CepResp = New VB6FixedString(8)
        Rais00CdMunResp = New VB6FixedString(7)
        Rais00NmMun = New VB6FixedString(30)
        Rais00UFResp = New VB6FixedString(2)
        Rais00DDDTelFax = New VB6FixedString(2)
        Rais00NroTelFax = New VB6FixedString(8)
        Rais00Retifica = New VB6FixedString(1)
        Rais00DtRetif = New VB6FixedString(8)
        Rais00DtGeracao = New VB6FixedString(8)
        Rais00EmailResp = New VB6FixedString(45)
        Rais00Responsavel = New VB6FixedString(52)
        Rais00Fill01 = New VB6FixedString(20)
        Rais00TamReg = New VB6FixedString(4)
        Rais00CpfRespEntrega = New VB6FixedString(11)
        Rais00CreaRetif = New VB6FixedString(12)
        Rais00DtNascResp = New VB6FixedString(8)
        Rais00Fill02 = New VB6FixedString(159)
        Rais00UltPos = New VB6FixedString(1)
    End Sub

    Public Function Clone() As TD_Rais0_2011
        Dim b As TD_Rais0_2011 = Me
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

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure
