Imports VBLibrary

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f77ComprovRendimentosRRA2013
    Inherits VB6Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Filled in InitializeComponents from the separately declared buttons. It stays Nothing until
	''' then, and a new opGrupo_ button must be added to that list too.
	''' </summary>
	Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	''' <summary>
	''' Listed in InitializeComponents as cmdPLst_004, cmdPLst_001, cmdPLst_000, which is not the
	''' order of the name suffixes.
	''' </summary>
	Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
	Public opOrdem As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	''' <summary>
	''' opTpProc, opIdFilial, opIndRet, opBenImp and opAbrang are listed in InitializeComponents
	''' from the highest suffix down, while opGrupo and opOrdem go upward.
	''' </summary>
	Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opIdFilial As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opIndRet As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opBenImp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opAbrang As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public WithEvents opGrupo_000 As VBLibrary.VB6OptionButton
	Public WithEvents opGrupo_001 As VBLibrary.VB6OptionButton
	Public WithEvents cmdPLst_004 As VBLibrary.VB6CommandButton
	Public WithEvents opOrdem_000 As VBLibrary.VB6OptionButton
	Public WithEvents opOrdem_001 As VBLibrary.VB6OptionButton
	Public WithEvents opOrdem_002 As VBLibrary.VB6OptionButton
	Public WithEvents opOrdem_003 As VBLibrary.VB6OptionButton
	Public WithEvents opOrdem_004 As VBLibrary.VB6OptionButton
	Public WithEvents opTpProc_001 As VBLibrary.VB6OptionButton
	Public WithEvents opTpProc_000 As VBLibrary.VB6OptionButton
	Public WithEvents opIdFilial_002 As VBLibrary.VB6OptionButton
	Public WithEvents opIdFilial_001 As VBLibrary.VB6OptionButton
	Public WithEvents opIdFilial_000 As VBLibrary.VB6OptionButton
	Public WithEvents cmdPLst_001 As VBLibrary.VB6CommandButton
	Public WithEvents opIndRet_001 As VBLibrary.VB6OptionButton
	Public WithEvents opIndRet_000 As VBLibrary.VB6OptionButton
	Public WithEvents opBenImp_001 As VBLibrary.VB6OptionButton
	Public WithEvents opBenImp_000 As VBLibrary.VB6OptionButton
	Public WithEvents opAbrang_003 As VBLibrary.VB6OptionButton
	Public WithEvents cmdPLst_000 As VBLibrary.VB6CommandButton
	Public WithEvents opAbrang_002 As VBLibrary.VB6OptionButton
	Public WithEvents opAbrang_001 As VBLibrary.VB6OptionButton
	Public WithEvents opAbrang_000 As VBLibrary.VB6OptionButton

	Dim oCRndPago As oCompRendPagos 'Objeto COM para Ler Rel. de Rendimentos Pagos
	Dim oCRndPagoRRA As o77ComprRendPagRRA 'Objeto COM para Ler Rel. de Rendimentos Pagos
	Dim oCRndOcor As oCompRendOcor 'Objeto COM para Ler Rel. de Rendimentos Pagos
	Dim dsethea As ADODB.Recordset 'Recordset de Colaboradores a processar
	Dim dsetdet As ADODB.Recordset 'Recordset de SSlarios
	Dim dsetgsg As ADODB.Recordset 'Recordset de tabela GSilarios
	Dim dsetdep As ADODB.Recordset 'Recordset de Depend
	''' <summary>
	''' The bound is an upper limit, so this holds ten entries, 0 to 9; vtCprRRAAux has the same
	''' shape.
	''' </summary>
	Dim vtCprRRA(9) As TD_CprRRA 'Vetor Principal de Rendimentos
	Dim vtCprRRAAux(9) As TD_CprRRA 'Vetor Auxiliar de Rendimentos
	Dim vrCodGrupo As Short 'Guarda Codigo do Grupo da C&aacute;lculos
	Dim vrCodPessoa As Integer 'Guarda Codigo da Pessoa do Colaborador
	Dim Sql As String = "" 'Guarda sentencia SQL
	''' <summary>
	''' Object rather than Date, so it stays Nothing until assigned and is used late bound, as is
	''' DtFinal.
	''' </summary>
	Dim dtInicio As Object 'Guarda Data de Inicio do Relatorio
	Dim DtFinal As Object 'Guarda Data de Final do Relatorio
	''' <summary>
	''' Declared with no size, so it is Nothing until a ReDim; vtRegBenef is the same.
	''' </summary>
	Dim vtDedDep() As Double 'Vetor auxiliar de dedu&ccedil;&otilde;es/dependencia
	''' <summary>
	''' Both bounds are upper limits: 9 rows by 121 columns, 1089 values. vtCprGlo and vtCprGloAux
	''' share this shape.
	''' </summary>
	Dim vtCprRd(8, 120) As Double 'Vetor auxiliar de dedu&ccedil;&otilde;es/dependencia
	Dim vtCprGlo(8, 120) As Double 'Vetor auxiliar de dedu&ccedil;&otilde;es/dependencia
	Dim vtCprGloAux(8, 120) As Double 'Vetor auxiliar de dedu&ccedil;&otilde;es/dependencia
	''' <summary>
	''' All four are Double, since one As covers the whole list.
	''' </summary>
	Dim vlTotDed, vlDepend, vlTotDedPL, vlDependPL As Double 'Totais de dedu&ccedil;&otilde;es e de Dependentes
	Dim lgOcorr As Short
	Dim filialAnt As Short 'Vari&aacute;veis para auxilio na troca de totais de Filial
	Dim codRetAnt As String = ""
	Dim codPesAnt As Integer 'Vari&aacute;veis para auxilio na troca de totais de Pessoa
	Dim cpfAnt As String = "" 'Vari&aacute;veis para auxilio na troca de totais de Pessoa
	Dim nomeAnt As String = "" 'Vari&aacute;veis para auxilio na troca de totais de Pessoa
	Dim vrDescrRetIR As String = ""
	''' <summary>
	''' All eight are Short, as are iIndEmp and iNrEmpProc, so each holds at most 32767.
	''' </summary>
	Dim mesAnt, mesAntSal, mesAntFer, mesAntPL, mesAntSalDD, mesAntFerDD, mesAntPLDD, mes13SalDD As Short 'Atributos do M&ecirc;s Anterior Sal&aacute;rio
	Dim iMesBE As Short 'M&ecirc;s em que o colaborador iniciou no m&ecirc;s corrente
	''' <summary>
	''' 3 rows by 13 columns, so months 1 to 12 can be used as the column index as they are.
	''' </summary>
	Dim vtDedINSS(2, 12) As Double 'M&ecirc;s corrente Sal&aacute;rio
	Dim DedTotINSS, DedParcINSS As Double
	Dim RendSal, RendFer, RendPL As Double
	Dim cgcResp As String = "" 'CPF/CNPJ do Respons&aacute;vel
	Dim rua As String = "" 'Rua do Respons&aacute;vel
	Dim numero As String = "" 'Numero da Rua
	Dim complem As String = "" 'Complemento do Numero da Rua
	Dim bairro As String = "" 'Bairro do Respons&aacute;vel
	Dim cidade As String = "" 'Cidade do Respons&aacute;vel
	Dim estado As String = "" 'Estado do Respons&aacute;vel
    Dim sListaEmp As String = ""
    Dim sCodEmp As String = ""
    Dim iIndEmp, iNrEmpProc As Short
    Dim cpfAtu As String = ""
    ''' <summary>
    ''' Created along with the form, so this one instance lasts for the life of the form.
    ''' </summary>
    Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios
    Dim vRedSL, vRedAcSL, vRendAntSL As Double 'v079364
    Dim vRedFer, vRedAcFer, vRendAntFer As Double
    Dim vRedPL, vRedAcPL, vRendAntPL As Double
    Dim vRed13, vRedAc13, vRendAnt13 As Double
    Dim vRedExt, Ded13S As Double
    Dim dsetpsa As ADODB.Recordset 'Recordset de tabela PSilarios
    Dim sDenomOutrRend As String = ""
    Dim TotRendIsentos As Double
    Dim vtRegBenef() As TD_RegBenef 'Vetor das Determinações judiciais
    Dim iNroBenPLS As Short 'Nro.de ocorr.tipo 319-11 do Planos de Saúde
    Dim sExSG108 As String = ""

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponents
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
		MyBase.ObjectIsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent
		opGrupo = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_000, opGrupo_001})
		cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004, cmdPLst_001, cmdPLst_000})
		opOrdem = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opOrdem_000, opOrdem_001, opOrdem_002, opOrdem_003, opOrdem_004})
		opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_001, opTpProc_000})
		opIdFilial = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opIdFilial_002, opIdFilial_001, opIdFilial_000})
		opIndRet = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opIndRet_001, opIndRet_000})
		opBenImp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opBenImp_001, opBenImp_000})
		opAbrang = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAbrang_003, opAbrang_002, opAbrang_001, opAbrang_000})
		MyBase.ObjectIsInitializing = False
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Finally makes MyBase.Dispose run even if components.Dispose throws.
		Try
			' components is Nothing when the designer added no components.
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
End Class
