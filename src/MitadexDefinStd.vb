' Declares the shared record types, one interface and three enums that other parts of the program
' fill and pass around; none of them holds logic, so every rule about their contents lives with
' the callers. Most records are Friend and visible only inside the assembly, while
' TD_ConexLoginAtivo, TD_ConexaoAtiva and the enums are Public. Structures are value types:
' assigning one copies every field, but reference fields such as the ADODB.Connection in
' TD_MITADEX still point to the same object after the copy. Several Boolean flags carry MarshalAs
' VariantBool, which changes only how they cross to COM, and LASTINPUTINFO follows a Win32 layout
' for interop.
Imports ADODB
Imports System.Runtime.InteropServices
''' <summary>
''' Six String fields named only by position, C001 to C006; every value is text, so numeric or date
''' content must be converted by whoever reads it, and a new value of this structure starts with all
''' six set to Nothing.
''' </summary>
Friend Structure AtualContaAgencia
    Public C001 As String
    Public C002 As String
    Public C003 As String
    Public C004 As String
    Public C005 As String
    Public C006 As String
End Structure

''' <summary>
''' Any implementing class must supply all four members, two Cifrar and two Decifrar overloads, each
''' pair differing only by the extra chave argument; overload resolution picks the one-argument form
''' when no chave is passed, and the interface itself does not fix which key that form uses.
''' </summary>
Friend Interface ISimple3Des
    Function Cifrar(ByVal plaintext As String) As String
    Function Decifrar(ByVal encryptedtext As String) As String
    Function Cifrar(ByVal texto As String, ByVal chave As String) As String
    Function Decifrar(ByVal texto As String, ByVal chave As String) As String
End Interface

''' <summary>
''' Two 32-bit fields in declaration order, 8 bytes in total, matching the Win32 structure of the
''' same name; Win32 requires cbSize to hold the structure size, for example Marshal.SizeOf of this
''' type, before the structure is passed in.
''' </summary>
Friend Structure LASTINPUTINFO
    Public cbSize As Integer
    Public dwTime As Integer
End Structure

''' <summary>
''' The date is held twice, as the Short parts Ano, Mes and Dia and as the String Data; nothing here
''' keeps them in step, so code that changes one must update the other.
''' </summary>
Friend Structure TD_AjustPA
    Public NrGeral As Integer
    Public Ano As Short
    Public Mes As Short
    Public Dia As Short
    Public Data As String
    Public status As Short
End Structure

Friend Structure TD_CadPesStatus
    Public MATRIC As Integer
    Public Nome As String
    Public Status As Short
End Structure

''' <summary>
''' QHMes, QHSem, QHDia and DiasVT are Single and keep fractions such as 7.5, while DiasVR is a
''' whole-number Short; TD_ParamPessoa embeds this structure by value in its Horario field.
''' </summary>
Friend Structure TD_CargaHoraria
    Public QHMes As Single
    Public QHSem As Single
    Public QHDia As Single
    Public TpJornada As Short
    Public DiasVT As Single
    Public DiasVR As Short
End Structure

''' <summary>
''' DataIni is Object, so it can carry a Date, Nothing or DBNull and has to be tested before it is
''' converted; every other field is a Short, Integer or String.
''' </summary>
Friend Structure TD_ChRubFixa
    Public Ordem As Short
    Public DataIni As Object
    Public Rubrica As Short
    Public Empresa As String
    Public Filial As Short
    Public CodPess As Integer
    Public Cargo As String
    Public Sindic As String
    Public LOTACAO As String
    Public NroVezes As Short
    Public NroDesc As Short
End Structure

Friend Structure TD_CodCargo
    Public CodCargo As String
End Structure

Friend Structure TD_CodLotac
    Public CodLot As String
    Public CodResp As Integer
    Public Filial As Short
    Public CodAgrup As String
End Structure

''' <summary>
''' Public, unlike most records here, so it is visible outside this assembly; FonteDados, UserID and
''' CodEmpresa reuse names found in TD_ConexaoAtiva and TD_MITADEX, but each structure holds its own
''' copy and nothing links them.
''' </summary>
Public Structure TD_ConexLoginAtivo
    Public FonteDados As String
    Public NroEstacao As Short
    Public UserID As String
    Public UsrNivel As Short
    Public CodEmpresa As String
End Structure

''' <summary>
''' Mixes true Boolean flags, Ativo and Trusted, with Short option codes such as DSNDefault, Metodo
''' and TipoBD; these Booleans carry no MarshalAs attribute, unlike the flags in TD_MITADEX.
''' </summary>
Public Structure TD_ConexaoAtiva
    Public Ativo As Boolean
    Public DSNDefault As Short
    Public FonteDados As String
    Public Metodo As Short
    Public OleDBNET As Short
    Public PathBD As String
    Public PersistSecInfo As Short
    Public ProtIntSec As Short
    Public Servidor As String
    Public TipoBD As Short
    Public Trusted As Boolean
    Public UserID As String
    Public UserPWD As String
    Public UseSPAppRole As Short
End Structure

''' <summary>
''' Shares its first seven String fields, in the same order, with TD_DirfRRA and ends in Observacao
''' where TD_DirfRRA has VrPgAdv; the two are distinct types, so moving data between them is done
''' field by field.
''' </summary>
Friend Structure TD_CprRRA
    Public CodRetencao As String
    Public DeclPagador As String
    Public NroProcesso As String
    Public IdTpAdv As String
    Public InscrAdv As String
    Public NomeAdv As String
    Public Natureza As String
    Public Observacao As String
End Structure

Friend Structure TD_DepTrib
    Public NroIR As Short
    Public NroSF As Short
End Structure

''' <summary>
''' All 23 fields are String with the Dir01 prefix and no lengths are fixed here, so any padding or
''' truncation has to be applied by the code that fills or writes them.
''' </summary>
Friend Structure TD_Dirf012010
    Public Dir01Cgc As String
    Public Dir01NomArq As String
    Public Dir01AnoRet As String
    Public Dir01SEI As String
    Public Dir01Decl As String
    Public Dir01TpDecl As String
    Public Dir01IdOrgaoFederal As String
    Public Dir01IdTipoRend As String
    Public Dir01AnoRef As String
    Public Dir01IdDeclDep As String
    Public Dir01IdSocioOst As String
    Public Dir01NomEmp As String
    Public Dir01CpfRespEst As String
    Public Dir01DataEvento As String
    Public Dir01TipoEvento As String
    Public Dir01NroRecibo As String
    Public Dir01CpfResp As String
    Public Dir01NomeResp As String
    Public Dir01DDDResp As String
    Public Dir01TelefoneResp As String
    Public Dir01RamalResp As String
    Public Dir01FaxResp As String
    Public Dir01E_mailResp As String
End Structure

''' <summary>
''' Holds thirteen numbered Rend, Dedc and IRRF triplets, 01 to 13, followed by two Id fields, all
''' String; being separate named fields rather than an array, they cannot be filled in a loop and
''' each is addressed by name.
''' </summary>
Friend Structure TD_Dirf022010
    Public Dir02Cgc As String
    Public Dir02CodRet As String
    Public Dir02EspBenef As String
    Public Dir02CpfCgc As String
    Public Dir02NomeBenef As String
    Public Dir02Rend01 As String
    Public Dir02Dedc01 As String
    Public Dir02IRRF01 As String
    Public Dir02Rend02 As String
    Public Dir02Dedc02 As String
    Public Dir02IRRF02 As String
    Public Dir02Rend03 As String
    Public Dir02Dedc03 As String
    Public Dir02IRRF03 As String
    Public Dir02Rend04 As String
    Public Dir02Dedc04 As String
    Public Dir02IRRF04 As String
    Public Dir02Rend05 As String
    Public Dir02Dedc05 As String
    Public Dir02IRRF05 As String
    Public Dir02Rend06 As String
    Public Dir02Dedc06 As String
    Public Dir02IRRF06 As String
    Public Dir02Rend07 As String
    Public Dir02Dedc07 As String
    Public Dir02IRRF07 As String
    Public Dir02Rend08 As String
    Public Dir02Dedc08 As String
    Public Dir02IRRF08 As String
    Public Dir02Rend09 As String
    Public Dir02Dedc09 As String
    Public Dir02IRRF09 As String
    Public Dir02Rend10 As String
    Public Dir02Dedc10 As String
    Public Dir02IRRF10 As String
    Public Dir02Rend11 As String
    Public Dir02Dedc11 As String
    Public Dir02IRRF11 As String
    Public Dir02Rend12 As String
    Public Dir02Dedc12 As String
    Public Dir02IRRF12 As String
    Public Dir02Rend13 As String
    Public Dir02Dedc13 As String
    Public Dir02IRRF13 As String
    Public Dir02IdSitRend As String
    Public Dir02IdSitDed As String
End Structure

''' <summary>
''' Repeats the thirteen Rend, Dedc and IRRF triplets of TD_Dirf022010 under the Dir03 prefix, plus
''' Dir03TotReg02; the two structures share no type, so values move between them field by field.
''' </summary>
Friend Structure TD_Dirf032010
    Public Dir03Cgc As String
    Public Dir03CodRet As String
    Public Dir03TotReg02 As String
    Public Dir03Rend01 As String
    Public Dir03Dedc01 As String
    Public Dir03IRRF01 As String
    Public Dir03Rend02 As String
    Public Dir03Dedc02 As String
    Public Dir03IRRF02 As String
    Public Dir03Rend03 As String
    Public Dir03Dedc03 As String
    Public Dir03IRRF03 As String
    Public Dir03Rend04 As String
    Public Dir03Dedc04 As String
    Public Dir03IRRF04 As String
    Public Dir03Rend05 As String
    Public Dir03Dedc05 As String
    Public Dir03IRRF05 As String
    Public Dir03Rend06 As String
    Public Dir03Dedc06 As String
    Public Dir03IRRF06 As String
    Public Dir03Rend07 As String
    Public Dir03Dedc07 As String
    Public Dir03IRRF07 As String
    Public Dir03Rend08 As String
    Public Dir03Dedc08 As String
    Public Dir03IRRF08 As String
    Public Dir03Rend09 As String
    Public Dir03Dedc09 As String
    Public Dir03IRRF09 As String
    Public Dir03Rend10 As String
    Public Dir03Dedc10 As String
    Public Dir03IRRF10 As String
    Public Dir03Rend11 As String
    Public Dir03Dedc11 As String
    Public Dir03IRRF11 As String
    Public Dir03Rend12 As String
    Public Dir03Dedc12 As String
    Public Dir03IRRF12 As String
    Public Dir03Rend13 As String
    Public Dir03Dedc13 As String
    Public Dir03IRRF13 As String
End Structure

Friend Structure TD_Dirf992010
    Public Dir99Fill01 As String
End Structure

Friend Structure TD_DirfRRA
    Public CodRetencao As String
    Public DeclPagador As String
    Public NroProcesso As String
    Public IdTpAdv As String
    Public InscrAdv As String
    Public NomeAdv As String
    Public Natureza As String
    Public VrPgAdv As String
End Structure

''' <summary>
''' Tipo uses crEnumTipoErro from CRLib80, so a default TD_Erro has Tipo and Codigo equal to 0, with
''' Descricao and Onde set to Nothing.
''' </summary>
Friend Structure TD_Erro
    Public Codigo As Integer
    Public Descricao As String
    Public Tipo As CRLib80.crEnumTipoErro
    Public Onde As String
End Structure

Friend Structure TD_FatorGrau
    Public CdFator As String
    Public DescFator As String
    Public Peso As Short
    Public NroGrau As Short
    Public Pontos As Short
    Public Exige As Short
    Public Reqs As Short
End Structure

''' <summary>
''' BDConexao is a reference, so copying a TD_MITADEX leaves both copies using the same
''' ADODB.Connection, while assigning a new connection to one copy leaves the others unchanged;
''' BDAberto is a plain flag that nothing here ties to the connection's real state. The VariantBool
''' attributes matter only when the structure is marshaled to COM, where True becomes -1; in managed
''' code these fields behave as ordinary Booleans.
''' </summary>
Friend Structure TD_MITADEX
    Public BDConexao As ADODB.Connection
    Public BDCnxString As String
    Public BDCnxStrRelat As String
    Public BDClasse As Short
    Public BDDSN As String
    Public BDModelo As String
    <MarshalAs(UnmanagedType.VariantBool)> Public BDAberto As Boolean
    Public CodEmpresa As String
    Public ConfEncModulo As Short
    <MarshalAs(UnmanagedType.VariantBool)> Public MostraTituloTBar As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public Custom As Boolean
    Public CustomID As String
    Public DadosPrograma As String
    Public DiretorioRoot As String
    Public DiretorioTemp As String
    Public DiretorioWindows As String
    Public Drive As String
    <MarshalAs(UnmanagedType.VariantBool)> Public GeraTrilha As Boolean
    Public HelpFile As String
    <MarshalAs(UnmanagedType.VariantBool)> Public IndCandidato As Boolean
    Public NomeEmpresa As String
    Public NroEstacao As Short
    Public NomeEstacao As String
    Public NroChaveModKey As Integer
    Public NroModulo As Short
    Public NroChaveEmpresa As Integer
    Public NroChaveModulo As Integer
    Public NroPessoasCadastradas As Integer
    <MarshalAs(UnmanagedType.VariantBool)> Public PrimeiroLogin As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public SysAdmin As Boolean
    Public TipoPessoaPadrao As String
    Public DefaultUserName As String
    Public UsrNome As String
    Public UsrNivel As Short
    Public UsrNomeNivel As String
    Public UsrPrivilegioNivel As String
    Public VERSAO As String
    Public DiretorioComponentes As String
    Public WithNolock As String
    Public BDMetodo As Short
    Public NroPessoasContratadas As Integer
    Public TipoLicenca As Short
    Public NomeServidorUnidadeMapeada As String
End Structure

''' <summary>
''' Dates are String here but Object in TD_HistAqsLicPremio, which also lacks Antecip; DirMax, Saldo
''' and Antecip are Single, so fractional values such as 1.5 are kept.
''' </summary>
Friend Structure TD_HistAqs
    Public dtIniAqs As String
    Public dtFimAqs As String
    Public DirMax As Single
    Public Saldo As Single
    Public Antecip As Single
End Structure

Friend Structure TD_HistAqsLicPremio
    Public dtIniAqs As Object
    Public dtFimAqs As Object
    Public DirMax As Single
    Public Saldo As Single
End Structure

''' <summary>
''' Twenty-three positional String fields, C001 to C023, against nineteen in TD_ImpComerProd; the
''' names carry nothing but their position, and each must be assigned by name.
''' </summary>
Friend Structure TD_ImpAquisProd
    Public C001 As String
    Public C002 As String
    Public C003 As String
    Public C004 As String
    Public C005 As String
    Public C006 As String
    Public C007 As String
    Public C008 As String
    Public C009 As String
    Public C010 As String
    Public C011 As String
    Public C012 As String
    Public C013 As String
    Public C014 As String
    Public C015 As String
    Public C016 As String
    Public C017 As String
    Public C018 As String
    Public C019 As String
    Public C020 As String
    Public C021 As String
    Public C022 As String
    Public C023 As String
End Structure

Friend Structure TD_ImpComerProd
    Public C001 As String
    Public C002 As String
    Public C003 As String
    Public C004 As String
    Public C005 As String
    Public C006 As String
    Public C007 As String
    Public C008 As String
    Public C009 As String
    Public C010 As String
    Public C011 As String
    Public C012 As String
    Public C013 As String
    Public C014 As String
    Public C015 As String
    Public C016 As String
    Public C017 As String
    Public C018 As String
    Public C019 As String
End Structure

''' <summary>
''' Vigencia is Object and may hold a Date, Nothing or DBNull; Codigo is String while
''' TD_RegHistSal.Cargo is Short, so matching the two needs a conversion.
''' </summary>
Friend Structure TD_InfoCargo
    Public Codigo As String
    Public Nome As String
    Public Grupo As String
    Public Classe As String
    Public Nivel As Short
    Public tabela As String
    Public Vigencia As Object
    Public CodCBO As String
End Structure

Friend Structure TD_Jornada
    Public Trabalhados As Short
    Public Repousos As Short
    Public TrabPadrao As Short
    Public RepPadrao As Short
    Public JorCompVtVr As Short
    Public JorCompEfet As Short
End Structure

Friend Structure TD_LDRSintax
    Public Nome As String
    Public Descricao As String
    Public Sintaxe As String
    Public Ajuda As String
    Public HelpID As Integer
End Structure

Friend Structure TD_LogrCep
    Public TpLogr As String
    Public NoLogr As String
    Public Bairro As String
    Public Cidade As String
    Public UnidFed As String
    Public CodMun As String
End Structure

Friend Structure TD_MatrExterna
    Public CodEmp As String
    Public FilChave As Short
    Public Filial As Short
    Public Agrup As String
    Public Cand As Short
    Public NroMatr As Integer
    Public CodPessoa As Integer
    Public Nome As String
    Public UltSituacao As String
End Structure

''' <summary>
''' Opcional and Ticado marshal as VARIANT_BOOL like the TD_MITADEX flags, and Chave is a 32-bit
''' Integer next to the Nome and Exec strings.
''' </summary>
Friend Structure TD_Modulo
    Public Nome As String
    <MarshalAs(UnmanagedType.VariantBool)> Public Opcional As Boolean
    Public Chave As Integer
    Public Exec As String
    <MarshalAs(UnmanagedType.VariantBool)> Public Ticado As Boolean
End Structure

''' <summary>
''' Has the same 27 fields in the same order as TD_ParamLicPremio, but its nine date fields are
''' String where that structure uses Object, so copying between them means converting every date.
''' </summary>
Friend Structure TD_ParamFerias
    Public dtIniAqs As String
    Public dtFimAqs As String
    Public dtIniUsu As String
    Public dtFimUsu As String
    Public dtRet As String
    Public dtPag As String
    Public dtNovoAqs As String
    Public FMes As Single
    Public FMesS As Single
    Public FMesSS As Single
    Public TemAb As Short
    Public Tem13 As Short
    Public DGozo As Single
    Public Abono As Single
    Public Periodo As Short
    Public DirEfet As Single
    Public DirMax As Single
    Public Faltas As Short
    Public DPerdidos As Short
    Public Saldo As Single
    Public Antecip As Single
    Public Licenca As Single
    Public dtIniLic As String
    Public dtFimLic As String
    Public TratPAQ As Short
    Public CalcFixo As Short
    Public DirProg As Single
End Structure

Friend Structure TD_ParamLicPremio
    Public dtIniAqs As Object
    Public dtFimAqs As Object
    Public dtIniUsu As Object
    Public dtFimUsu As Object
    Public dtRet As Object
    Public dtPag As Object
    Public dtNovoAqs As Object
    Public FMes As Single
    Public FMesS As Single
    Public FMesSS As Single
    Public TemAb As Short
    Public Tem13 As Short
    Public DGozo As Single
    Public Abono As Single
    Public Periodo As Short
    Public DirEfet As Single
    Public DirMax As Single
    Public Faltas As Short
    Public DPerdidos As Short
    Public Saldo As Single
    Public Antecip As Single
    Public Licenca As Single
    Public dtIniLic As Object
    Public dtFimLic As Object
    Public TratPAQ As Short
    Public CalcFixo As Short
    Public DirProg As Single
End Structure

''' <summary>
''' Horario embeds a TD_CargaHoraria by value, so copying a TD_ParamPessoa copies those values too
''' and a change made through the copy leaves the original untouched; iCodCargo is a String despite
''' its prefix.
''' </summary>
Friend Structure TD_ParamPessoa
    Public lCodPess As Integer
    Public sNomePessoa As String
    Public lNroMatr As Integer
    Public lNroReg As Integer
    Public iSituacao As Short
    Public dtAdmis As String
    Public dtIniAqs As String
    Public dtIniAqsLP As String
    Public dtTCtr As String
    Public dtTProCtr As String
    Public iNroFilial As Short
    Public iCodCargo As String
    Public sCodSindicato As String
    Public sCodLotacao As String
    Public TpBenef As String
    Public DtNasc As String
    Public CdMObra As String
    Public CdAgMatr As String
    Public DtOpcao As String
    Public Horario As TD_CargaHoraria
End Structure

''' <summary>
''' DiasAviso, AvFerVenc, AvFerProp and Av13Sal are Single and accept fractions, while AvInden,
''' TServico and DiasFimCtr are whole-number Shorts; all four dates are String.
''' </summary>
Friend Structure TD_ParamResc
    Public dtIniAvi As String
    Public dtFimAvi As String
    Public DTPagto As String
    Public dtResc As String
    Public DiasAviso As Single
    Public AvInden As Short
    Public TServico As Short
    Public AvFerVenc As Single
    Public AvFerProp As Single
    Public Av13Sal As Single
    Public CausaRsc As String
    Public DiasFimCtr As Short
    Public CodMotivo As String
    Public CausaFGTS As String
    Public CausaRAIS As String
    Public CausaCAGED As String
End Structure

Friend Structure TD_Privilegio
    Public BenefExt As String
End Structure

Friend Structure TD_QdroLotacao
    Public iTotQP As Integer
    Public iTotQE As Integer
    Public iTotFP As Integer
    Public iTotFE As Integer
End Structure

Friend Structure TD_RaisAfast
    Public DtIniAfa As Object
    Public DtFimAfa As Object
    Public MotvoAfa As String
    Public QtDiaAfa As Short
    Public SituaAfa As String
End Structure

Friend Structure TD_RaisVinc
    Public FilialPrinc As Short
    Public InscrVinc As String
    Public Vinc5SM As Integer
    Public VincAc5SM As Integer
End Structure

Friend Structure TD_Recurso
    Public CodRecurso As String
    Public Privilegio As String
End Structure

''' <summary>
''' Valor is Double and DataNasc is Object, so DataNasc can hold a Date, Nothing or DBNull and needs
''' a test before conversion.
''' </summary>
Friend Structure TD_RegBenef
    Public CPF As String
    Public Nome As String
    Public Valor As Double
    Public DataNasc As Object
    Public RelDepend As String
    Public Proc As Short
    Public PrestadorCNPJ As String
    Public PrestadorNome As String
    Public CPFTitular As String
End Structure

Friend Structure TD_RegHistGrat
    Public Empresa As String
    Public Filial As Short
    Public Matricula As Integer
    Public Registro As Integer
End Structure

''' <summary>
''' Cargo is Short here, while TD_ChRubFixa.Cargo and TD_InfoCargo.Codigo are String; Valor is
''' Double, so 0.1 plus 0.2 gives 0.30000000000000004, not 0.3, and equality checks on amounts need
''' rounding.
''' </summary>
Friend Structure TD_RegHistSal
    Public CodPessoa As Integer
    Public DataAlt As Object
    Public Cargo As Short
    Public Denom As String
    Public Nivel As Short
    Public Valor As Double
    Public Motivo As String
    Public Empresa As String
    Public Filial As Short
    Public Matricula As Integer
    Public Registro As Integer
End Structure

''' <summary>
''' Totaliza, PagNova and ControleQuebra are Short rather than Boolean, like every other code here,
''' so tests on them compare numbers.
''' </summary>
Friend Structure TD_Relat
    Public Secao As Short
    Public NroCampoSecao As Short
    Public NroCampo As Short
    Public TabOrigem As String
    Public DenomCampo As String
    Public DenomCampoExpr As String
    Public TituloCampo As String
    Public TamanhoCampo As Short
    Public TpCampo As Short
    Public NatCampo As Short
    Public NroFuncao As Short
    Public CodifCmp As Short
    Public MascFormat As String
    Public Totaliza As Short
    Public PagNova As Short
    Public ControleQuebra As Short
End Structure

Friend Structure TD_Resp
    Public NomeResp As String
    Public Cargo As String
    Public DtIniServ As String
    Public DtFimServ As String
    Public CGC As String
    Public CPF As String
    Public Telefone As String
    Public Fax As String
    Public EmailResp As String
End Structure

Friend Structure TD_Selfolha
    Public CodFolha As String
    Public CodFolApr As String
    Public Tipo As Short
    Public Compet As Integer
    ''' <summary>
    ''' DtVigencia, DtFimVig and DataCompetComplem are Object and may hold Nothing or DBNull.
    ''' Fechada and Edita marshal as VARIANT_BOOL, like the flags in TD_MITADEX.
    ''' </summary>
    Public DtVigencia As Object
    Public DtFimVig As Object
    Public DataCompetComplem As Object
    Public Carac As Short
    Public Valid As Short
    <MarshalAs(UnmanagedType.VariantBool)> Public Fechada As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public Edita As Boolean
    Public UsrPriv As String
End Structure

''' <summary>
''' DirMax, Saldo and Antecip match TD_HistAqs in name and Single type, while the dates are Object
''' as in TD_HistAqsLicPremio; iRISit and iTpMvto are Short codes next to iSituacao.
''' </summary>
Friend Structure TD_Situacao
    Public lCodPess As Integer
    Public dtIniSit As Object
    Public dtFimSit As Object
    Public iSituacao As Short
    Public iRISit As Short
    Public iTpMvto As Short
    Public DirMax As Single
    Public Saldo As Single
    Public Antecip As Single
End Structure

Friend Structure TD_TipoAfast
    Public Denom As String
End Structure

Friend Structure TD_ValeTransp
    Public TpVale As Short
    Public dtInicio As String
    Public dtFim As String
    Public LinCompl As String
    Public DtPesq As String
End Structure

''' <summary>
''' CodPessoa and Matricula are 64-bit Long, while fields with the same names in TD_RegHistSal are
''' 32-bit Integer; CInt on a value above 2,147,483,647, such as 3,000,000,000, throws an
''' OverflowException.
''' </summary>
Friend Structure TD_VctoEPIColabs
    Public CodPessoa As Long
    Public Matricula As Long
    Public NomePessoa As String
    Public EPI As String
    Public DataVcto As String
    Public Situacao As String
End Structure

''' <summary>
''' Text is split across four String fields, Texto1 to Texto4, with no length limits declared here.
''' </summary>
Friend Structure TD_regIN68Cad
    Public CodEmpresa As String
    Public Tipo As String
    Public NroReg As Integer
    Public Texto1 As String
    Public Texto2 As String
    Public Texto3 As String
    Public Texto4 As String
End Structure

''' <summary>
''' Values run 0 to 3 without gaps, and an unassigned variable of this type holds 0, cr0Lotacao;
''' CType(7, crEnumLotSelectSet) still compiles and runs, so a Select Case over the four names needs
''' a Case Else for other values.
''' </summary>
Public Enum crEnumLotSelectSet As Integer
    cr0Lotacao = 0
    cr1Subordinados = 1
    cr2Organograma = 2
    cr3Estrutura = 3
End Enum

''' <summary>
''' An unassigned field of this type reads as 0, which is cr0RestricaoEmpresa, so it cannot signal
''' that no restriction was chosen.
''' </summary>
Public Enum crEnumTipoRestricao As Integer
    cr0RestricaoEmpresa = 0
    cr1RestricaoFilial = 1
    cr2RestricaoLotacao = 2
End Enum

''' <summary>
''' Numbered 1 to 24 without gaps and with no member for 0, so a variable of this type that was
''' never assigned holds 0 and matches no name; h23DadosPessoaisEstCivil and
''' h24AltMarcacoesPontoEquipe follow the Solic members, so the numbers do not follow the name
''' groups, and renumbering changes the meaning of any value already saved or compared as a number.
''' </summary>
Public Enum hTipoRotina As Integer
    h1DadosPessoaisDefFisico = 1
    h2DadosPessoaisEndereco = 2
    h3DadosPessoaisFoto = 3
    h4CurCurso = 4
    h5CurEscolaridade = 5
    h6CurExperiencia = 6
    h7CurHistProfissional = 7
    h8CurDivPalestras = 8
    h9CurOutrasExper = 9
    h10CurIdiomas = 10
    h11ProgFerias = 11
    h12ReqPessoal = 12
    h13SolicMov = 13
    h14SolicResc = 14
    h15SolicVaga = 15
    h16SolicAltSal = 16
    h17SolicAltHor = 17
    h18SolicADCMetas = 18
    h19SolicAdto13 = 19
    h20SolicDepend = 20
    h21SolicBenef = 21
    h22SolicTrein = 22
    h23DadosPessoaisEstCivil = 23
    h24AltMarcacoesPontoEquipe = 24
End Enum
