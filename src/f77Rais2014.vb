' Partial form class that derives from VBLibrary.VB6Form, builds its controls in the constructor
' and declares the form-level state that every member of the class can read and write. The fields
' are plain instance variables: fixed-size numeric tables, parallel slot arrays, string buffers
' and four record objects, each paired with a text string.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class f77Rais2014
	Inherits VBLibrary.VB6Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		' Visual Basic requires MyBase.New to be the first statement of a constructor, so the
		' VB6Form base is set up before InitializeComponents creates the controls.
		MyBase.New()
		InitializeComponents()
	End Sub

#End Region

	Dim oCmDialog As New VBLibrary.VB6CommonDialog
	Dim oEstCUs As New o76EstrutExtCadastro
	Dim filial_ant As Short
	''' <summary>
	''' Declared with no bounds, so this array stays Nothing until a ReDim sizes it; the same holds
	''' for vtPrFil, vtFil, tbEmp, tbFil, tbFilUni, vtVincRais and vt_RaisAfast.
	''' </summary>
	Dim vtTpPess() As Object
	Dim Sql As String = ""
	''' <summary>
	''' Typed as Object, so with Option Strict Off any use of these date fields is late bound and
	''' converted at run time.
	''' </summary>
	Dim dtInicio As Object
	Dim DtFinal As Object
	Dim RsFun As Short
	Dim vrCodGrupo As Short
	Dim vtPrFil(,) As String
	Dim vtFil() As Short
	''' <summary>
	''' A Visual Basic bound of 9999 is the upper index, so this array holds 10000 Short values,
	''' indices 0 through 9999.
	''' </summary>
	Dim vtFilEx(9999) As Short
	''' <summary>
	''' Both tables have the same shape, 13 rows (0 to 12) by 21 columns (0 to 20), which gives 273
	''' Double cells each.
	''' </summary>
	Dim vtRais(12, 20) As Double
	Dim vtRaisGlo(12, 20) As Double
	Dim vrCodRAIS As String = ""
	Dim vrTipoDefic As String = ""
	Dim mesAdt13 As Short
	Dim mes13Sal As Short
	Dim totComis As Double
	Dim vlrDiretor As Double
	Dim primMes As Short
	Dim ultMes As Short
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
	''' <summary>
	''' Each record object is built once, with True, when the form is created, and each one has its
	''' own matching text string on the next line.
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
	Dim tbEmp() As String
	Dim tbFil() As Short
	Dim tbFilUni() As Short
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
	''' The next eight arrays share one index from 0 to 12, 13 slots each, so one slot number reads
	''' across all of them.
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
	Dim vt_RaisAfast() As TD_RaisAfast
	Dim iTotDiasAfast As Short
	''' <summary>
	''' Two rows (0 and 1) of 32 entries (0 to 31) each.
	''' </summary>
	Dim iVetor(1, 31) As Short
	Dim dTrab As Short
	Dim dFerias As Short
	Dim dAfast As Short
	Dim dDescReal As Short

End Class
