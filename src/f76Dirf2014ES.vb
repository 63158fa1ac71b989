' Windows form partial class that declares the form's fields and groups its individual option
' buttons and one command button into indexed control arrays. The constructor runs
' InitializeComponents, which calls InitializeComponent and then builds each array from the button
' fields. That work is bracketed by the base class's ObjectIsInitializing flag. Dispose releases
' the components container before handing off to the base form.
Option Strict Off
Option Explicit On

Imports VBLibrary
Imports VBLibrary.FuncoesVB
Imports VBLibrary.VB6

Imports ADODB
Imports RotAnu.SQL.RotinaSQL
Imports RotAnu.SQL.FuncoesSQL

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2014ES
    Inherits VBLibrary.VB6Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each array is built only in InitializeComponents, so these stay Nothing until the
    ''' constructor has run.
    ''' </summary>
    Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opSitDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opNatDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opRegRec As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Declared WithEvents, so handlers can attach to these four buttons individually as well as
    ''' through the opSitDecl array.
    ''' </summary>
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

    Private oCmDialog As New VBLibrary.VB6CommonDialog
    ''' <summary>
    ''' In VB.NET the shared As clause gives both names the Recordset type.
    ''' </summary>
    Private dsethea, dsetdet As Recordset

    Private oDrf As New oDirf2011
    Private oDrfOcor As New oDirfOcorrencia

    ''' <summary>
    ''' VB array bounds are inclusive, so (14, 40) allocates 15 by 41 Doubles, one row more than
    ''' vtDirf.
    ''' </summary>
    Private vtDirfAux(14, 40) As Double
    Private vrCodGrupo As Short 'Matr 23678 em 050412 - tratar Filial No Grupo
    ' .Matr 30755 CPF do servidor
    Private vrCodPessoa As Integer
    ''' <summary>
    ''' A class-level Dim is Private, so this string is a form field like the others.
    ''' </summary>
    Dim Sql As String = "" 'Matr 30755 CPF do servidor
    ''' <summary>
    ''' Typed Object, so both dates are late-bound under Option Strict Off.
    ''' </summary>
    Private dtInicio, DtFinal As Object
    Private vtDedDep() As Double
    ''' <summary>
    ''' Bounds 0..13 by 0..40 give 14 by 41 Doubles.
    ''' </summary>
    Private vtDirf(13, 40) As Double
    Private vtDirfGlo(14, 40) As Double
    Private lgOcorr As Short
    Private filialAnt As Short
    Private codRetAnt As String = ""
    Private codPesAnt As Integer
    Private mesAnt As Short
    Private filialAtu As Short
    Private filialCGCCompleto As String = ""
    Private identifAnt As String = ""
    Private nomeAnt As String = ""
    Private identifAtu As String = ""
    Private matrExtAnt As Integer
    Private vtRegRec() As Object
    Private vtSitEst() As Object
    Private vr_Tp2_Tot As Integer
    Private filial_ant As Short
    Private cdret_ant As String = ""
    Private cgcDecl As String = ""
    Private dddTelefResp As String = ""
    Private nroTelefResp As String = ""
    Private nrofaxResp As String = ""
    Private CPFMask As String = ""
    Private CPFFormat As String = ""
    Private filial_resp As String = ""
    Private cgcResp As String = ""
    Private rua As String = ""
    Private numero As String = ""
    Private complem As String = ""
    Private bairro As String = ""
    Private cep As String = ""
    Private cidade As String = ""
    Private estado As String = ""
    Private dddtelef As String = ""
    Private Telefone As String = ""
    Private Fax As String = ""
    Private vrNrSeq As Integer
    Private vrRegDisq As Integer
    Private ArqMagto As Short
    Private RegDirf01 As TD_Dirf012010
    Private RegDirf01Tx As String = ""
    Private RegDirf02 As TD_Dirf022010
    Private RegDirf02Tx As String = ""
    Private RegDirf03 As TD_Dirf032010
    Private RegDirf03Tx As String = ""
    Private RegDirf99 As TD_Dirf992010
    Private RegDirf99Tx As String = ""
    ''' <summary>
    ''' Bounds 0..2 by 0..12 give 3 rows of 13 Doubles.
    ''' </summary>
    Private vtDedINSS(2, 12) As Double
    Private DedTotINSS As Double
    Private DedParcINSS As Double
    ''' <summary>
    ''' The single As Double applies to all three names, and likewise on the following grouped
    ''' lines.
    ''' </summary>
    Private RendSal, RendFer, RendPL As Double
    Private mesAntSal, mesAntFer, mesAntPL As Short
    Private mesAntSalDD, mesAntFerDD, mesAntPLDD As Short
    Private mes13SalDD As Short
    Private iMesBE As Short '= VL referente aos meses pré-Benefícios de Pensões, Aposentadorias, Pensões (Espólio) - específico de SC
    Private sCodEmpUnif As String = ""
    Private tbEmpUnif(), tbEmp() As String
    Private tbFil(), tbFilUni() As Short
    Private sTpEmpresa As String = ""
    Private sListaEmp As String = ""
    Private sCodEmp As String = ""
    Private iIndEmp As Short
    Private iNrEmpProc As Short
    Private nomeFilial As String = ""
    Private tipoFilial As String = ""
    Private cpfRespCNPJ As String = ""

    Private Report1 As New CRRelMgr80.CRGerenciadorRelatorios

    'Variáveis globais para a rotina de redução
    Private vRedSL, vRedAcSL, vRendAntSL As Double
    Private vRedFer, vRedAcFer, vRendAntFer As Double
    Private vRedPL, vRedAcPL, vRendAntPL As Double
    Private vRed13, vRedAc13, vRendAnt13 As Double
    Private vRedExt As Double
    'Fim

    Dim sDenomOutrRend As String = ""

    Dim TotRendIsentos As Double '= Total de rendimentos isentos (considera todos, mesmo os que não vão para o programa gerador). Uso exclusivo para as rotinas de rateio da redução para o Ministério da Saúde

    Dim vtRegBenef() As TD_RegBenef

    Dim sExSG108 As String = "" 'Indica se a empresa fez uso da SG108 em 2006(ano-base)

    ''' <summary>
    ''' The constructor only delegates to InitializeComponents, so creating the form also builds all
    ''' the control arrays.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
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

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if components.Dispose throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
