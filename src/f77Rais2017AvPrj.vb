' Declares the state of a designer-generated partial form derived from VB6Form: public control
' arrays of option and command buttons, plus private recordsets, arrays, Object-typed values, and
' Short, Integer and Double counters and totals.
Imports VBLibrary

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f77Rais2017AvPrj
    Inherits VB6Form

    'Required by the Visual Basic Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each control array groups same-named buttons so code picks a button by index; being Public,
    ''' the arrays are reachable from outside the form.
    ''' </summary>
    Public opIndTeletrabalho As VB6ControlArray(Of VB6OptionButton)
    Public opIndTrabParcial As VB6ControlArray(Of VB6OptionButton)
    Public cmdPLst As VB6ControlArray(Of VB6CommandButton)
    Public opGrupo As VB6ControlArray(Of VB6OptionButton)
    Public opSindical As VB6ControlArray(Of VB6OptionButton)
    Public opTpProc As VB6ControlArray(Of VB6OptionButton)
    Public opAgrupColab As VB6ControlArray(Of VB6OptionButton)
    Public opPartPAT As VB6ControlArray(Of VB6OptionButton)
    Public opTpPess As VB6ControlArray(Of VB6OptionButton)
    Public opMgDest As VB6ControlArray(Of VB6OptionButton)
    Public opRaisRetif As VB6ControlArray(Of VB6OptionButton)
    Public opSitEst As VB6ControlArray(Of VB6OptionButton)
    Public opProjAvP As VB6ControlArray(Of VB6OptionButton)

	''' <summary>
	''' Dim at class level makes these fields Private to the form.
	''' </summary>
	Dim oRais          As oRais
	Dim oRaisTrab      As oRaisTrab

    Dim dset          As ADODB.Recordset
	Dim dsetvt        As ADODB.Recordset
	Dim dsetrat       As ADODB.Recordset
	Dim dsetrai       As ADODB.Recordset
	Dim filial_ant    As Short
	''' <summary>
	''' Declared without bounds, these arrays hold nothing until a ReDim sizes them; vtPrFil has two
	''' dimensions.
	''' </summary>
	Dim vtTpPess()    As Object
	''' <summary>
	''' Typed as Object, these accept any value, not only dates, and start as Nothing.
	''' </summary>
	Dim dtInicio      As Object
	Dim DtFinal       As Object
	''' <summary>
	''' Short fields are 16-bit, so values past 32,767 overflow.
	''' </summary>
	Dim RsFun         As Short
	Dim vrCodGrupo    As Short
	Dim vtPrFil(,)    As String
	Dim vtFil()       As Short
	''' <summary>
	''' These totals are 32-bit Integer, unlike the Short counters around them.
	''' </summary>
	Dim vr_Tp1_Tot    As Integer
	Dim vr_Tp2_Tot    As Integer
	Dim mesAdt13      As Short
	Dim mes13Sal      As Short
	Dim totComis      As Double
	Dim vlrDiretor    As Double
	Dim primMes       As Short
	Dim ultMes        As Short
	Dim salContr      As Double
	Dim tot13Sal      As Double
	Dim totAdt13      As Double
	Dim NroFil        As Short
	Dim UltTipo       As Short
	Dim tpEmpInc      As Short
	Dim dtSaida       As Object
	Dim dtEntrada     As Object
	Dim vrNrSeq       As Integer
	Dim vrRegDisq     As Integer
	Dim ArqMagto      As Short

	Dim tbEmpUnif()   As String
	Dim tbEmp()       As String
	Dim tbFil()       As Short
	Dim tbFilUni()    As Short
	Dim salContrFF    As Double
	Dim Lim5SM        As Double
	Dim AvisoPrevio   As Double
	Dim totGerColab   As Double
	Dim iNroVincDif   As Short
	Dim iNroPrefixo   As Short
	''' <summary>
	''' Arrays of TD_RaisVinc and TD_RaisAfast elements, likewise unsized until a ReDim.
	''' </summary>
	Dim vtVincRais()  As TD_RaisVinc
	Dim iIndEmp       As Short
	Dim iNrEmpProc    As Short
	Dim IdReg0 As Short
	Dim IdReg9 As Short
    Dim vt_RaisAfast() As TD_RaisAfast
	Dim iTotDiasAfast As Short
	Dim dTrab         As Short
	Dim dFerias       As Short
	Dim dAfast        As Short
	Dim dDescReal     As Short
End Class
