#Region "Imports"
Imports System.Management
#End Region

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class f77Rais2018AvPrj
    Inherits VBLibrary.VB6Form

#Region "Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer
    Public opIndTeletrabalho As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opIndTrabParcial As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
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
    Public opProjAvP As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
#End Region

#Region "Declaração de Variáveis"

    Dim oRais As oRais
    Dim oRaisTrab As oRaisTrab
    ''' <summary>
    ''' One As clause covers every name in the list, so all four are ADODB.Recordset, not only the
    ''' last. Each is Nothing until a recordset is assigned.
    ''' </summary>
    Dim dset, dsetvt, dsetrat, dsetrai As ADODB.Recordset
    Dim filial_ant As Short
    ''' <summary>
    ''' Arrays declared without bounds, here and below, are Nothing until ReDim, so reading Length,
    ''' UBound or an element before that throws.
    ''' </summary>
    Dim vtTpPess() As Object
    ''' <summary>
    ''' Typed Object, so it accepts any value and starts as Nothing. Operations on it, such as date
    ''' comparisons, bind at run time and fail there rather than at compile time.
    ''' </summary>
    Dim dtInicio As Object
    Dim DtFinal As Object
    Dim RsFun As Short

    Dim vrCodGrupo As Short

    ''' <summary>
    ''' Cells never written are Nothing, and VB's = treats Nothing as equal to "", so an unset cell
    ''' compares as the one-filial flag.
    ''' </summary>
    Dim vtPrFil(,) As String 'Flags de Impressão. ("N", "S", ""): Nao, Varias Filiais, Uma Filial 
    Dim vtFil() As Short

    Dim vr_Tp1_Tot As Integer '1- Ifs Publicas Federais - Administração direta; 1.1 Fundações Autárqunicas Federais; 1.2- Poder Legislativo Federal;
    Dim vr_Tp2_Tot As Integer '2.1- Tribunais de Contas dos Estados e MUnM; 2.2 Ministério Público dos Estados e MUnM;

    Dim mesAdt13 As Short
    Dim mes13Sal As Short

    ''' <summary>
    ''' These amounts are Double: 0.1 + 0.2 gives 0.30000000000000004, so totals built by repeated
    ''' addition need rounding before comparison or fixed-decimal output.
    ''' </summary>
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

    ''' <summary>
    ''' Object-typed like dtInicio, so nothing at compile time checks that a date is stored here.
    ''' </summary>
    Dim dtSaida As Object
    Dim dtEntrada As Object

    Dim vrNrSeq As Integer
    Dim vrRegDisq As Integer
    Dim ArqMagto As Short

    Dim tbEmpUnif() As String
    Dim tbEmp() As String
    Dim tbFil() As Short
    Dim tbFilUni() As Short ' Tabela com o codigo da Filial Maior
    Dim salContrFF As Double

    Dim Lim5SM As Double

    '============================================================================================================================
    '=    Incialziações
    '= CGC e Cei

    '============================================================================================================================

    Dim AvisoPrevio As Double
    Dim totGerColab As Double 'Total Geral de Vinculos do Cadastro de Colaboradores 

    ''' <summary>
    ''' Short holds -32768 to 32767. Under VB's default overflow checking, a count beyond that
    ''' raises OverflowException instead of wrapping.
    ''' </summary>
    Dim iNroVincDif As Short 'Quantidade  de Vinculos com Problemas 
    Dim iNroPrefixo As Short
    Dim vtVincRais() As TD_RaisVinc

    Dim iIndEmp As Short 'Contador 
    Dim iNrEmpProc As Short 'Numero de Empresas em Processamento 

    Dim IdReg0 As Short
    Dim IdReg9 As Short

    Dim vt_RaisAfast() As TD_RaisAfast

    'prever afast legal 
    Dim iTotDiasAfast As Short
    Dim dTrab As Short 'Dia de trabalho 
    Dim dFerias As Short 'Dia de Ferias 
    Dim dAfast As Short 'Dia de Afastamento 
    Dim dDescReal As Short 'Dia do Descanso Real

#End Region
End Class
