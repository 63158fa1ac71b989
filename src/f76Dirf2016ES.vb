Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlTypes
Imports VBLibrary
Imports VBLibrary.FuncoesGlobais
Imports System.Management
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class f76Dirf2016ES
    Inherits VBLibrary.VB6Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These control arrays are filled in InitializeComponents only after InitializeComponent has
    ''' created the individual _NNN buttons. Until then they are Nothing.
    ''' </summary>
    Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' This array holds only cmdPLst_004, passed as its single element, so the suffix does not give
    ''' its position.
    ''' </summary>
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opSitDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' The buttons are passed in the order _008, _000, _001, _002, _003, _004. The _008 button
    ''' comes first and each of the others sits one place after its suffix.
    ''' </summary>
    Public opNatDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' The buttons are passed in reverse suffix order: _002, _001, _000.
    ''' </summary>
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' The buttons are passed as _003, _001, _000. There is no _002 button in this group.
    ''' </summary>
    Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' The buttons are passed as _001 then _000.
    ''' </summary>
    Public opRegRec As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

    ''' <summary>
    ''' These helpers are created with every form instance, before the constructor body runs.
    ''' </summary>
    Dim oCmDialog As New VBLibrary.VB6CommonDialog
    Dim dsethea As ADODB.Recordset
    Dim dsetdet As ADODB.Recordset
    Dim oDrf As New oDirf2011
    Dim oDrfOcor As New oDirfOcorrencia
    Dim oDrfDet As New o77DirfDetalhe

    ''' <summary>
    ''' Both bounds are inclusive: rows 0 to 14 and columns 0 to 260 give 15 × 261 = 3,915 Doubles,
    ''' the same shape as vtDirfGlo.
    ''' </summary>
    Dim vtDirfAux(14, 260) As Double 'Novo Tipo W59 DIRF 2016 (manter xFFFFFFFF)
    Dim vrCodGrupo As Short
    Dim vrCodPessoa As Integer
    Dim Sql As String = ""
    ''' <summary>
    ''' Typed Object, so these dates start as Nothing and comparisons on them are resolved late
    ''' under Option Strict Off.
    ''' </summary>
    Dim dtInicio As Object
    Dim DtFinal As Object

    ''' <summary>
    ''' This array has no bounds until it is ReDim'd. Before that it is Nothing, and UBound on it
    ''' raises an error.
    ''' </summary>
    Dim vtDedDep() As Double

    ''' <summary>
    ''' Rows 0 to 13 and columns 0 to 260 give 14 × 261 = 3,654 Doubles.
    ''' </summary>
    Dim vtDirf(13, 260) As Double      '1 para 12 referentes aos meses de janeiro
    ' a dezembro ,              13 para 13. salario e 14 para recisao

    'vtdirfGlo(14, 260) é matriz que acumula anualmente os dados de diversas
    'filiais. Principalmente, acumular os dados relativos ao processamento
    'unificado (singular e Coletivo). Usada para gerar declaracao única para
    ' o Processamento Unificado.

    Dim vtDirfGlo(14, 260) As Double      '1 para 12 referentes aos meses de janeiro
    'a dezembro ,     13 para 13. salario e 14 para recisao

    '   vtdirfGlo(14, 48) Acumula no décimo terceiro salário, recisao  e férias,
    ' como não há como discriminar mês. Por isto os valores não são registrados
    'acumulados mensalmente de janeiro a dezembro. deve migrar para vtdirfGlo(15,zero)

    Dim lgOcorr As Short

    Dim filialAnt As Short
    ''' <summary>
    ''' Strings here start as "" rather than Nothing, so concatenation, Len and Trim work on them
    ''' before the first assignment.
    ''' </summary>
    Dim codRetAnt As String = ""
    Dim codPesAnt As Integer
    Dim mesAnt As Short
    Dim filialAtu As Short
    Dim filialCGCCompleto As String = ""
    Dim identifAnt As String = ""
    Dim nomeAnt As String = ""
    Dim identifAtu As String = ""
    Dim matrExtAnt As Integer
    ''' <summary>
    ''' These are unallocated until ReDim. With Option Strict Off, their Object elements are late
    ''' bound.
    ''' </summary>
    Dim vtRegRec() As Object
    Dim vtSitEst() As Object

    Dim vr_Tp2_Tot As Integer 'RC003341

    'VAR PARA GRAVAR EM TB_DIRF971 (DirfAux)

    Dim filial_ant As Short
    Dim cdret_ant As String = ""
    Dim cgcDecl As String = ""
    Dim dddTelefResp As String = ""
    Dim nroTelefResp As String = ""
    Dim nrofaxResp As String = ""
    Dim CPFMask As String = ""
    Dim CPFFormat As String = ""
    Dim filial_resp As String = ""
    Dim cgcResp As String = ""
    Dim rua As String = ""
    Dim numero As String = ""
    Dim complem As String = ""
    Dim bairro As String = ""
    Dim cep As String = ""
    Dim cidade As String = ""
    Dim estado As String = ""
    Dim dddtelef As String = ""
    Dim Telefone As String = ""
    Dim Fax As String = ""
    Dim vrNrSeq As Integer
    Dim vrRegDisq As Integer

    '=== Variavel para Informar ao Usuario quantitativo de linhas de registro
    '   Atualizada com totalização de -Filial/Empresa/Cont.Ent.ou Grupo Fil ===
    Dim ArqMagto As Short

    ''' <summary>
    ''' Each record structure is paired with a text field that starts empty.
    ''' </summary>
    Dim RegDirf01 As TD_Dirf012010
    Dim RegDirf01Tx As String = ""

    Dim RegDirf02 As TD_Dirf022010
    Dim RegDirf02Tx As String = ""

    Dim RegDirf03 As TD_Dirf032010
    Dim RegDirf03Tx As String = ""

    Dim RegDirf99 As TD_Dirf992010
    Dim RegDirf99Tx As String = ""

    ''' <summary>
    ''' The bounds give 3 rows by 13 columns, so months 1 to 12 index directly and column 0 is left
    ''' over.
    ''' </summary>
    Dim vtDedINSS(2, 12) As Double
    Dim DedTotINSS As Double
    Dim DedParcINSS As Double
    Dim RendSal As Double
    Dim RendFer As Double
    Dim RendPL As Double
    Dim mesAntSal As Short 'Para Obter o ultimo mes do Ano anterior
    Dim mesAntFer As Short 'Para Obter o ultimo mes do Ano anterior
    Dim mesAntPL As Short  'Para Obter o ultimo mes do Ano anterior
    Dim mesAntSalDD As Short 'Para Obter o ultimo mes do Ano anterior
    Dim mesAntFerDD As Short 'Para Obter o ultimo mes do Ano anterior
    Dim mesAntPLDD As Short  'Para Obter o ultimo mes do Ano anterior
    Dim mes13SalDD As Short  'Para Obter o ultimo mes do Ano anterior
    Dim iMesBE As Short

    'Processamento Unificado
    Dim sCodEmpUnif As String = "" 'codigo empresa principal
    ''' <summary>
    ''' These arrays also stay Nothing until sized, so guard any loop over them.
    ''' </summary>
    Dim tbEmpUnif() As String 'lista de empresas de processamento unificado
    Dim tbEmp() As String
    Dim tbFil() As Short
    Dim tbFilUni() As Short
    Dim sTpEmpresa As String = "" 'P-principal, S-secundaria
    Dim sListaEmp As String = "" 'retorno do SP_LISTA_EMP
    Dim sCodEmp As String = ""
    Dim iIndEmp As Short
    Dim iNrEmpProc As Short 'Limite Maximo de Empresas Secundarias em 1 Proc.Unific. - com Singular do Dom.

    Dim nomeFilial As String = ""
    Dim tipoFilial As String = ""
    Dim cpfRespCNPJ As String = ""
    Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios

    'Variaveis para armazenar Reduções das parcelas de decimo terceiro
    Dim vRedSL As Double
    Dim vRedAcSL As Double
    Dim vRendAntSL As Double
    Dim vRedFer As Double
    Dim vRedAcFer As Double
    Dim vRendAntFer As Double
    Dim vRedPL As Double
    Dim vRedAcPL As Double
    Dim vRendAntPL As Double
    Dim vRed13 As Double
    Dim vRedAc13 As Double
    Dim vRendAnt13 As Double
    Dim vRedExt As Double 'Extemporâneo
    Dim sDenomOutrRend As String = ""

    Dim TotRendIsentos As Double
    ''' <summary>
    ''' This array is unallocated until ReDim, so an empty list and an unsized array must be told
    ''' apart before taking UBound.
    ''' </summary>
    Dim vtRegBenef() As TD_RegBenef  'Cadastrou Crontole de Beneficiarios
    Dim sExSG108 As String = ""
    Dim iIdSubGrupo As Short
    Dim NROLINHAERRO As Integer

    ''' <summary>
    ''' The constructor goes through the InitializeComponents override, so the control arrays are
    ''' built right after the designer controls exist.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opGrupo = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_000, opGrupo_001})
        cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004})
        opSitDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitDecl_000, opSitDecl_001, opSitDecl_002, opSitDecl_003})
        opNatDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opNatDecl_008, opNatDecl_000, opNatDecl_001, opNatDecl_002, opNatDecl_003, opNatDecl_004})
        opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_000, opTpProc_001})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
        opSitEst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_003, opSitEst_001, opSitEst_000})
        opRegRec = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegRec_001, opRegRec_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even when components.Dispose throws.
        Try
            ' components stays Nothing when nothing was added to it. When disposing is False, the
            ' managed components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
