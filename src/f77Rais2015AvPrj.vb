' Declares the state of a form built on VBLibrary.VB6Form: groups of option and command buttons,
' ADODB recordsets, dates, counters, totals and arrays, all kept at class level so the form's
' methods can share them between calls. Option Strict Off lets the Object fields be used
' late-bound, without casts.
Option Strict Off
Option Explicit On
Imports VBLibrary
Imports CRFolhaSQL80.R_Calcu_SQL
Imports CRFolhaSQL80.R_EFDTrab_SQL
Imports VB = Microsoft.VisualBasic
Imports ADODB
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f77Rais2015AvPrj
    Inherits VBLibrary.VB6Form
#Region "Windows Form Designer generated code "
    'Required by the Visual Basic Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each of these fields holds an indexed group of buttons of one kind rather than a single
    ''' control.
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
    Public opProjAvP As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
#End Region
    Dim oRais As oRais
    Dim oRaisTrab As oRaisTrab
    ''' <summary>
    ''' These ADODB recordsets are class-level fields, so each is Nothing until it is assigned.
    ''' </summary>
    Dim dset As Recordset
    Dim dsetvt As Recordset
    Dim dsetrat As Recordset
    Dim dsetrai As Recordset
    Dim filial_ant As Short
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until ReDim sizes it.
    ''' </summary>
    Dim vtTpPess() As Object
    Dim dtInicio As Object
    Dim DtFinal As Object
    Dim RsFun As Short
    Dim vrCodGrupo As Short
    Dim vtPrFil(,) As String
    Dim vtFil() As Short
    Dim vr_Tp1_Tot As Integer
    Dim vr_Tp2_Tot As Integer
    Dim mesAdt13 As Short
    Dim mes13Sal As Short
    Dim totComis As Double
    Dim vlrDiretor As Double
    Dim primMes As Short
    Dim ultMes As Short
    ''' <summary>
    ''' With one As clause at the end of the list, all three names are Double; the same holds for
    ''' the Short and Object lists below.
    ''' </summary>
    Dim salContr, tot13Sal, totAdt13 As Double
    Dim NroFil, UltTipo, tpEmpInc As Short
    Dim dtSaida, dtEntrada As Object
    Dim vrNrSeq As Integer
    Dim vrRegDisq As Integer
    Dim ArqMagto As Short

    Dim tbEmpUnif() As String
    Dim tbEmp() As String
    Dim tbFil() As Short
    Dim tbFilUni() As Short

    'Geraçao Cod_Lanc
    Dim salContrFF As Double
    Dim Lim5SM As Double

    'Inscrição
    Dim AvisoPrevio As Double
    Dim totGerColab As Double

    Dim iNroVincDif As Short
    Dim iNroPrefixo As Short
    Dim vtVincRais() As TD_RaisVinc

    Dim iIndEmp As Short
    Dim iNrEmpProc As Short

    Dim IdReg0 As Short
    Dim IdReg9 As Short

    Dim vt_RaisAfast() As TD_RaisAfast
    Dim iTotDiasAfast As Short

    ''' <summary>
    ''' These are Short fields, so each day count must stay within -32768 to 32767.
    ''' </summary>
    Dim dTrab As Short
    Dim dFerias As Short
    Dim dAfast As Short
    Dim dDescReal As Short
End Class
