Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports System.Data.Common
Imports System.Data.SqlClient
Imports CRCnxMgr80.basCnx
Imports CREmpMgr80.basEmp
Imports CRSql80.basSql
Imports CRErro80.basErro
Imports CRResMgr80.basResMgr
Imports CRLibFAD80.basLibFAD
Imports CRAudit80.basAudit
Imports CRToolBar80.ScrollBar
Imports CRSegMgr80.basSeg
Imports CRLib80.basLib
Imports CRPLst80
Imports System.Drawing.Imaging
Imports CRLgnMgr80.basLgnMgr
Imports CRCfgMgr80.basCfgMgr

Partial Class f77Rais2015
    Inherits VB6Form

    ''' <summary>
    ''' These fields are Public and WithEvents, so other parts of this partial class can attach
    ''' handlers with Handles clauses. Assigning a new instance to a field moves those handlers from
    ''' the old control to the new one.
    ''' </summary>
    Public WithEvents Picture1 As VB6PictureBox
    Public WithEvents lblTitulo As VB6Label
    Public WithEvents Label96 As VB6Label
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents cmdRelEsp As VB6CommandButton
    Public WithEvents CMDialog1_old As VB6CommonDialog
    Public WithEvents cmdGeraRAIS As VB6CommandButton
    Public WithEvents SSTab1 As VB6SSTab
    ''' <summary>
    ''' The order of these declarations does not put a control on a tab page. Each control's parent
    ''' container is set where it is added to a Controls collection.
    ''' </summary>
    Public WithEvents SSTab1_TabPage0 As Windows.Forms.TabPage
    Public WithEvents Frame12 As VB6Frame
    Public WithEvents txDenomGrupo As VB6TextBox
    Public WithEvents cmdPLst_004 As VB6CommandButton
    Public WithEvents opGrupo_001 As VB6OptionButton
    Public WithEvents opGrupo_000 As VB6OptionButton
    Public WithEvents Frame9 As VB6Frame
    Public WithEvents opTpProc_001 As VB6OptionButton
    Public WithEvents opTpProc_000 As VB6OptionButton
    Public WithEvents chkGlobal As VB6CheckBox
    Public WithEvents Frame7 As VB6Frame
    Public WithEvents txVal As VB6TextBox
    Public WithEvents Label22 As VB6Label
    Public WithEvents Label21 As VB6Label
    Public WithEvents Frame6 As VB6Frame
    Public WithEvents opPartPAT_001 As VB6OptionButton
    Public WithEvents opPartPAT_000 As VB6OptionButton
    Public WithEvents Label23 As VB6Label
    Public WithEvents Frame4 As VB6Frame
    Public WithEvents txCreaRetif As VB6TextBox
    Public WithEvents opRaisRetif_000 As VB6OptionButton
    Public WithEvents opRaisRetif_001 As VB6OptionButton
    Public WithEvents txeDtRetif As VB6MaskEdBox
    Public WithEvents Label25 As VB6Label
    Public WithEvents Label4 As VB6Label
    Public WithEvents Frame5 As VB6Frame
    Public WithEvents opSitEst_000 As VB6OptionButton
    Public WithEvents opSitEst_001 As VB6OptionButton
    Public WithEvents chkProcUnif As VB6CheckBox
    Public WithEvents txeAnoRef As VB6MaskEdBox
    Public WithEvents Label3 As VB6Label
    Public WithEvents Shape1 As VB6Shape
    Public WithEvents SSTab1_TabPage1 As Windows.Forms.TabPage
    Public WithEvents Frame10 As VB6Frame
    Public WithEvents opSindical_001 As VB6OptionButton
    Public WithEvents opSindical_000 As VB6OptionButton
    Public WithEvents Frame8 As VB6Frame
    Public WithEvents opAgrupColab_001 As VB6OptionButton
    Public WithEvents opAgrupColab_000 As VB6OptionButton
    Public WithEvents cmdPLst_000 As VB6CommandButton
    Public WithEvents txRacaCor As VB6TextBox
    Public WithEvents Frame3 As VB6Frame
    Public WithEvents opMgDest_000 As VB6OptionButton
    Public WithEvents opMgDest_001 As VB6OptionButton
    Public WithEvents opMgDest_002 As VB6OptionButton
    Public WithEvents Frame1 As VB6Frame
    Public WithEvents lstTpPes As VB6ListBox
    Public WithEvents txeDtGeracao As VB6MaskEdBox
    Public WithEvents Label24 As VB6Label
    Public WithEvents Shape4 As VB6Shape
    Public WithEvents Label8 As VB6Label
    Public WithEvents Label12 As VB6Label
    Public WithEvents lblRacaCor As VB6Label
    Public WithEvents Label6 As VB6Label
    Public WithEvents SSTab1_TabPage2 As Windows.Forms.TabPage
    Public WithEvents txTelefone As VB6TextBox
    Public WithEvents txEndEstado As VB6TextBox
End Class
