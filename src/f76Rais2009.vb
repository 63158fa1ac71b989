' Declares a form derived from VBLibrary.VB6Form whose working state is held entirely in
' form-level fields: ADO recordsets, fixed-size numeric tables, four record objects each paired
' with a text string, and many strings that start empty. The constructor runs the base constructor
' and then InitializeComponents. Because these fields live on the instance, their values persist
' between method calls on the same form rather than being reset per call.
Imports System.Math
Imports VBLibrary

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Rais2009
	Inherits VBLibrary.VB6Form
	
	'Required by the Windows Form Designer
	
	Dim oCmDialog As New VBLibrary.VB6CommonDialog
	Dim oRais As oRais
	Dim oRaisTrab As oRaisTrab
	
	Dim oEstCUs As New o76EstrutExtCadastro
	
	''' <summary>
	''' The As clause applies to all four names, so each is an ADODB.Recordset; none is created
	''' here, so each stays Nothing until assigned.
	''' </summary>
	Dim dset, dsetvt, dsetrat, dsetrai As ADODB.Recordset
	Dim filial_ant As Short
	
	Dim vtTpPess() As Object
	
	Dim Sql As String = ""
	''' <summary>
	''' Declared As Object, these accept any assigned value and start as Nothing, as do dtSaida and
	''' dtEntrada below.
	''' </summary>
	Dim dtInicio, DtFinal As Object
	Dim RsFun As Short
	Dim vrCodGrupo As Short
	
	''' <summary>
	''' Declared without bounds, so these arrays are Nothing until sized with ReDim, unlike vtFilEx,
	''' which is allocated at once.
	''' </summary>
	Dim vtPrFil(,) As String
	Dim vtFil() As Short
	''' <summary>
	''' VB upper bounds are inclusive, so this array holds 10000 Shorts, indices 0 through 9999, all
	''' starting at zero.
	''' </summary>
	Dim vtFilEx(9999) As Short
	''' <summary>
	''' Has 13 by 21 Doubles (indices 0..12 and 0..20), zero-filled; vtRaisGlo has the same shape.
	''' </summary>
	Dim vtRais(12, 20) As Double
	Dim vtRaisGlo(12, 20) As Double
	Dim vr_Tp1_Tot As Integer
	Dim vr_Tp2_Tot As Integer
	
	Dim vrCodRAIS As String = ""
	Dim vrTipoDefic As String = ""
	
	Dim mesAdt13 As Short
	Dim mes13Sal As Short
	Dim totComis As Double
	Dim vlrDiretor As Double
	Dim primMes As Short
	Dim ultMes As Short
	
	Dim salContr As Double
	Dim tot13Sal As Double
	Dim totAdt13 As Double
	Dim NroFil As Short
	
	Dim UltTipo As Short
	
	Dim tpEmpInc As Short
	Dim insEmpInc As String = ""
	Dim InscrFilial As String = ""
	Dim dtSaida As Object
	Dim dtEntrada As Object
	Dim cboColab As String = ""
	
	'variaveis para codigo de estrut externas
	Dim filial_resp As String = ""
	Dim rua As String = "", numero As String = "", complem As String = "", bairro As String = "", cep As String = "", cdmunic As String = "", cidade As String = "", estado As String = ""
	Dim DDDTelefone As String = "", NroTelefone As String = "", PartPAT As String = "", MicroEmpr As String = "", PeqEmpr As String = "", simples As String = ""
	Dim vrNrSeq, vrRegDisq As Integer
	Dim ArqMagto As Short
	
	''' <summary>
	''' Each record object is built with the argument True when the form is constructed, before
	''' InitializeComponents runs.
	''' </summary>
	Dim Reg0 As New TD_Rais0(True)
	Dim Reg0Tx As String = ""
	Dim Reg1 As New TD_Rais1(True)
	Dim Reg1Tx As String = ""
	Dim Reg2 As New TD_Rais2(True)
	Dim Reg2Tx As String = ""
	Dim Reg9 As New TD_Rais9(True)
	Dim Reg9Tx As String = ""
	
	Dim sCodEmpUnif As String = ""
	Dim tbEmpUnif() As String
	Dim tbEmp() As String
	Dim tbFil() As Short
	Dim tbFilUni() As Short
	Dim salContrFF As Double
	Dim cargoFF As String = ""
	Dim Lim5SM As Double
	
	Dim CGCFormat As String = ""
	Dim CGCMask As String = ""
	
	Dim CeiFormat As String = ""
	Dim CEImask As String = ""
	Dim CPFFormat As String = ""
	Dim CPFMask As String = ""
	Dim CodMnIBGEformat As String = ""
	Dim CodMnIBGEmask As String = ""
	
	Dim AvisoPrevio As Double
	
	Dim totGerColab As Double
	''' <summary>
	''' Each of these arrays has 13 elements, indices 0 through 12, so all share the same index
	''' range.
	''' </summary>
	Dim vtVinc(12) As Short
	Dim vtVincDifCod(12) As Short
	Dim vtVincDifInscr(12) As String
	Dim vtVincCodGRPS(12) As Short
	Dim vtVincSind(12) As String
	Dim vtVincHor(12) As String
	Dim vtVincHorDia(12) As Double
	Dim vtVincTpSal(12) As String
	Dim iNroVincDif As Short
	Dim iNroPrefixo As Short
	Dim sVincAnt As String = ""
	Dim vtVincRais() As TD_RaisVinc
	
	'variaveis para o grupo de dados MG12
	Dim DDDTelefoneGrp As String = ""
	Dim NroTelefoneGrp As String = ""
	Dim grpNatJurid As String = ""
	Dim grpAtivEcon As String = ""
	Dim grpNroProp As String = ""
	Dim grpMesDtBase As String = ""
	Dim grpPag13Sal As String = ""
	Dim grpPartPAT As String = ""
	Dim grpVinc5SM As String = ""
	Dim grpVincAc5SM As String = ""
	
	Dim grpPorcServProp As String = ""
	Dim grpPorcAdmCozinha As String = ""
	Dim grpPorcRefConv As String = ""
	Dim grpPorcRefTransp As String = ""
	Dim grpPorcCestaAlim As String = ""
	Dim grpPorcAlimConv As String = ""
	
	Dim grpIndEncer As String = ""
	Dim grpDtEncerr As String = ""
	
	'variaveis para o grupo de dados MG19
	Dim grpCNPJSindPatrContrAssoc As String = ""
	Dim gprValorSindPatrContrAssoc As String = ""
	Dim gprCNPJSindPatrContrSind As String = ""
	Dim gprValorSindPatrContrSind As String = ""
	Dim gprCNPJSindPatrContrAssist As String = ""
	Dim gprValorSindPatrContrAssist As String = ""
	Dim gprCNPJSindPatrContrConfed As String = ""
	Dim gprValorSindPatrContrConfed As String = ""
	Dim gprAtividade As String = ""
	
	Dim sListaEmp As String = ""
	Dim sCodEmp As String = ""
	Dim iIndEmp As Short
	Dim iNrEmpProc As Short
	Dim IdReg0 As Short
	Dim IdReg9 As Short
	
	Dim vt_RaisAfast() As TD_RaisAfast
	Dim iTotDiasAfast As Short
	''' <summary>
	''' Has 2 by 32 Shorts, indices 0..1 and 0..31.
	''' </summary>
	Dim iVetor(1, 31) As Short
	Dim dTrab As Short
	Dim dFerias As Short
	Dim dAfast As Short
	Dim dDescReal As Short
	
	#Region "Windows Form Designer generated code "
	''' <summary>
	''' Field initializers run after MyBase.New() and before InitializeComponents, so declared
	''' defaults are already in place when the components are set up.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub
	#End Region
	
End Class
