' Holds the state for a form built on VBLibrary.VB6Form: groups of command and option buttons,
' ADODB recordsets, record objects Reg0, Reg1, Reg2 and Reg9 each paired with a text field, and
' fixed-size arrays. All of these are class-level fields, so every method of the class reads and
' writes the same values. The constructor runs the base constructor and then InitializeComponents.
' Option Strict Off permits the late binding and implicit narrowing that the Object-typed fields
' depend on.
Option Strict Off
Option Explicit On

Imports CRPLst80.PL

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class f77Rais2015
    Inherits VBLibrary.VB6Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each field holds a VBLibrary control array, so all buttons of one kind are reached by index
    ''' through a single field.
    ''' </summary>
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opSindical As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opAgrupColab As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opPartPAT As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpPess As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opRaisRetif As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

	''' <summary>
	''' oCmDialog, oEstCUs and the Reg objects use New, so they exist from construction on. oRais
	''' and oRaisTrab stay Nothing until they are assigned.
	''' </summary>
	Dim oCmDialog As New VBLibrary.VB6CommonDialog
    Dim oRais As oRais
	Dim oRaisTrab As oRaisTrab
    Dim oEstCUs As New o76EstrutExtCadastro
	
	''' <summary>
	''' These recordsets start as Nothing, so each one must be assigned before any member is used.
	''' </summary>
	Dim dset As ADODB.Recordset
	Dim dsetvt As ADODB.Recordset
	Dim dsetrat As ADODB.Recordset
	Dim dsetrai As ADODB.Recordset
	Dim filial_ant As Short
	''' <summary>
	''' This array is declared without bounds, so it stays Nothing until a ReDim runs.
	''' </summary>
	Dim vtTpPess() As Object
	Dim Sql As String = ""
	''' <summary>
	''' dtInicio and DtFinal are typed As Object, so calls and conversions on them are resolved at
	''' run time, which Option Strict Off allows.
	''' </summary>
	Dim dtInicio As Object
	Dim DtFinal As Object
	Dim RsFun As Short
	Dim vrCodGrupo As Short
	Dim vtPrFil(,) As String
	Dim vtFil() As Short
	''' <summary>
	''' VB upper bounds are inclusive, so this array has 10000 slots, numbered 0 to 9999.
	''' </summary>
	Dim vtFilEx(9999) As Short
	''' <summary>
	''' The bounds (12, 20) give 13 × 21 = 273 Double cells. vtRaisGlo has the same shape, so the
	''' same indexes work in both.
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
	Dim filial_resp As String = ""
	Dim rua As String = ""
	Dim numero As String = ""
	Dim complem As String = ""
	Dim bairro As String = ""
	Dim cep As String = ""
	Dim cdmunic As String = ""
	Dim cidade As String = ""
	Dim estado As String = ""
	Dim DDDTelefone As String = ""
	Dim NroTelefone As String = ""
	Dim PartPAT As String = ""
	Dim MicroEmpr As String = ""
	Dim PeqEmpr As String = ""
	Dim simples As String = ""
	Dim vrNrSeq As Integer
	Dim vrRegDisq As Integer
	Dim ArqMagto As Short
	''' <summary>
	''' Each Reg object is built with True, and its matching Tx string starts empty.
	''' </summary>
	Dim Reg0 As New TD_Rais0_2012(True)
	Dim Reg0Tx As String = ""
	Dim Reg1 As New TD_Rais1_2012(True)
	Dim Reg1Tx As String = ""
	Dim Reg2 As New TD_Rais2_2012(True)
    Dim Reg2Tx As String = ""
    Dim Reg9 As New TD_Rais9_2012(True)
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
	''' These parallel arrays all have the upper bound 12, giving 13 entries each, numbered 0 to 12.
	''' The same index therefore selects matching entries across all of them.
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
	''' <summary>
	''' This array is unsized until a ReDim runs.
	''' </summary>
	Dim vt_RaisAfast() As TD_RaisAfast
	Dim iTotDiasAfast As Short
	''' <summary>
	''' The bounds (1, 31) give 2 × 32 = 64 Short cells.
	''' </summary>
	Dim iVetor(1, 31) As Short
	Dim dTrab As Short
	Dim dFerias As Short
	Dim dAfast As Short
	Dim dDescReal As Short

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The base form is initialized first. VB then runs the field initializers before the rest
        ' of the constructor body, so the New-created fields already exist when
        ' InitializeComponents runs.
        MyBase.New()
        InitializeComponents()
    End Sub
End Class
