''' <summary>
''' One RAIS row for a company code, branch number and person code. Salva checks for duplicates on
''' those three values plus raiCodVinc. MontaSet and LeProximo fill the properties from the table,
''' Salva inserts them, and Exclui deletes rows. Every method needs the connection in BD, and
''' MontaSet and BuscaChave also need TipoBanco. Errors go to CR_TrataErros and are reported in
''' Retorno rather than thrown.
''' </summary>
Friend Class oRais
    Implements IDisposable

    ''' <summary>
    ''' Holds the answer of the last BuscaChave query that ran: True when a row with the same
    ''' company, branch, person and CodVinc was found. Salva reads it and returns without writing
    ''' when it is True. Only BuscaChave changes it, so it keeps its value across Salva calls until
    ''' BuscaChave runs again.
    ''' </summary>
    Dim mvarChaveExiste As Boolean = False
    ''' <summary>
    ''' True once a BuscaChave query has run to the end, and False again only when a BuscaChave
    ''' query fails. Salva refuses to insert while it is False. The TipoBanco guard in BuscaChave
    ''' exits without touching it, so an earlier True survives that path.
    ''' </summary>
    Dim mvarBuscaChave As Boolean = False
    ''' <summary>
    ''' Connection assigned through BD and used by every query in the class. MontaSet is the only
    ''' method that tests it for Nothing. In BuscaChave, Salva and Exclui a missing connection shows
    ''' up as an error from Execute, which goes to each method's error handler.
    ''' </summary>
    Dim mvarCn As ADODB.Connection = Nothing
    ''' <summary>
    ''' Recordset opened by MontaSet and shared with LeProximo and sMoveDados. LeProximo advances it
    ''' and sMoveDados copies its current row into the fields. MontaSet closes any open one before
    ''' replacing it, and Class_Terminate_VB6 drops the reference.
    ''' </summary>
    Dim mvarDset As ADODB.Recordset = Nothing
    ''' <summary>
    ''' Backing value for Retorno. Each public method except BuscaChave sets it on every path it
    ''' finishes, with 0 for success, 1 for no row or end of data, and 2 for a missing setting or an
    ''' error.
    ''' </summary>
    Dim mvarRetorno As Int16
    Dim mvarTotalSet As Boolean
    Dim mvarOrdemSet As Int16
    ''' <summary>
    ''' Compared only against -1 in MontaSet and BuscaChave. Any other assigned value, 0 included,
    ''' lets both methods run, and the value itself is not used in building the SQL.
    ''' </summary>
    Dim mvarTipoBanco As Int16 = -1
    
    'dados obrigatórios
    Dim mraiCodEmpresa As String = ""
    ''' <summary>
    ''' Second key column. Int16, so the branch number must lie between -32768 and 32767. It is
    ''' concatenated into the SQL without quotes, for example 3 becomes "raiNroFilial = 3".
    ''' </summary>
    Dim mraiNroFilial As Int16
    ''' <summary>
    ''' Third key column. Int32, concatenated into the SQL without quotes in MontaSet, BuscaChave
    ''' and Salva.
    ''' </summary>
    Dim mraiCodPessoa As Int32
    Dim mraiCodEmpresaAnt As String = ""
    Dim mraiNroFilialAnt As Int16
    Dim mraiNegativa As Int16
    Dim mraiTpMov As String = ""
    Dim mraiPisPasep As String = ""
    Dim mraiNome As String = ""
    Dim mraiDtNasc As String = ""
    Dim mraiNacion As String = ""
    Dim mraiAnoCheg As String = ""
    Dim mraiGrauInstr As String = ""
    Dim mraiCPF As String = ""
    Dim mraiNumCart As String = ""
    Dim mraiSerieCart As String = ""
    Dim mraiDtAdm As String = ""
    Dim mraiTpAdm As String = ""
    ''' <summary>
    ''' Double amount. Salva writes it through CR_DesformatVlr, and sMoveDados reads it back through
    ''' CR_fFormataValor. A DBNull column loads as 0.
    ''' </summary>
    Dim mraiSalContr As Double
    Dim mraiTipoSal As String = ""
    Dim mraiHoras As String = ""
    Dim mraiCBO As String = ""
    Dim mraiVincEmpr As String = ""
    Dim mraiOpcao As String = ""
    Dim mraiMesOpcao As String = ""
    Dim mraiAnoOpcao As String = ""
    Dim mraiCausaDeslig As String = ""
    Dim mraiDtDeslig As String = ""


    ''' <summary>
    ''' Twelve monthly amounts, January to December. Each one goes through the same CR_DesformatVlr
    ''' on write and CR_fFormataValor on read as SalContr.
    ''' </summary>
    Dim mraiRemJan As Double
    Dim mraiRemFev As Double
    Dim mraiRemMar As Double
    Dim mraiRemAbr As Double
    Dim mraiRemMai As Double
    Dim mraiRemJun As Double
    Dim mraiRemJul As Double
    Dim mraiRemAgo As Double
    Dim mraiRemSet As Double
    Dim mraiRemOut As Double
    Dim mraiRemNov As Double
    Dim mraiRemDez As Double
    ''' <summary>
    ''' The 13th-salary advance and the 13th salary are each stored as an amount followed by a month
    ''' kept as text. Salva quotes the months and writes the amounts through CR_DesformatVlr.
    ''' </summary>
    Dim mraiRemAd13 As Double
    Dim mraiMesAd13 As String = ""
    Dim mraiRem13Sal As Double
    Dim mraiMes13Sal As String = ""
    ''' <summary>
    ''' Int32 written into the SQL as a bare number and loaded with an IsDBNull check, so a NULL
    ''' column becomes 0.
    ''' </summary>
    Dim mraiMatric As Int32
    Dim mraiRacaCor As String = ""

    ''' <summary>
    ''' These three text columns are loaded by concatenating with "", not through IsDBNull checks. A
    ''' NULL column still ends up as "".
    ''' </summary>
    Dim mraiDeficFisico As String = ""
    Dim mraiIndAlvara As String = ""
    Dim mraiSexo As String = ""
    ''' <summary>
    ''' Double amount that Salva writes through CR_DesformatVlr. sMoveDados loads it by
    ''' concatenating it with 0 and does not use CR_fFormataValor, unlike the other amounts.
    ''' </summary>
    Dim mraiAvPrevioInd As Double
    ''' <summary>
    ''' Fourth key column, used only by BuscaChave and not by MontaSet. It starts at 0, so a
    ''' BuscaChave call made before CodVinc is set checks for raiCodVinc = 0.
    ''' </summary>
    Dim mraiCodVinc As Short
    Dim mraiInscrPrinc As String = ""
    Dim mraiInscrVinc As String = ""
    Dim mraiCodGRPS As Short
    Dim mraiIdVinc5SM As Short
    Dim mraiIdVincAc5SM As Short

    ''' <summary>
    ''' Three absence slots, each a reason, a start date and an end date, all held as text. They are
    ''' quoted through fAspas on write and loaded back by sMoveDados.
    ''' </summary>
    Dim mraiMotAf1 As String = ""
    Dim mraiDtIniAf1 As String = ""
    Dim mraiDtFimAf1 As String = ""
    Dim mraiMotAf2 As String = ""
    Dim mraiDtIniAf2 As String = ""
    Dim mraiDtFimAf2 As String = ""
    Dim mraiMotAf3 As String = ""
    Dim mraiDtIniAf3 As String = ""
    Dim mraiDtFimAf3 As String = ""
    ''' <summary>
    ''' Last column that sMoveDados copies. Every field declared below this one is written by Salva
    ''' but never loaded from the table.
    ''' </summary>
    Dim mraiQtdeDiasAf As Int16
    ''' <summary>
    ''' Res amounts stored as Double. Each amount that ends in M has a companion Int16 that is
    ''' written beside it as a bare number.
    ''' </summary>
    Dim mraiResFerias As Double
    Dim mraiResHorExtras As Double
    Dim mraiResHorExtrasM As Int16
    Dim mraiResAcrSalar As Double
    Dim mraiResAcrSalarM As Int16
    Dim mraiResOutrAcrSalar As Double
    Dim mraiResOutrAcrSalarM As Int16
    Dim mraiResMultaFGTS As Double

    ''' <summary>
    ''' Pairs of a registration number and an amount for each contribution. The numbers are quoted
    ''' text and the amounts go through CR_DesformatVlr.
    ''' </summary>
    Dim mraiCNPJContrAssociativa1 As String = ""
    Dim mraiValorContrAssociativa1 As Double
    Dim mraiCNPJContrAssociativa2 As String = ""
    Dim mraiValorContrAssociativa2 As Double
    Dim mraiCNPJContrSindical As String = ""
    Dim mraiValorContrSindical As Double
    Dim mraiCNPJContrAssistencial As String = ""
    Dim mraiValorContrAssistencial As Double
    Dim mraiCNPJContrConfederativa As String = ""
    Dim mraiValorContrConfederativa As Double
    ''' <summary>
    ''' Text quoted through fAspas. After MontaSet it still holds whatever was set earlier, or ""
    ''' after a Salva reset.
    ''' </summary>
    Dim mraiCodMunicipioTrabalho As String = ""

    ''' <summary>
    ''' Declared as Double, but Salva writes them through Int. A value such as 44.5 is stored as 44.
    ''' </summary>
    Dim mraiHorasTrabJan As Double
    Dim mraiHorasTrabFev As Double
    Dim mraiHorasTrabMar As Double
    Dim mraiHorasTrabAbr As Double
    Dim mraiHorasTrabMai As Double
    Dim mraiHorasTrabJun As Double
    Dim mraiHorasTrabJul As Double
    Dim mraiHorasTrabAgo As Double
    Dim mraiHorasTrabSet As Double
    Dim mraiHorasTrabOut As Double
    Dim mraiHorasTrabNov As Double
    Dim mraiHorasTrabDez As Double
    ''' <summary>
    ''' Indicator strings added at the end of the INSERT column list. They are quoted through fAspas
    ''' and are not loaded by sMoveDados.
    ''' </summary>
    Dim mraiIndSindicalizado As String = ""
    Dim mraiVincAprGrav As String = ""
    Dim mraiIdTrabParcial As String = ""
    Dim mraiIdTeletrabalho As String = ""
    Dim mraiIdTrabInterm As String = ""


#Region "Atributos de leitura e gravação"

    Public Property ResFerias() As Double
        Get
            ResFerias = mraiResFerias
        End Get
        Set(ByVal value As Double)
            mraiResFerias = value
        End Set
    End Property
    Public Property ResHorExtras() As Double
        Get
            ResHorExtras = mraiResHorExtras
        End Get
        Set(ByVal value As Double)
            mraiResHorExtras = value
        End Set
    End Property
    Public Property ResHorExtrasM() As Int16
        Get
            ResHorExtrasM = mraiResHorExtrasM
        End Get
        Set(ByVal value As Int16)
            mraiResHorExtrasM = value
        End Set
    End Property
    Public Property ResAcrSalar() As Double
        Get
            ResAcrSalar = mraiResAcrSalar
        End Get
        Set(ByVal value As Double)
            mraiResAcrSalar = value
        End Set
    End Property
    Public Property ResAcrSalarM() As Int16
        Get
            ResAcrSalarM = mraiResAcrSalarM
        End Get
        Set(ByVal value As Int16)
            mraiResAcrSalarM = value
        End Set
    End Property
    Public Property ResOutrAcrSalar() As Double
        Get
            ResOutrAcrSalar = mraiResOutrAcrSalar
        End Get
        Set(ByVal value As Double)
            mraiResOutrAcrSalar = value
        End Set
    End Property
    Public Property ResOutrAcrSalarM() As Int16
        Get
            ResOutrAcrSalarM = mraiResOutrAcrSalarM
        End Get
        Set(ByVal value As Int16)
            mraiResOutrAcrSalarM = value
        End Set
    End Property
    Public Property ResMultaFGTS() As Double
        Get
            ResMultaFGTS = mraiResMultaFGTS
        End Get
        Set(ByVal value As Double)
            mraiResMultaFGTS = value
        End Set
    End Property
    ''' <summary>
    ''' First contribution registration number, written quoted through fAspas. Its value is paired
    ''' with ValorContrAssociativa1, which is written right after it in Salva.
    ''' </summary>
    Public Property CNPJContrAssociativa1() As String
        Get
            CNPJContrAssociativa1 = mraiCNPJContrAssociativa1
        End Get
        Set(ByVal value As String)
            mraiCNPJContrAssociativa1 = value
        End Set
    End Property
    ''' <summary>
    ''' Written through CR_DesformatVlr like the other amounts. No method in this class reads it
    ''' back from the table.
    ''' </summary>
    Public Property ValorContrAssociativa1() As Double
        Get
            ValorContrAssociativa1 = mraiValorContrAssociativa1
        End Get
        Set(ByVal value As Double)
            mraiValorContrAssociativa1 = value
        End Set
    End Property
    Public Property CNPJContrAssociativa2() As String
        Get
            CNPJContrAssociativa2 = mraiCNPJContrAssociativa2
        End Get
        Set(ByVal value As String)
            mraiCNPJContrAssociativa2 = value
        End Set
    End Property
    Public Property ValorContrAssociativa2() As Double
        Get
            ValorContrAssociativa2 = mraiValorContrAssociativa2
        End Get
        Set(ByVal value As Double)
            mraiValorContrAssociativa2 = value
        End Set
    End Property
    Public Property CNPJContrSindical() As String
        Get
            CNPJContrSindical = mraiCNPJContrSindical
        End Get
        Set(ByVal value As String)
            mraiCNPJContrSindical = value
        End Set
    End Property
    Public Property ValorContrSindical() As Double
        Get
            ValorContrSindical = mraiValorContrSindical
        End Get
        Set(ByVal value As Double)
            mraiValorContrSindical = value
        End Set
    End Property
    Public Property CNPJContrAssistencial() As String
        Get
            CNPJContrAssistencial = mraiCNPJContrAssistencial
        End Get
        Set(ByVal value As String)
            mraiCNPJContrAssistencial = value
        End Set
    End Property
    Public Property ValorContrAssistencial() As Double
        Get
            ValorContrAssistencial = mraiValorContrAssistencial
        End Get
        Set(ByVal value As Double)
            mraiValorContrAssistencial = value
        End Set
    End Property
    Public Property CNPJContrConfederativa() As String
        Get
            CNPJContrConfederativa = mraiCNPJContrConfederativa
        End Get
        Set(ByVal value As String)
            mraiCNPJContrConfederativa = value
        End Set
    End Property
    Public Property ValorContrConfederativa() As Double
        Get
            ValorContrConfederativa = mraiValorContrConfederativa
        End Get
        Set(ByVal value As Double)
            mraiValorContrConfederativa = value
        End Set
    End Property
    Public Property CodMunicipioTrabalho() As String
        Get
            CodMunicipioTrabalho = mraiCodMunicipioTrabalho
        End Get
        Set(ByVal value As String)
            mraiCodMunicipioTrabalho = value
        End Set
    End Property

    ''' <summary>
    ''' Stored by Salva through Int, so only the whole part reaches the table: 44.5 is saved as 44.
    ''' The other monthly HorasTrab values work the same way.
    ''' </summary>
    Public Property HorasTrabJan() As Double
        Get
            HorasTrabJan = mraiHorasTrabJan
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabJan = value
        End Set
    End Property
    Public Property HorasTrabFev() As Double
        Get
            HorasTrabFev = mraiHorasTrabFev
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabFev = value
        End Set
    End Property
    Public Property HorasTrabMar() As Double
        Get
            HorasTrabMar = mraiHorasTrabMar
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabMar = value
        End Set
    End Property
    Public Property HorasTrabAbr() As Double
        Get
            HorasTrabAbr = mraiHorasTrabAbr
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabAbr = value
        End Set
    End Property
    Public Property HorasTrabMai() As Double
        Get
            HorasTrabMai = mraiHorasTrabMai
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabMai = value
        End Set
    End Property
    Public Property HorasTrabJun() As Double
        Get
            HorasTrabJun = mraiHorasTrabJun
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabJun = value
        End Set
    End Property
    Public Property HorasTrabJul() As Double
        Get
            HorasTrabJul = mraiHorasTrabJul
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabJul = value
        End Set
    End Property
    Public Property HorasTrabAgo() As Double
        Get
            HorasTrabAgo = mraiHorasTrabAgo
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabAgo = value
        End Set
    End Property
    Public Property HorasTrabSet() As Double
        Get
            HorasTrabSet = mraiHorasTrabSet
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabSet = value
        End Set
    End Property
    Public Property HorasTrabOut() As Double
        Get
            HorasTrabOut = mraiHorasTrabOut
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabOut = value
        End Set
    End Property
    Public Property HorasTrabNov() As Double
        Get
            HorasTrabNov = mraiHorasTrabNov
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabNov = value
        End Set
    End Property
    Public Property HorasTrabDez() As Double
        Get
            HorasTrabDez = mraiHorasTrabDez
        End Get
        Set(ByVal value As Double)
            mraiHorasTrabDez = value
        End Set
    End Property

    Public Property MotAf1() As String
        Get
            MotAf1 = mraiMotAf1
        End Get
        Set(ByVal value As String)
            mraiMotAf1 = value
        End Set
    End Property
    Public Property DtIniAf1() As String
        Get
            DtIniAf1 = mraiDtIniAf1
        End Get
        Set(ByVal value As String)
            mraiDtIniAf1 = value
        End Set
    End Property
    Public Property DtFimAf1() As String
        Get
            DtFimAf1 = mraiDtFimAf1
        End Get
        Set(ByVal value As String)
            mraiDtFimAf1 = value
        End Set
    End Property
    Public Property MotAf2() As String
        Get
            MotAf2 = mraiMotAf2
        End Get
        Set(ByVal value As String)
            mraiMotAf2 = value
        End Set
    End Property
    Public Property DtIniAf2() As String
        Get
            DtIniAf2 = mraiDtIniAf2
        End Get
        Set(ByVal value As String)
            mraiDtIniAf2 = value
        End Set
    End Property
    Public Property DtFimAf2() As String
        Get
            DtFimAf2 = mraiDtFimAf2
        End Get
        Set(ByVal value As String)
            mraiDtFimAf2 = value
        End Set
    End Property
    Public Property MotAf3() As String
        Get
            MotAf3 = mraiMotAf3
        End Get
        Set(ByVal value As String)
            mraiMotAf3 = value
        End Set
    End Property
    Public Property DtIniAf3() As String
        Get
            DtIniAf3 = mraiDtIniAf3
        End Get
        Set(ByVal value As String)
            mraiDtIniAf3 = value
        End Set
    End Property
    Public Property DtFimAf3() As String
        Get
            DtFimAf3 = mraiDtFimAf3
        End Get
        Set(ByVal value As String)
            mraiDtFimAf3 = value
        End Set
    End Property
    ''' <summary>
    ''' Int16 count written as a bare number. It is the last value that sMoveDados loads from the
    ''' row.
    ''' </summary>
    Public Property QtdeDiasAf() As Int16
        Get
            QtdeDiasAf = mraiQtdeDiasAf
        End Get
        Set(ByVal value As Int16)
            mraiQtdeDiasAf = value
        End Set
    End Property

    ''' <summary>
    ''' First key column. MontaSet, BuscaChave and Exclui with pModo 0 all filter on it after fAspas
    ''' quoting. Salva clears it to "" after an insert, so it must be set again before the next
    ''' record.
    ''' </summary>
    Public Property CodEmpresa() As String
        Get
            CodEmpresa = mraiCodEmpresa
        End Get
        Set(ByVal value As String)
            mraiCodEmpresa = value
        End Set
    End Property
    ''' <summary>
    ''' Written unquoted into every query. Salva resets it to 0 after a successful insert.
    ''' </summary>
    Public Property NroFilial() As Int16
        Get
            NroFilial = mraiNroFilial
        End Get
        Set(ByVal value As Int16)
            mraiNroFilial = value
        End Set
    End Property
    ''' <summary>
    ''' Written unquoted. With company and branch it selects the rows that MontaSet loads, and Salva
    ''' resets it to 0 after a successful insert.
    ''' </summary>
    Public Property CodPessoa() As Int32
        Get
            CodPessoa = mraiCodPessoa
        End Get
        Set(ByVal value As Int32)
            mraiCodPessoa = value
        End Set
    End Property
    ''' <summary>
    ''' Written quoted through fAspas in the INSERT and loaded back by sMoveDados, but it is never
    ''' used as a filter.
    ''' </summary>
    Public Property CodEmpresaAnt() As String
        Get
            CodEmpresaAnt = mraiCodEmpresaAnt
        End Get
        Set(ByVal value As String)
            mraiCodEmpresaAnt = value
        End Set
    End Property
    ''' <summary>
    ''' Int16 written as a bare number and loaded back by sMoveDados, where a NULL column becomes 0.
    ''' </summary>
    Public Property NroFilialAnt() As Int16
        Get
            NroFilialAnt = mraiNroFilialAnt
        End Get
        Set(ByVal value As Int16)
            mraiNroFilialAnt = value
        End Set
    End Property
    ''' <summary>
    ''' Int16 written into the INSERT without quotes, so a value of 1 appears as "1," in the VALUES
    ''' list.
    ''' </summary>
    Public Property Negativa() As Int16
        Get
            Negativa = mraiNegativa
        End Get
        Set(ByVal value As Int16)
            mraiNegativa = value
        End Set
    End Property
    ''' <summary>
    ''' Text quoted through fAspas on write and loaded back with an IsDBNull check.
    ''' </summary>
    Public Property TpMov() As String
        Get
            TpMov = mraiTpMov
        End Get
        Set(ByVal value As String)
            mraiTpMov = value
        End Set
    End Property
    ''' <summary>
    ''' This value is wrapped by CR_fCheckTexto inside single quotes in Salva, not by fAspas. How a
    ''' quote inside it is treated depends on that routine.
    ''' </summary>
    Public Property PisPasep() As String
        Get
            PisPasep = mraiPisPasep
        End Get
        Set(ByVal value As String)
            mraiPisPasep = value
        End Set
    End Property
    ''' <summary>
    ''' Quoted in Salva through CR_fCheckTexto like PisPasep and CPF, and loaded back as plain text
    ''' by sMoveDados.
    ''' </summary>
    Public Property Nome() As String
        Get
            Nome = mraiNome
        End Get
        Set(ByVal value As String)
            mraiNome = value
        End Set
    End Property
    Public Property DtNasc() As String
        Get
            DtNasc = mraiDtNasc
        End Get
        Set(ByVal value As String)
            mraiDtNasc = value
        End Set
    End Property
    Public Property Nacion() As String
        Get
            Nacion = mraiNacion
        End Get
        Set(ByVal value As String)
            mraiNacion = value
        End Set
    End Property
    Public Property AnoCheg() As String
        Get
            AnoCheg = mraiAnoCheg
        End Get
        Set(ByVal value As String)
            mraiAnoCheg = value
        End Set
    End Property
    Public Property GrauInstr() As String
        Get
            GrauInstr = mraiGrauInstr
        End Get
        Set(ByVal value As String)
            mraiGrauInstr = value
        End Set
    End Property
    Public Property IndSindicalizado() As String
        Get
            IndSindicalizado = mraiIndSindicalizado
        End Get
        Set(ByVal value As String)
            mraiIndSindicalizado = value
        End Set
    End Property
    Public Property VincAprGrav() As String
        Get
            VincAprGrav = mraiVincAprGrav
        End Get
        Set(ByVal value As String)
            mraiVincAprGrav = value
        End Set
    End Property
    Public Property IdTrabParcial() As String
        Get
            IdTrabParcial = mraiIdTrabParcial
        End Get
        Set(ByVal value As String)
            mraiIdTrabParcial = value
        End Set
    End Property
    Public Property IdTeletrabalho() As String
        Get
            IdTeletrabalho = mraiIdTeletrabalho
        End Get
        Set(ByVal value As String)
            mraiIdTeletrabalho = value
        End Set
    End Property
    Public Property IdTrabInterm() As String
        Get
            IdTrabInterm = mraiIdTrabInterm
        End Get
        Set(ByVal value As String)
            mraiIdTrabInterm = value
        End Set
    End Property

    ''' <summary>
    ''' The third value that Salva passes through CR_fCheckTexto rather than fAspas.
    ''' </summary>
    Public Property CPF() As String
        Get
            CPF = mraiCPF
        End Get
        Set(ByVal value As String)
            mraiCPF = value
        End Set
    End Property
    Public Property NumCart() As String
        Get
            NumCart = mraiNumCart
        End Get
        Set(ByVal value As String)
            mraiNumCart = value
        End Set
    End Property
    Public Property SerieCart() As String
        Get
            SerieCart = mraiSerieCart
        End Get
        Set(ByVal value As String)
            mraiSerieCart = value
        End Set
    End Property
    Public Property dtAdm() As String
        Get
            dtAdm = mraiDtAdm
        End Get
        Set(ByVal value As String)
            mraiDtAdm = value
        End Set
    End Property
    Public Property TpAdm() As String
        Get
            TpAdm = mraiTpAdm
        End Get
        Set(ByVal value As String)
            mraiTpAdm = value
        End Set
    End Property
    ''' <summary>
    ''' Amount written through CR_DesformatVlr and read back through CR_fFormataValor. It is reset
    ''' to 0 after a successful Salva.
    ''' </summary>
    Public Property salContr() As Double
        Get
            salContr = mraiSalContr
        End Get
        Set(ByVal value As Double)
            mraiSalContr = value
        End Set
    End Property
    Public Property TipoSal() As String
        Get
            TipoSal = mraiTipoSal
        End Get
        Set(ByVal value As String)
            mraiTipoSal = value
        End Set
    End Property
    ''' <summary>
    ''' Held as text and written in quotes, unlike the monthly HorasTrab values, which are Double
    ''' and truncated by Int.
    ''' </summary>
    Public Property Horas() As String
        Get
            Horas = mraiHoras
        End Get
        Set(ByVal value As String)
            mraiHoras = value
        End Set
    End Property
    Public Property CBO() As String
        Get
            CBO = mraiCBO
        End Get
        Set(ByVal value As String)
            mraiCBO = value
        End Set
    End Property
    Public Property VincEmpr() As String
        Get
            VincEmpr = mraiVincEmpr
        End Get
        Set(ByVal value As String)
            mraiVincEmpr = value
        End Set
    End Property
    Public Property Opcao() As String
        Get
            Opcao = mraiOpcao
        End Get
        Set(ByVal value As String)
            mraiOpcao = value
        End Set
    End Property
    Public Property MesOpcao() As String
        Get
            MesOpcao = mraiMesOpcao
        End Get
        Set(ByVal value As String)
            mraiMesOpcao = value
        End Set
    End Property
    Public Property AnoOpcao() As String
        Get
            AnoOpcao = mraiAnoOpcao
        End Get
        Set(ByVal value As String)
            mraiAnoOpcao = value
        End Set
    End Property
    Public Property CausaDeslig() As String
        Get
            CausaDeslig = mraiCausaDeslig
        End Get
        Set(ByVal value As String)
            mraiCausaDeslig = value
        End Set
    End Property

    Public Property DtDeslig() As String
        Get
            DtDeslig = mraiDtDeslig
        End Get
        Set(ByVal value As String)
            mraiDtDeslig = value
        End Set
    End Property
    Public Property RemJan() As Double
        Get
            RemJan = mraiRemJan
        End Get
        Set(ByVal value As Double)
            mraiRemJan = value
        End Set
    End Property
    Public Property RemFev() As Double
        Get
            RemFev = mraiRemFev
        End Get
        Set(ByVal value As Double)
            mraiRemFev = value
        End Set
    End Property
    Public Property RemMar() As Double
        Get
            RemMar = mraiRemMar
        End Get
        Set(ByVal value As Double)
            mraiRemMar = value
        End Set
    End Property
    Public Property RemAbr() As Double
        Get
            RemAbr = mraiRemAbr
        End Get
        Set(ByVal value As Double)
            mraiRemAbr = value
        End Set
    End Property
    Public Property RemMai() As Double
        Get
            RemMai = mraiRemMai
        End Get
        Set(ByVal value As Double)
            mraiRemMai = value
        End Set
    End Property
    Public Property RemJun() As Double
        Get
            RemJun = mraiRemJun
        End Get
        Set(ByVal value As Double)
            mraiRemJun = value
        End Set
    End Property
    Public Property RemJul() As Double
        Get
            RemJul = mraiRemJul
        End Get
        Set(ByVal value As Double)
            mraiRemJul = value
        End Set
    End Property
    Public Property RemAgo() As Double
        Get
            RemAgo = mraiRemAgo
        End Get
        Set(ByVal value As Double)
            mraiRemAgo = value
        End Set
    End Property
    Public Property RemSet() As Double
        Get
            RemSet = mraiRemSet
        End Get
        Set(ByVal value As Double)
            mraiRemSet = value
        End Set
    End Property
    Public Property RemOut() As Double
        Get
            RemOut = mraiRemOut
        End Get
        Set(ByVal value As Double)
            mraiRemOut = value
        End Set
    End Property
    Public Property RemNov() As Double
        Get
            RemNov = mraiRemNov
        End Get
        Set(ByVal value As Double)
            mraiRemNov = value
        End Set
    End Property
    Public Property RemDez() As Double
        Get
            RemDez = mraiRemDez
        End Get
        Set(ByVal value As Double)
            mraiRemDez = value
        End Set
    End Property
    Public Property RemAd13() As Double
        Get
            RemAd13 = mraiRemAd13
        End Get
        Set(ByVal value As Double)
            mraiRemAd13 = value
        End Set
    End Property
    ''' <summary>
    ''' Month text that accompanies RemAd13, written quoted through fAspas.
    ''' </summary>
    Public Property MesAd13() As String
        Get
            MesAd13 = mraiMesAd13
        End Get
        Set(ByVal value As String)
            mraiMesAd13 = value
        End Set
    End Property
    Public Property Rem13Sal() As Double
        Get
            Rem13Sal = mraiRem13Sal
        End Get
        Set(ByVal value As Double)
            mraiRem13Sal = value
        End Set
    End Property
    ''' <summary>
    ''' Month text that accompanies Rem13Sal. It is read back from the raiMes13Sal column.
    ''' </summary>
    Public Property mes13Sal() As String
        Get
            mes13Sal = mraiMes13Sal
        End Get
        Set(ByVal value As String)
            mraiMes13Sal = value
        End Set
    End Property
    ''' <summary>
    ''' Int32 written into the INSERT without quotes. A NULL column loads as 0.
    ''' </summary>
    Public Property MATRIC() As Int32
        Get
            MATRIC = mraiMatric
        End Get
        Set(ByVal value As Int32)
            mraiMatric = value
        End Set
    End Property
    Public Property RacaCor() As String
        Get
            RacaCor = mraiRacaCor
        End Get
        Set(ByVal value As String)
            mraiRacaCor = value
        End Set
    End Property

    'Nova versão bloco 1
    'RAIS 2020
    Public Property DeficFisico() As String
        Get
            DeficFisico = mraiDeficFisico
        End Get
        Set(ByVal value As String)
            mraiDeficFisico = value
        End Set
    End Property
    Public Property IndAlvara() As String
        Get
            IndAlvara = mraiIndAlvara
        End Get
        Set(ByVal value As String)
            mraiIndAlvara = value
        End Set
    End Property
    Public Property Sexo() As String
        Get
            Sexo = mraiSexo
        End Get
        Set(ByVal value As String)
            mraiSexo = value
        End Set
    End Property
    ''' <summary>
    ''' The only amount that sMoveDados loads by concatenating with 0 rather than through
    ''' CR_fFormataValor.
    ''' </summary>
    Public Property AvPrevioInd() As Double
        Get
            AvPrevioInd = mraiAvPrevioInd
        End Get
        Set(ByVal value As Double)
            mraiAvPrevioInd = value
        End Set
    End Property
    ''' <summary>
    ''' Included in the BuscaChave key but not in the MontaSet filter. After MontaSet or LeProximo
    ''' it holds the loaded row's value, so a following BuscaChave finds that same row and Salva
    ''' does not insert it again.
    ''' </summary>
    Public Property CodVinc() As Short
        Get
            CodVinc = mraiCodVinc
        End Get
        Set(ByVal value As Short)
            mraiCodVinc = value
        End Set
    End Property
    Public Property InscrPrinc() As String
        Get
            InscrPrinc = mraiInscrPrinc
        End Get
        Set(ByVal value As String)
            mraiInscrPrinc = value
        End Set
    End Property
    Public Property InscrVinc() As String
        Get
            InscrVinc = mraiInscrVinc
        End Get
        Set(ByVal value As String)
            mraiInscrVinc = value
        End Set
    End Property
    ''' <summary>
    ''' Short written as a bare number, like IdVinc5SM and IdVincAc5SM, and loaded through
    ''' concatenation with 0.
    ''' </summary>
    Public Property CodGRPS() As Short
        Get
            CodGRPS = mraiCodGRPS
        End Get
        Set(ByVal value As Short)
            mraiCodGRPS = value
        End Set
    End Property
    Public Property IdVinc5SM() As Short
        Get
            IdVinc5SM = mraiIdVinc5SM
        End Get
        Set(ByVal value As Short)
            mraiIdVinc5SM = value
        End Set
    End Property
    Public Property IdVincAc5SM() As Short
        Get
            IdVincAc5SM = mraiIdVincAc5SM
        End Get
        Set(ByVal value As Short)
            mraiIdVincAc5SM = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Setting the connection also sets mvarTotalSet. The class never closes this connection, so
    ''' whoever assigns it keeps ownership.
    ''' </summary>
    Public Property BD() As ADODB.Connection
        Get
            ' Returns the same connection object that was assigned. The class neither creates nor
            ' closes it.
            BD = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            ' Assigning Nothing is accepted here. MontaSet then stops with Retorno 2, and the
            ' other methods fail inside Execute.
            mvarCn = Value
            mvarTotalSet = True
        End Set
    End Property

    ''' <summary>
    ''' Result of the last MontaSet, Salva, Exclui or LeProximo: 0 means done, 1 means no row or end
    ''' of the recordset, and 2 means a missing setting or an error. BuscaChave reports through its
    ''' return value instead.
    ''' </summary>
    Public ReadOnly Property Retorno() As Short
        Get
            ' Read this after each call. MontaSet leaves the fields untouched when it sets 1, so
            ' the properties are only meaningful when Retorno is 0.
            Retorno = mvarRetorno
        End Get
    End Property

    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            mvarTotalSet = Value
        End Set
    End Property

    ''' <summary>
    ''' TipoBanco starts at -1, which MontaSet and BuscaChave treat as not set, so they refuse to
    ''' run.
    ''' </summary>
    Public WriteOnly Property TipoBanco() As Int16
        Set(ByVal Value As Int16)
            ' Any value other than -1 passes the checks in MontaSet and BuscaChave.
            mvarTipoBanco = Value
        End Set
    End Property

    Public WriteOnly Property OrdemSet() As Int16
        Set(ByVal Value As Int16)
            mvarOrdemSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Opens a recordset of all RAIS rows for the current company, branch and person, and loads the
    ''' first row into the fields. raiCodVinc is not part of the filter, so several rows may match,
    ''' and LeProximo walks the rest. BD and TipoBanco must be set first. Retorno is 0 when a row is
    ''' loaded, 1 when none matched, and 2 on a missing setting or an error.
    ''' </summary>
    Public Sub MontaSet()
        ' Errors raised from here on go to TrataErro. That covers Execute failures such as a
        ' closed connection or bad SQL.
        On Error GoTo TrataErro
        Dim sSql As String = ""

        ' Without a connection no query can run, so the method stops here with Retorno 2 before
        ' touching the recordset.
        If mvarCn Is Nothing Then
            VBLibrary.VB6Methods.MsgBox6("oRais:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        ' -1 is the initial value of mvarTipoBanco, so this only checks that TipoBanco was
        ' assigned at least once.
        If mvarTipoBanco = -1 Then
            VBLibrary.VB6Methods.MsgBox6("oRais:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        'carrega
        If Not mvarDset Is Nothing Then
            ' Closing only when the state is open avoids an error from closing a recordset that is
            ' already closed. The old cursor is released before a new query replaces it, and
            ' LeProximo then starts over on the new set.
            If mvarDset.State = ADODB.ObjectStateEnum.adStateOpen Then mvarDset.Close()
        End If
        mvarDset = Nothing
        mvarDset = New ADODB.Recordset

        'cria a instrução SQL e pega do banco
        sSql = "SELECT * FROM RAIS"
        ' With CodEmpresa "01", NroFilial 2 and CodPessoa 150, the finished statement reads SELECT
        ' * FROM RAIS WHERE raiCodEmpresa ='01' AND raiNroFilial = 2 AND raiCodPessoa = 150, give
        ' or take the extra spaces.
        sSql = sSql & " WHERE "
        ' Text keys go through fAspas, so a quote in the company code cannot end the SQL literal
        ' early. The numeric keys are written without quotes.
        sSql = sSql & " raiCodEmpresa ='" & fAspas(mraiCodEmpresa) & "'"
        sSql = sSql & " AND raiNroFilial = " & mraiNroFilial
        sSql = sSql & " AND raiCodPessoa = " & mraiCodPessoa

        ' Connection.Execute returns a forward-only, read-only recordset, which is why LeProximo
        ' only moves forward.
        mvarDset = mvarCn.Execute(sSql, , 0)

        ' An empty result leaves every field as it was before the call. Callers must check Retorno
        ' before trusting the properties.
        If mvarDset.EOF Then
            ' EOF is true at once when the query matched nothing, so 1 means no row rather than an
            ' error.
            mvarRetorno = 1
            Exit Sub
        End If

        ' sMoveDados sets Retorno itself: 0 after a full copy, or 2 if a column fails to load.
        Call sMoveDados()
        Exit Sub
TrataErro:
        ' Reached for any error in the query part of MontaSet. Errors inside sMoveDados are
        ' handled there and do not arrive here.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub
    End Sub

    ''' <summary>
    ''' Checks whether a row exists for company, branch, person and raiCodVinc, and records the
    ''' answer for Salva. Because raiCodVinc is part of this key, one person may have several rows
    ''' in one branch, one for each CodVinc. The function returns False both when the key is absent
    ''' and when the check could not run. mvarBuscaChave is set True only when the check ran.
    ''' </summary>
    Public Function BuscaChave() As Boolean
        On Error GoTo TrataErro

        ' The same key filter as MontaSet, plus raiCodVinc, is built below.
        Dim sSql As String = ""

        ' This path leaves Retorno and mvarBuscaChave as they were and returns False.
        If mvarTipoBanco = -1 Then
            VBLibrary.VB6Methods.MsgBox6("oRais:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: BuscaChave")
            Exit Function
        End If

        sSql = "SELECT * FROM RAIS"
        sSql = sSql & " WHERE "
        sSql = sSql & " raiCodEmpresa ='" & fAspas(mraiCodEmpresa) & "'"
        sSql = sSql & " AND raiNroFilial = " & mraiNroFilial
        sSql = sSql & " AND raiCodPessoa = " & mraiCodPessoa
        ' For example, company "01", branch 2, person 150 and CodVinc 10 end with AND raiCodVinc =
        ' 10. With CodVinc never set, the test is against 0.
        sSql = sSql & " AND raiCodVinc = " & mraiCodVinc

        ' Only EOF is tested. The recordset returned here is not kept in mvarDset, so a walk
        ' started by MontaSet is not disturbed.
        Dim rsChave As ADODB.Recordset
        ' No Nothing check comes before this call. Without a connection the call raises, and the
        ' handler returns False with mvarBuscaChave cleared.
        rsChave = mvarCn.Execute(sSql, , 0)
        If rsChave.EOF Then
            mvarChaveExiste = False
            BuscaChave = False
        Else
            mvarChaveExiste = True
            BuscaChave = True
        End If
        ' The local recordset is closed as soon as its EOF has been read, so nothing stays open
        ' after the check.
        rsChave.Close()

        ' Set only after the query and the Close have both succeeded. An error before this line
        ' jumps to TrataErro, which clears the flag instead.
        mvarBuscaChave = True
Sair:
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaChave")
        ' With the flag cleared, the next Salva stops with its own message instead of inserting on
        ' an unknown key state.
        mvarBuscaChave = False
        ' The function result is False on every failure path. A False result alone cannot tell a
        ' missing key from a failed check, so callers that need to know must look at
        ' mvarBuscaChave through Salva's behaviour.
        BuscaChave = False
        ' Resume clears the pending error and leaves through Sair.
        Resume Sair
    End Function

    ''' <summary>
    ''' Inserts the current fields as a new RAIS row. BuscaChave must be called first, and when it
    ''' found the key the method returns without writing. After a successful insert the fields are
    ''' reset to their defaults and Retorno is 0. On failure Retorno is 2 and the fields keep the
    ''' rejected record.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Int16)
        ' An error anywhere in building or running the INSERT jumps to TrataErro, which skips the
        ' field reset.
        On Error GoTo TrataErro
        Dim sSql As String = ""

        ' Without a prior BuscaChave there is no duplicate check, so the insert is refused with
        ' Retorno 2.
        If mvarBuscaChave = False Then
            VBLibrary.VB6Methods.MsgBox6("oRais:Método BuscaChave não executado!", MsgBoxStyle.Critical, "Método: Salva")
            mvarRetorno = 2
            Exit Sub
        End If

        ' Retorno is not changed on this path, so it still holds the result of the previous call.
        If mvarChaveExiste Then
            'o IF acima serve para não deixar gravar este registro 
            'caso ele já exista
            Exit Sub
        End If

        ' The column list and the VALUES list below are built in the same order and must stay
        ' aligned one to one. A new column needs its value at the same position, or values land in
        ' the wrong columns or the counts disagree.
        sSql = "INSERT INTO RAIS("
        sSql = sSql & "raiCodEmpresa,"
        sSql = sSql & "raiNroFilial,"
        sSql = sSql & "raiCodPessoa,"
        sSql = sSql & "raiCodEmpresaAnt,"
        sSql = sSql & "raiNroFilialAnt,"
        sSql = sSql & "raiNegativa,"
        sSql = sSql & "raiTpMov,"
        sSql = sSql & "raiPisPasep,"
        sSql = sSql & "raiNome,"
        sSql = sSql & "raiDtNasc,"
        sSql = sSql & "raiNacion,"
        sSql = sSql & "raiAnoCheg,"
        sSql = sSql & "raiGrauInstr,"
        sSql = sSql & "raiCPF,"
        sSql = sSql & "raiNumCart,"
        sSql = sSql & "raiSerieCart,"
        sSql = sSql & "raiDtAdm,"
        sSql = sSql & "raiTpAdm,"
        sSql = sSql & "raiSalContr,"
        sSql = sSql & "raiTipoSal,"
        sSql = sSql & "raiHoras,"
        sSql = sSql & "raiCBO,"
        sSql = sSql & "raiVincEmpr,"
        sSql = sSql & "raiOpcao,"
        sSql = sSql & "raiMesOpcao,"
        sSql = sSql & "raiAnoOpcao,"
        sSql = sSql & "raiCausaDeslig,"
        sSql = sSql & "raiDtDeslig,"

        ' Monthly remuneration columns January to December, then the 13th-salary advance with its
        ' month, the 13th salary with its month, and the registration number.
        sSql = sSql & "raiRemJan,"
        sSql = sSql & "raiRemFev,"
        sSql = sSql & "raiRemMar,"
        sSql = sSql & "raiRemAbr,"
        sSql = sSql & "raiRemMai,"
        sSql = sSql & "raiRemJun,"
        sSql = sSql & "raiRemJul,"
        sSql = sSql & "raiRemAgo,"
        sSql = sSql & "raiRemSet,"
        sSql = sSql & "raiRemOut,"
        sSql = sSql & "raiRemNov,"
        sSql = sSql & "raiRemDez,"
        sSql = sSql & "raiRemAd13,"
        sSql = sSql & "raiMesAd13,"
        sSql = sSql & "raiRem13Sal,"
        sSql = sSql & "raiMes13Sal,"
        sSql = sSql & "raiMatric,"

        ' Columns that sMoveDados loads through concatenation instead of IsDBNull checks, with
        ' raiCodVinc among them.
        sSql = sSql & "raiRacaCor,"
        sSql = sSql & "raiDeficFisico,"
        sSql = sSql & "raiIndAlvara,"
        sSql = sSql & "raiSexo,"
        sSql = sSql & "raiAvPrevioInd,"
        sSql = sSql & "raiCodVinc,"
        sSql = sSql & "raiInscrPrinc,"
        sSql = sSql & "raiInscrVinc,"
        sSql = sSql & "raiCodGRPS,"
        sSql = sSql & "raiIdVinc5SM,"
        sSql = sSql & "raiIdVincAc5SM,"

        ' Absence slots, then the day count, then the Res amounts, each amount followed by its M
        ' companion where there is one.
        sSql = sSql & "raiMotAf1,"
        sSql = sSql & "raiDtIniAf1,"
        sSql = sSql & "raiDtFimAf1,"
        sSql = sSql & "raiMotAf2,"
        sSql = sSql & "raiDtIniAf2,"
        sSql = sSql & "raiDtFimAf2,"
        sSql = sSql & "raiMotAf3,"
        sSql = sSql & "raiDtIniAf3,"
        sSql = sSql & "raiDtFimAf3,"
        sSql = sSql & "raiQtdeDiasAf,"
        sSql = sSql & "raiResFerias,"
        sSql = sSql & "raiResHorExtras,"
        sSql = sSql & "raiResHorExtrasM,"
        sSql = sSql & "raiResAcrSalar,"
        sSql = sSql & "raiResAcrSalarM,"
        sSql = sSql & "raiResOutrAcrSalar,"
        sSql = sSql & "raiResOutrAcrSalarM,"
        sSql = sSql & "raiResMultaFGTS,"

        ' Contribution pairs, each a registration number followed by an amount, then the work
        ' municipality code.
        sSql = sSql & "raiCNPJContrAssociativa1,"
        sSql = sSql & "raiValorContrAssociativa1,"
        sSql = sSql & "raiCNPJContrAssociativa2,"
        sSql = sSql & "raiValorContrAssociativa2,"
        sSql = sSql & "raiCNPJContrSindical,"
        sSql = sSql & "raiValorContrSindical,"
        sSql = sSql & "raiCNPJContrAssistencial,"
        sSql = sSql & "raiValorContrAssistencial,"
        sSql = sSql & "raiCNPJContrConfederativa,"
        sSql = sSql & "raiValorContrConfederativa,"
        sSql = sSql & "raiCodMunicipioTrabalho,"

        ' Monthly hours January to December. The same statement line then closes the column list
        ' with the indicator columns and ")".
        sSql = sSql & "raiHorasTrabJan,"
        sSql = sSql & "raiHorasTrabFev,"
        sSql = sSql & "raiHorasTrabMar,"
        sSql = sSql & "raiHorasTrabAbr,"
        sSql = sSql & "raiHorasTrabMai,"
        sSql = sSql & "raiHorasTrabJun,"
        sSql = sSql & "raiHorasTrabJul,"
        sSql = sSql & "raiHorasTrabAgo,"
        sSql = sSql & "raiHorasTrabSet,"
        sSql = sSql & "raiHorasTrabOut,"
        sSql = sSql & "raiHorasTrabNov,"
        sSql = sSql & "raiHorasTrabDez, raiIndSindicalizado,raiVincAprGrav,raiIdTrabParcial,raiIdTeletrabalho,raiIdTrabInterm)"
        ' From here the values follow in the same order as the columns above.
        sSql = sSql & " VALUES ("
        ' Text values are wrapped in single quotes after fAspas. A company code of 01 becomes
        ' '01',.
        sSql = sSql & "'" & fAspas(mraiCodEmpresa) & "',"
        ' Integer fields are concatenated as their digits with no quotes: a branch of 3 adds 3,.
        sSql = sSql & mraiNroFilial & ","
        sSql = sSql & mraiCodPessoa & ","
        sSql = sSql & "'" & fAspas(mraiCodEmpresaAnt) & "',"
        sSql = sSql & mraiNroFilialAnt & ","
        sSql = sSql & mraiNegativa & ","
        sSql = sSql & "'" & fAspas(mraiTpMov) & "',"
        ' PisPasep, Nome and CPF pass through CR_fCheckTexto instead of fAspas. Whatever quoting
        ' these three values get comes from that routine.
        sSql = sSql & "'" & CR77Lib.oLib.CR_fCheckTexto(mraiPisPasep) & "',"
        sSql = sSql & "'" & CR77Lib.oLib.CR_fCheckTexto(mraiNome) & "',"
        sSql = sSql & "'" & fAspas(mraiDtNasc) & "',"
        sSql = sSql & "'" & fAspas(mraiNacion) & "',"
        sSql = sSql & "'" & fAspas(mraiAnoCheg) & "',"
        sSql = sSql & "'" & fAspas(mraiGrauInstr) & "',"
        sSql = sSql & "'" & CR77Lib.oLib.CR_fCheckTexto(mraiCPF) & "',"
        sSql = sSql & "'" & fAspas(mraiNumCart) & "',"
        sSql = sSql & "'" & fAspas(mraiSerieCart) & "',"
        sSql = sSql & "'" & fAspas(mraiDtAdm) & "',"
        sSql = sSql & "'" & fAspas(mraiTpAdm) & "',"
        ' Money values are written through CR_DesformatVlr and read back in sMoveDados through
        ' CR_fFormataValor. Keep the two calls paired when adding a money column.
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiSalContr) & ","
        sSql = sSql & "'" & fAspas(mraiTipoSal) & "',"
        sSql = sSql & "'" & fAspas(mraiHoras) & "',"
        sSql = sSql & "'" & fAspas(mraiCBO) & "',"
        sSql = sSql & "'" & fAspas(mraiVincEmpr) & "',"
        sSql = sSql & "'" & fAspas(mraiOpcao) & "',"
        sSql = sSql & "'" & fAspas(mraiMesOpcao) & "',"
        sSql = sSql & "'" & fAspas(mraiAnoOpcao) & "',"
        sSql = sSql & "'" & fAspas(mraiCausaDeslig) & "',"
        sSql = sSql & "'" & fAspas(mraiDtDeslig) & "',"

        ' Each monthly amount goes through CR_DesformatVlr. The result is placed without quotes,
        ' so it must come out as numeric SQL text.
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemJan) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemFev) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemMar) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemAbr) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemMai) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemJun) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemJul) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemAgo) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemSet) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemOut) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemNov) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemDez) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRemAd13) & ","
        sSql = sSql & "'" & fAspas(mraiMesAd13) & "',"
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiRem13Sal) & ","
        sSql = sSql & "'" & fAspas(mraiMes13Sal) & "',"
        ' Int32 registration number placed bare, so 0 is written when it was never set.
        sSql = sSql & mraiMatric & ","
        sSql = sSql & "'" & fAspas(mraiRacaCor) & "',"

        sSql = sSql & "'" & fAspas(mraiDeficFisico) & "',"
        sSql = sSql & "'" & fAspas(mraiIndAlvara) & "',"
        sSql = sSql & "'" & fAspas(mraiSexo) & "',"
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiAvPrevioInd) & ","
        ' raiCodVinc is written as a bare number. Together with company, branch and person it
        ' forms the key that BuscaChave tests.
        sSql = sSql & mraiCodVinc & ","
        sSql = sSql & "'" & fAspas(mraiInscrPrinc) & "',"
        sSql = sSql & "'" & fAspas(mraiInscrVinc) & "',"
        ' The three Short fields go in as bare numbers in the same order as raiCodGRPS,
        ' raiIdVinc5SM and raiIdVincAc5SM in the column list.
        sSql = sSql & mraiCodGRPS & ","
        sSql = sSql & mraiIdVinc5SM & ","
        sSql = sSql & mraiIdVincAc5SM & ","

        ' Absence reasons and dates go in as quoted text, including empty strings written as ''.
        sSql = sSql & "'" & fAspas(mraiMotAf1) & "',"
        sSql = sSql & "'" & fAspas(mraiDtIniAf1) & "',"
        sSql = sSql & "'" & fAspas(mraiDtFimAf1) & "',"
        sSql = sSql & "'" & fAspas(mraiMotAf2) & "',"
        sSql = sSql & "'" & fAspas(mraiDtIniAf2) & "',"
        sSql = sSql & "'" & fAspas(mraiDtFimAf2) & "',"
        sSql = sSql & "'" & fAspas(mraiMotAf3) & "',"
        sSql = sSql & "'" & fAspas(mraiDtIniAf3) & "',"
        sSql = sSql & "'" & fAspas(mraiDtFimAf3) & "',"
        sSql = sSql & mraiQtdeDiasAf & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiResFerias) & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiResHorExtras) & ","
        ' The M companions are bare Int16 values placed between the amounts, matching the
        ' alternating column order.
        sSql = sSql & mraiResHorExtrasM & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiResAcrSalar) & ","
        sSql = sSql & mraiResAcrSalarM & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiResOutrAcrSalar) & ","
        sSql = sSql & mraiResOutrAcrSalarM & ","
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiResMultaFGTS) & ","

        ' Each registration number is quoted and each amount goes through CR_DesformatVlr, pair by
        ' pair.
        sSql = sSql & "'" & fAspas(mraiCNPJContrAssociativa1) & "',"
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiValorContrAssociativa1) & ","
        sSql = sSql & "'" & fAspas(mraiCNPJContrAssociativa2) & "',"
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiValorContrAssociativa2) & ","
        sSql = sSql & "'" & fAspas(mraiCNPJContrSindical) & "',"
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiValorContrSindical) & ","
        sSql = sSql & "'" & fAspas(mraiCNPJContrAssistencial) & "',"
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiValorContrAssistencial) & ","
        sSql = sSql & "'" & fAspas(mraiCNPJContrConfederativa) & "',"
        sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(mraiValorContrConfederativa) & ","
        sSql = sSql & "'" & fAspas(mraiCodMunicipioTrabalho) & "',"

        ' Int drops the fraction by rounding down: 7.9 hours is written as 7 and -0.5 as -1. The
        ' monthly hours never reach the table with a fractional part, even though they are Double
        ' here.
        sSql = sSql & Int(mraiHorasTrabJan) & ","
        sSql = sSql & Int(mraiHorasTrabFev) & ","
        sSql = sSql & Int(mraiHorasTrabMar) & ","
        sSql = sSql & Int(mraiHorasTrabAbr) & ","
        sSql = sSql & Int(mraiHorasTrabMai) & ","
        sSql = sSql & Int(mraiHorasTrabJun) & ","
        sSql = sSql & Int(mraiHorasTrabJul) & ","
        sSql = sSql & Int(mraiHorasTrabAgo) & ","
        sSql = sSql & Int(mraiHorasTrabSet) & ","
        sSql = sSql & Int(mraiHorasTrabOut) & ","
        sSql = sSql & Int(mraiHorasTrabNov) & ","
        sSql = sSql & Int(mraiHorasTrabDez) & ","
        ' The five indicator strings close the VALUES list. The last one also supplies the closing
        ' parenthesis.
        sSql = sSql & "'" & fAspas(mraiIndSindicalizado) & "',"
        sSql = sSql & "'" & fAspas(mraiVincAprGrav) & "',"
        sSql = sSql & "'" & fAspas(mraiIdTrabParcial) & "',"
        sSql = sSql & "'" & fAspas(mraiIdTeletrabalho) & "',"
        sSql = sSql & "'" & fAspas(mraiIdTrabInterm) & "')"

        ' A failure here jumps to TrataErro before the reset below, so the caller can still read
        ' or resend the rejected values.
        mvarCn.Execute(sSql)

        'apaga os dados da limpário
        mraiCodEmpresa = ""
        ' The reset does not touch mvarBuscaChave or mvarChaveExiste. The next record needs its
        ' own BuscaChave call, or Salva acts on the previous record's answer.
        mraiNroFilial = 0
        mraiCodPessoa = 0
        mraiCodEmpresaAnt = ""
        mraiNroFilialAnt = 0
        mraiNegativa = 0
        mraiTpMov = ""
        mraiPisPasep = ""
        mraiNome = ""
        mraiDtNasc = ""
        mraiNacion = ""
        mraiAnoCheg = ""
        mraiGrauInstr = ""
        mraiCPF = ""
        mraiNumCart = ""
        mraiSerieCart = ""
        mraiDtAdm = ""
        mraiTpAdm = ""
        mraiSalContr = 0
        mraiTipoSal = ""
        mraiHoras = ""
        mraiCBO = ""
        mraiVincEmpr = ""
        mraiOpcao = ""
        mraiMesOpcao = ""
        mraiAnoOpcao = ""
        mraiCausaDeslig = ""
        mraiDtDeslig = ""

        ' Amounts go back to 0 and texts to "", the same values the field declarations start with.
        mraiRemJan = 0
        mraiRemFev = 0
        mraiRemMar = 0
        mraiRemAbr = 0
        mraiRemMai = 0
        mraiRemJun = 0
        mraiRemJul = 0
        mraiRemAgo = 0
        mraiRemSet = 0
        mraiRemOut = 0
        mraiRemNov = 0
        mraiRemDez = 0
        mraiRemAd13 = 0
        mraiMesAd13 = ""
        mraiRem13Sal = 0
        mraiMes13Sal = ""
        mraiMatric = 0
        mraiRacaCor = ""

        mraiDeficFisico = ""
        mraiIndAlvara = ""
        mraiSexo = ""
        mraiAvPrevioInd = 0
        ' CodVinc also returns to 0. A BuscaChave made before it is set again tests the key with
        ' raiCodVinc = 0.
        mraiCodVinc = 0
        mraiInscrPrinc = ""
        mraiInscrVinc = ""
        mraiCodGRPS = 0
        mraiIdVinc5SM = 0
        mraiIdVincAc5SM = 0

        mraiMotAf1 = ""
        mraiDtIniAf1 = ""
        mraiDtFimAf1 = ""
        mraiMotAf2 = ""
        mraiDtIniAf2 = ""
        mraiDtFimAf2 = ""
        mraiMotAf3 = ""
        mraiDtIniAf3 = ""
        mraiDtFimAf3 = ""
        mraiQtdeDiasAf = 0
        mraiResFerias = 0
        mraiResHorExtras = 0
        mraiResHorExtrasM = 0
        mraiResAcrSalar = 0
        mraiResAcrSalarM = 0
        mraiResOutrAcrSalar = 0
        mraiResOutrAcrSalarM = 0
        mraiResMultaFGTS = 0


        ' Contribution fields and the municipality code are cleared too, even though sMoveDados
        ' never loads them.
        mraiCNPJContrAssociativa1 = ""
        mraiValorContrAssociativa1 = 0
        mraiCNPJContrAssociativa2 = ""
        mraiValorContrAssociativa2 = 0
        mraiCNPJContrSindical = ""
        mraiValorContrSindical = 0
        mraiCNPJContrAssistencial = ""
        mraiValorContrAssistencial = 0
        mraiCNPJContrConfederativa = ""
        mraiValorContrConfederativa = 0
        mraiCodMunicipioTrabalho = ""

        mraiHorasTrabJan = 0
        mraiHorasTrabFev = 0
        mraiHorasTrabMar = 0
        mraiHorasTrabAbr = 0
        mraiHorasTrabMai = 0
        mraiHorasTrabJun = 0
        mraiHorasTrabJul = 0
        mraiHorasTrabAgo = 0
        mraiHorasTrabSet = 0
        mraiHorasTrabOut = 0
        mraiHorasTrabNov = 0
        mraiHorasTrabDez = 0
        ' These are the last fields cleared. Once this line runs, every column written above has
        ' been reset.
        mraiIndSindicalizado = ""
        mraiVincAprGrav = ""
        mraiIdTrabParcial = ""
        mraiIdTeletrabalho = ""
        mraiIdTrabInterm = ""

        ' Retorno becomes 0 only after both the insert and the reset have finished.
        mvarRetorno = 0

Sair:
        Exit Sub
TrataErro:
        Dim iPos As Int16
        ' Cuts the statement down to the text after VALUES, so the message shows the values being
        ' inserted. If the error came before VALUES was appended, InStr gives 0 and Mid starts at
        ' the sixth character of the partial statement.
        iPos = InStr(1, sSql, "VALUES", CompareMethod.Binary)
        ' If VALUES starts at position 1200, Mid begins at 1206, the character right after the
        ' word, so the message shows " ('01',3,..." onward.
        sSql = Mid(sSql, iPos + 6)
        ' The error text passed on is the description followed by the values part of the
        ' statement.
        iPos = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description & "  Sql: " & sSql, 0, "Método: SalvaRais")
        mvarRetorno = 2
        ' Resume clears the error and exits through Sair, leaving Retorno 2 and the rejected
        ' values in the fields.
        Resume Sair
    End Sub
    ''' <summary>
    ''' Copies the current recordset row into the fields. Only the columns up to raiQtdeDiasAf are
    ''' read here. The monthly hours, the contributions, the Res values and the later indicator
    ''' fields keep whatever they held before the call. Retorno is 1 when there is no recordset or
    ''' it is at EOF, and 0 after a full copy.
    ''' </summary>
    Private Sub sMoveDados()

        ' An error while reading any column goes to TrataErro. Errors are not passed back to
        ' MontaSet or LeProximo.
        On Error GoTo TrataErro

        ' Reached when LeProximo or MontaSet has no recordset to read. The fields stay as they
        ' were.
        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF = True Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' A DBNull column maps to "" for text and 0 for numbers, so the properties never hand
        ' DBNull to callers.
        If (IsDBNull(mvarDset.Fields("raiCodEmpresa").Value)) Then
            mraiCodEmpresa = ""
        Else
            mraiCodEmpresa = mvarDset.Fields("raiCodEmpresa").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiNroFilial").Value)) Then
            mraiNroFilial = 0
        Else
            ' The field value is converted to Int16 on assignment. A stored number outside the
            ' Int16 range raises an overflow, which ends the copy with Retorno 2.
            mraiNroFilial = mvarDset.Fields("raiNroFilial").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiCodPessoa").Value)) Then
            mraiCodPessoa = 0
        Else
            ' Converted to Int32 on assignment, so a value that does not fit also ends the copy
            ' with Retorno 2.
            mraiCodPessoa = mvarDset.Fields("raiCodPessoa").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiCodEmpresaAnt").Value)) Then
            mraiCodEmpresaAnt = ""
        Else
            mraiCodEmpresaAnt = mvarDset.Fields("raiCodEmpresaAnt").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiNroFilialAnt").Value)) Then
            mraiNroFilialAnt = 0
        Else
            mraiNroFilialAnt = mvarDset.Fields("raiNroFilialAnt").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiNegativa").Value)) Then
            mraiNegativa = 0
        Else
            mraiNegativa = mvarDset.Fields("raiNegativa").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiTpMov").Value)) Then
            mraiTpMov = ""
        Else
            mraiTpMov = mvarDset.Fields("raiTpMov").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiPisPasep").Value)) Then
            mraiPisPasep = ""
        Else
            mraiPisPasep = mvarDset.Fields("raiPisPasep").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiNome").Value)) Then
            mraiNome = ""
        Else
            mraiNome = mvarDset.Fields("raiNome").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiDtNasc").Value)) Then
            mraiDtNasc = ""
        Else
            mraiDtNasc = mvarDset.Fields("raiDtNasc").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiNacion").Value)) Then
            mraiNacion = ""
        Else
            mraiNacion = mvarDset.Fields("raiNacion").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiAnoCheg").Value)) Then
            mraiAnoCheg = ""
        Else
            mraiAnoCheg = mvarDset.Fields("raiAnoCheg").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiGrauInstr").Value)) Then
            mraiGrauInstr = ""
        Else
            mraiGrauInstr = mvarDset.Fields("raiGrauInstr").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiCPF").Value)) Then
            mraiCPF = ""
        Else
            mraiCPF = mvarDset.Fields("raiCPF").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiNumCart").Value)) Then
            mraiNumCart = ""
        Else
            mraiNumCart = mvarDset.Fields("raiNumCart").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiSerieCart").Value)) Then
            mraiSerieCart = ""
        Else
            mraiSerieCart = mvarDset.Fields("raiSerieCart").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiDtAdm").Value)) Then
            mraiDtAdm = ""
        Else
            mraiDtAdm = mvarDset.Fields("raiDtAdm").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiTpAdm").Value)) Then
            mraiTpAdm = ""
        Else
            mraiTpAdm = mvarDset.Fields("raiTpAdm").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiSalContr").Value)) Then
            mraiSalContr = 0
        Else
            ' Amounts pass through CR_fFormataValor, the read-side partner of the CR_DesformatVlr
            ' call in Salva.
            mraiSalContr = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiSalContr").Value)
        End If
        If (IsDBNull(mvarDset.Fields("raiTipoSal").Value)) Then
            mraiTipoSal = ""
        Else
            mraiTipoSal = mvarDset.Fields("raiTipoSal").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiHoras").Value)) Then
            mraiHoras = ""
        Else
            mraiHoras = mvarDset.Fields("raiHoras").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiCBO").Value)) Then
            mraiCBO = ""
        Else
            mraiCBO = mvarDset.Fields("raiCBO").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiVincEmpr").Value)) Then
            mraiVincEmpr = ""
        Else
            mraiVincEmpr = mvarDset.Fields("raiVincEmpr").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiOpcao").Value)) Then
            mraiOpcao = ""
        Else
            mraiOpcao = mvarDset.Fields("raiOpcao").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiMesOpcao").Value)) Then
            mraiMesOpcao = ""
        Else
            mraiMesOpcao = mvarDset.Fields("raiMesOpcao").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiAnoOpcao").Value)) Then
            mraiAnoOpcao = ""
        Else
            mraiAnoOpcao = mvarDset.Fields("raiAnoOpcao").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiCausaDeslig").Value)) Then
            mraiCausaDeslig = ""
        Else
            mraiCausaDeslig = mvarDset.Fields("raiCausaDeslig").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiDtDeslig").Value)) Then
            mraiDtDeslig = ""
        Else
            mraiDtDeslig = mvarDset.Fields("raiDtDeslig").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiRemJan").Value)) Then
            mraiRemJan = 0
        Else
            ' Every monthly amount below is loaded the same way, with 0 for NULL and
            ' CR_fFormataValor otherwise.
            mraiRemJan = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemJan").Value)
        End If
        If (IsDBNull(mvarDset.Fields("raiRemFev").Value)) Then
            mraiRemFev = 0
        Else
            mraiRemFev = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemFev").Value)
        End If

        If (IsDBNull(mvarDset.Fields("raiRemMar").Value)) Then
            mraiRemMar = 0
        Else
            mraiRemMar = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemMar").Value)
        End If

        If (IsDBNull(mvarDset.Fields("raiRemAbr").Value)) Then
            mraiRemAbr = 0
        Else
            mraiRemAbr = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemAbr").Value)
        End If

        If (IsDBNull(mvarDset.Fields("raiRemMai").Value)) Then
            mraiRemMai = 0
        Else
            mraiRemMai = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemMai").Value)
        End If

        If (IsDBNull(mvarDset.Fields("raiRemJun").Value)) Then
            mraiRemJun = 0
        Else
            mraiRemJun = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemJun").Value)
        End If

        If (IsDBNull(mvarDset.Fields("raiRemJul").Value)) Then
            mraiRemJul = 0
        Else
            mraiRemJul = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemJul").Value)
        End If

        If (IsDBNull(mvarDset.Fields("raiRemAgo").Value)) Then
            mraiRemAgo = 0
        Else
            mraiRemAgo = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemAgo").Value)
        End If

        If (IsDBNull(mvarDset.Fields("raiRemSet").Value)) Then
            mraiRemSet = 0
        Else
            mraiRemSet = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemSet").Value)
        End If
        If (IsDBNull(mvarDset.Fields("raiRemOut").Value)) Then
            mraiRemOut = 0
        Else
            mraiRemOut = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemOut").Value)
        End If
        If (IsDBNull(mvarDset.Fields("raiRemNov").Value)) Then
            mraiRemNov = 0
        Else
            mraiRemNov = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemNov").Value)
        End If
        If (IsDBNull(mvarDset.Fields("raiRemDez").Value)) Then
            mraiRemDez = 0
        Else
            mraiRemDez = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemDez").Value)
        End If
        If (IsDBNull(mvarDset.Fields("raiRemAd13").Value)) Then
            mraiRemAd13 = 0
        Else
            mraiRemAd13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRemAd13").Value)
        End If
        If (IsDBNull(mvarDset.Fields("raiMesAd13").Value)) Then
            mraiMesAd13 = ""
        Else
            mraiMesAd13 = mvarDset.Fields("raiMesAd13").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiRem13Sal").Value)) Then
            mraiRem13Sal = 0
        Else
            mraiRem13Sal = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("raiRem13Sal").Value)
        End If
        If (IsDBNull(mvarDset.Fields("raiMes13Sal").Value)) Then
            mraiMes13Sal = ""
        Else
            mraiMes13Sal = mvarDset.Fields("raiMes13Sal").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiMatric").Value)) Then
            mraiMatric = 0
        Else
            ' Converted to Int32. This is the registration number that Salva writes without
            ' quotes.
            mraiMatric = mvarDset.Fields("raiMatric").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiRacacor").Value)) Then
            mraiRacaCor = ""
        Else
            mraiRacaCor = mvarDset.Fields("raiRacacor").Value
        End If


        ' Concatenating with an empty string turns a DBNull into "" and leaves any other value as
        ' its text, so these columns need no IsDBNull check.
        mraiDeficFisico = "" & mvarDset.Fields("raiDeficFisico").Value
        mraiIndAlvara = "" & mvarDset.Fields("raiIndAlvara").Value
        mraiSexo = "" & mvarDset.Fields("raiSexo").Value


        ' Concatenating 0 with the field builds a string that is converted back to the numeric
        ' field type. A DBNull gives "0" and so 0. A value of 7 gives "07", which converts back to
        ' 7. This stands in for the IsDBNull checks used above.
        mraiAvPrevioInd = 0 & mvarDset.Fields("raiAvPrevioInd").Value
        ' Because CodVinc is reloaded here, a BuscaChave right after MontaSet or LeProximo tests
        ' the loaded row's own key and finds it.
        mraiCodVinc = 0 & mvarDset.Fields("raiCodVinc").Value
        ' The inscription texts use the "" concatenation, so NULL becomes "" as with the three
        ' columns above.
        mraiInscrPrinc = "" & mvarDset.Fields("raiInscrPrinc").Value
        mraiInscrVinc = "" & mvarDset.Fields("raiInscrVinc").Value
        mraiCodGRPS = 0 & mvarDset.Fields("raiCodGRPS").Value
        mraiIdVinc5SM = 0 & mvarDset.Fields("raiIdVinc5SM").Value
        mraiIdVincAc5SM = 0 & mvarDset.Fields("raiIdVincAc5SM").Value

        ' From here the absence columns go back to explicit IsDBNull checks.
        If (IsDBNull(mvarDset.Fields("raiMotAf1").Value)) Then
            mraiMotAf1 = ""
        Else
            mraiMotAf1 = mvarDset.Fields("raiMotAf1").Value
        End If
        If (IsDBNull(mvarDset.Fields("raiDtIniAf1").Value)) Then
            mraiDtIniAf1 = ""
        Else
            mraiDtIniAf1 = mvarDset.Fields("raiDtIniAf1").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiDtFimAf1").Value)) Then
            mraiDtFimAf1 = ""
        Else
            mraiDtFimAf1 = mvarDset.Fields("raiDtFimAf1").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiMotAf2").Value)) Then
            mraiMotAf2 = ""
        Else
            mraiMotAf2 = mvarDset.Fields("raiMotAf2").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiDtIniAf2").Value)) Then
            mraiDtIniAf2 = ""
        Else
            mraiDtIniAf2 = mvarDset.Fields("raiDtIniAf2").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiDtFimAf2").Value)) Then
            mraiDtFimAf2 = ""
        Else
            mraiDtFimAf2 = mvarDset.Fields("raiDtFimAf2").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiMotAf3").Value)) Then
            mraiMotAf3 = ""
        Else
            mraiMotAf3 = mvarDset.Fields("raiMotAf3").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiDtIniAf3").Value)) Then
            mraiDtIniAf3 = ""
        Else
            mraiDtIniAf3 = mvarDset.Fields("raiDtIniAf3").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiDtFimAf3").Value)) Then
            mraiDtFimAf3 = ""
        Else
            mraiDtFimAf3 = mvarDset.Fields("raiDtFimAf3").Value
        End If

        If (IsDBNull(mvarDset.Fields("raiQtdeDiasAf").Value)) Then
            mraiQtdeDiasAf = 0
        Else
            ' Int16 conversion. This is the final column copied.
            mraiQtdeDiasAf = mvarDset.Fields("raiQtdeDiasAf").Value
        End If

        ' 0 is set only when every column above has been copied without error.
        mvarRetorno = 0
        Exit Sub

' Retorno is 2 when any column fails. The fields copied before the failing column already hold
' values from the new row, and the rest still hold the previous ones.
TrataErro:
        ' After the handler runs, the procedure ends and returns to MontaSet or LeProximo, which
        ' do not change Retorno afterwards.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal: a'b becomes
    ''' a''b. Every text value in MontaSet, BuscaChave, Salva and Exclui except PisPasep, Nome and
    ''' CPF goes through here.
    ''' </summary>
    Private Function fAspas(ByVal pTexto As String) As String
        ' Used for every quoted text value built by this class apart from the three CR_fCheckTexto
        ' columns. For example, x'y'z becomes x''y''z.
        fAspas = Replace(pTexto, "'", "''")
    End Function

    ''' <summary>
    ''' Deletes RAIS rows through the connection in BD. Retorno is 0 once the statement has run and
    ''' 2 on error.
    ''' </summary>
    Public Sub Exclui(ByVal pModo As Int16)
        Dim sSql As String = ""

        ' Any failure in Execute, including a missing connection, sets Retorno 2 through
        ' TrataErro.
        On Error GoTo TrataErro

        sSql = "DELETE FROM RAIS"
        ' Only pModo = 0 adds a WHERE clause, and that clause filters on the company code alone.
        ' Every branch and every person of that company is deleted. Any other value of pModo sends
        ' DELETE FROM RAIS with no filter and empties the whole table.
        If pModo = 0 Then
            sSql = sSql & " WHERE "
            ' With CodEmpresa "01" the statement is DELETE FROM RAIS WHERE raiCodEmpresa ='01'.
            ' The fields themselves are not cleared afterwards.
            sSql = sSql & " raiCodEmpresa ='" & fAspas(mraiCodEmpresa) & "'"
        End If

        mvarCn.Execute(sSql)
        ' Set as soon as Execute returns, whether or not any rows were deleted.
        mvarRetorno = 0
        Exit Sub
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        ' The class state is otherwise left as it was, with the same fields and the same
        ' recordset.
        mvarRetorno = 2
    End Sub

    '   Read recordset
    Public Sub LeProximo()
        ' Resume Next makes a failing MoveNext or sMoveDados call continue silently, and the EOF
        ' test then decides Retorno. Retorno is 1 with no recordset or at the end. Otherwise it is
        ' the value set by sMoveDados.
        On Error Resume Next

        ' Without a prior MontaSet there is nothing to walk, so the loop ends at once.
        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' MoveNext raises when already at EOF. Resume Next skips that error, and the EOF test
        ' below still ends the walk with Retorno 1.
        mvarDset.MoveNext()

        ' At the end nothing is copied, so the fields still hold the last row read.
        If mvarDset.EOF Then
            ' A typical walk over two matching rows goes like this: MontaSet loads row 1 with
            ' Retorno 0, LeProximo loads row 2 with Retorno 0, and the next LeProximo reaches EOF
            ' with Retorno 1.
            mvarRetorno = 1
            Exit Sub
        End If

        ' sMoveDados sets Retorno to 0, or to 2 if a column fails. Its own handler catches those
        ' errors before the Resume Next in this method sees them.
        Call sMoveDados()

    End Sub

    Private Sub Class_Initialize_VB6()
    End Sub

    Private Sub Class_Terminate_VB6()
        ' Errors while releasing are ignored so that disposal always finishes.
        On Error Resume Next
        ' The reference is cleared without calling Close. The connection held in mvarCn is not
        ' touched.
        mvarDset = Nothing
    End Sub
    Sub New()
        ' Field initializers have already run when this call is made, so mvarTipoBanco is -1 and
        ' both flags are False at this point.
        Call Class_Initialize_VB6()
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' The class has no finalizer. Suppressing finalization only skips the runtime's
        ' finalization queue for this object.
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Disposing only drops the reference to the recordset. The connection in BD stays open for its
    ''' owner.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The same release runs whether disposing is True or False.
        Class_Terminate_VB6()
    End Sub

End Class
