' Holds a form's designer controls and the module-level state its code shares. That state includes
' ADODB recordsets, month-indexed accumulator arrays, company and group data kept as strings, and
' four record structures, each paired with a text field. Field initializers create the dialog, the
' structure object and the record structures before the constructor body runs, so they already
' exist when InitializeComponents is called.
Imports CRCfgMgr80.Diretorio
Imports CRChkVer80.clsChkVer
Imports CRCustom80.Labels
Imports CREmpMgr80.EmpMgr
Imports CRErro80.Erros
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f77Rais2011
    Inherits VBLibrary.VB6Form

#Region "VB6 Form"

#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer

    Friend WithEvents Label9 As VBLibrary.VB6Label
    Friend WithEvents Label13 As VBLibrary.VB6Label
    Friend WithEvents Label16 As VBLibrary.VB6Label
    Friend WithEvents Label17 As VBLibrary.VB6Label
    Friend WithEvents Label10 As VBLibrary.VB6Label
    Friend WithEvents Label19 As VBLibrary.VB6Label
    Friend WithEvents Label20 As VBLibrary.VB6Label
    Friend WithEvents Label26 As VBLibrary.VB6Label
    Friend WithEvents Label28 As VBLibrary.VB6Label
    Friend WithEvents Label5 As VBLibrary.VB6Label
    Friend WithEvents Label18 As VBLibrary.VB6Label
    Friend WithEvents lbCGC As VBLibrary.VB6Label
    Friend WithEvents frTpPess As VBLibrary.VB6Frame
    Friend WithEvents txTelefone As VBLibrary.VB6TextBox
    Friend WithEvents Shape3 As VBLibrary.VB6Shape
#End Region

#Region "VB6 Module Memory"
    ''' <summary>
    ''' Created by its initializer along with the form, unlike oRais and oRaisTrab, which stay
    ''' Nothing until assigned.
    ''' </summary>
    Private oCmDialog As New VBLibrary.VB6CommonDialog
    Private oRais As oRais
    Private oRaisTrab As oRaisTrab
    Private oEstCUs As New o76EstrutExtCadastro

    ''' <summary>
    ''' Each of these recordsets is Nothing until assigned, so code that reads one needs it opened
    ''' first.
    ''' </summary>
    Dim dset As ADODB.Recordset
    Dim dsetvt As ADODB.Recordset
    Dim dsetrat As ADODB.Recordset
    Dim dsetrai As ADODB.Recordset
    Dim filial_ant As Short ' Filial que provocou a quebra
    ''' <summary>
    ''' Dynamic arrays start as Nothing and need ReDim before any element is used.
    ''' </summary>
    Dim vtTpPess() As Object
    Dim Sql As String = ""
    ''' <summary>
    ''' Both variables are typed Object, so each can hold a date or Nothing.
    ''' </summary>
    Dim dtInicio, DtFinal As Object
    Dim RsFun As Short
    Dim vrCodGrupo As Short
    ''' <summary>
    ''' Two-dimensional and unsized; no bounds are fixed here.
    ''' </summary>
    Dim vtPrFil(,) As String
    Dim vtFil() As Short
    ''' <summary>
    ''' A bound of 9999 gives 10000 elements, indexed 0 through 9999.
    ''' </summary>
    Dim vtFilEx(9999) As Short
    ''' <summary>
    ''' Declared bounds are inclusive, so each array has 13 rows (0 to 12) and 21 columns (0 to 20),
    ''' 273 Doubles, all starting at zero.
    ''' </summary>
    Dim vtRais(12, 20) As Double
    Dim vtRaisGlo(12, 20) As Double
    ''' <summary>
    ''' Both are Integer and start at zero.
    ''' </summary>
    Dim vr_Tp1_Tot, vr_Tp2_Tot As Integer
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
    Dim dtSaida, dtEntrada As Object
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
    ''' <summary>
    ''' vrNrSeq and vrRegDisq start at zero on each new form instance.
    ''' </summary>
    Dim vrNrSeq As Integer
    Dim vrRegDisq As Integer
    Dim ArqMagto As Short
    ''' <summary>
    ''' Each record structure is built with the argument True and paired with the String field that
    ''' follows it, which starts empty.
    ''' </summary>
    Dim Reg0 As New TD_Rais0_2011(True)
    Dim Reg0Tx As String = ""
    Dim Reg1 As New TD_Rais1_2011(True)
    Dim Reg1Tx As String = ""
    Dim Reg2 As New TD_Rais2_2011(True)
    Dim Reg2Tx As String = ""
    Dim Reg9 As New TD_Rais9_2011(True)
    Dim Reg9Tx As String = ""
    Dim sCodEmpUnif As String = ""
    ''' <summary>
    ''' The $ suffix types these as String arrays; they stay Nothing until sized.
    ''' </summary>
    Dim tbEmpUnif$()
    Dim tbEmp$()
    Dim tbFil() As Short
    Dim tbFilUni() As Short
    Dim salContrFF As Double
    Dim cargoFF As String = ""
    Dim Lim5SM As Double
    ''' <summary>
    ''' Each variable in these multi-name lines gets its own empty-string initializer.
    ''' </summary>
    Dim CGCFormat As String = "", CGCMask As String = ""
    Dim CeiFormat As String = "", CEImask As String = ""
    Dim CPFFormat As String = "", CPFMask As String = ""
    Dim CodMnIBGEformat As String = "", CodMnIBGEmask As String = ""
    Dim AvisoPrevio As Double
    Dim totGerColab As Double

    ''' <summary>
    ''' These arrays run in parallel over the same 13 indexes, 0 through 12, so one index addresses
    ''' one entry across all of them.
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
    ''' <summary>
    ''' Unsized arrays of structures, Nothing until ReDim.
    ''' </summary>
    Dim vtVincRais() As TD_RaisVinc
    Dim DDDTelefoneGrp As String = "", NroTelefoneGrp As String = ""
    Dim grpNatJurid As String = "", grpAtivEcon As String = "", grpNroProp As String = "", grpMesDtBase As String = ""
    Dim grpPag13Sal As String = "", grpPartPAT As String = ""
    Dim grpVinc5SM As String = "", grpVincAc5SM As String = ""
    Dim grpPorcServProp As String = "", grpPorcAdmCozinha As String = "", grpPorcRefConv As String = ""
    Dim grpPorcRefTransp As String = "", grpPorcCestaAlim As String = "", grpPorcAlimConv As String = ""
    Dim grpIndEncer As String = "", grpDtEncerr As String = ""
    Dim grpCNPJSindPatrContrAssoc As String = ""
    Dim gprValorSindPatrContrAssoc As String = ""
    Dim gprCNPJSindPatrContrSind As String = ""
    Dim gprValorSindPatrContrSind As String = ""
    Dim gprCNPJSindPatrContrAssist As String = ""
    Dim gprValorSindPatrContrAssist As String = ""
    Dim gprCNPJSindPatrContrConfed As String = ""
    Dim gprValorSindPatrContrConfed As String = ""
    Dim gprAtividade As String = "", sListaEmp As String = "", sCodEmp As String = ""
    Dim iIndEmp As Short
    Dim iNrEmpProc As Short
    Dim IdReg0 As Short
    Dim IdReg9 As Short
    Dim vt_RaisAfast() As TD_RaisAfast
    Dim iTotDiasAfast As Short

    'Declaracoes Reg3
    Dim iVetor(,) As Short = New Short(1, 31) {}

    ''' <summary>
    ''' These four Short counters start at zero.
    ''' </summary>
    Dim dTrab As Short
    Dim dFerias As Short
    Dim dAfast As Short
    Dim dDescReal As Short
#End Region
#End Region

    ''' <summary>
    ''' The attribute makes the debugger step over this constructor by default; the constructor only
    ''' calls InitializeComponents after the field initializers have run.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

End Class
