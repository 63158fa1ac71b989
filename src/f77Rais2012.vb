' Holds the form-level state of a designer-generated form derived from VB6Form: a constructor that
' builds its controls, then private fields for ADODB recordsets, four record objects, fixed-size
' accumulation tables and many string fields that start as empty text. Option Strict Off permits
' late binding on Object-typed fields such as dtInicio and dtSaida, while Option Explicit On still
' requires every variable to be declared.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports System.Management

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f77Rais2012
	Inherits VB6Form

#Region "Windows Form Designer generated code "
	''' <summary>
	''' Field initializers marked New, such as oCmDialog, oEstCUs and Reg0 through Reg9, run after
	''' MyBase.New returns and before InitializeComponents, so those objects already exist when the
	''' controls are built.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub

#End Region

        Dim oCmDialog As New VB6CommonDialog

        Dim oRais As oRais
        Dim oRaisTrab As oRaisTrab
        Dim oEstCUs As New o76EstrutExtCadastro
        ''' <summary>
        ''' In VB.NET one As clause types every name in the list, so all four are ADODB.Recordset,
        ''' and each is Nothing until assigned.
        ''' </summary>
        Dim dset, dsetvt, dsetrat, dsetrai As ADODB.Recordset
        Dim filial_ant As Short

        ''' <summary>
        ''' Arrays declared without bounds, such as this one and vtPrFil, vtFil, tbEmpUnif, tbEmp,
        ''' tbFil, tbFilUni, vtVincRais and vt_RaisAfast, are Nothing until a ReDim sizes them, and
        ''' indexing them earlier throws a NullReferenceException.
        ''' </summary>
        Dim vtTpPess() As Object
        Dim Sql As String = ""
        Dim dtInicio As Object
        Dim DtFinal As Object
        Dim RsFun As Short
        Dim vrCodGrupo As Short
        Dim vtPrFil(,) As String
        Dim vtFil() As Short
        ''' <summary>
        ''' The upper bound is inclusive, so this gives 10000 Short elements, indexes 0 through
        ''' 9999, all starting at zero.
        ''' </summary>
        Dim vtFilEx(9999) As Short
        ''' <summary>
        ''' Bounds are inclusive, so this table is 13 by 21, with indexes 0 to 12 and 0 to 20;
        ''' vtRaisGlo has the same shape.
        ''' </summary>
        Dim vtRais(12, 20) As Double
        Dim vtRaisGlo(12, 20) As Double
        Dim vr_Tp1_Tot As Integer
        Dim vr_Tp2_Tot As Integer
        Dim vrCodRAIS As String = ""
        Dim vrTipoDefic As String = ""
        ''' <summary>
        ''' Both names are Short because the single As clause covers the whole list.
        ''' </summary>
        Dim mesAdt13, mes13Sal As Short
        Dim totComis, vlrDiretor As Double
        Dim primMes, ultMes As Short
        Dim salContr, tot13Sal, totAdt13 As Double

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
        Dim vrNrSeq As Integer
        Dim vrRegDisq As Integer

        Dim ArqMagto As Short

        ''' <summary>
        ''' Each record object is created once per form instance, with True passed to its
        ''' constructor; the paired Tx strings start as empty text.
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
        ''' Each array here has 13 elements, indexes 0 through 12, and the As Short clause applies
        ''' to all three.
        ''' </summary>
        Dim vtVinc(12), vtVincDifCod(12), vtVincCodGRPS(12) As Short
        ''' <summary>
        ''' All four are String arrays of 13 elements whose entries start as Nothing, not as empty
        ''' text.
        ''' </summary>
        Dim vtVincDifInscr(12), vtVincSind(12), vtVincHor(12), vtVincTpSal(12) As String
        Dim vtVincHorDia(12) As Double

        Dim iNroVincDif, iNroPrefixo As Short
        Dim sVincAnt As String = ""
        Dim vtVincRais() As TD_RaisVinc

        Dim DDDTelefoneGrp As String = ""
        Dim NroTelefoneGrp As String = ""

        '/*campos a mais - atulizados para versão 5.5  - SEFIP out/05 */
        Dim grpNatJurid As String = ""
        Dim grpAtivEcon As String = "" '/*alterado para 7 caracteres na versão 6.9*/
        Dim grpNroProp As String = ""
        Dim grpMesDtBase As String = ""
        Dim grpPag13Sal As String = ""
        Dim grpPartPAT As String = ""
        Dim grpVinc5SM As String = ""
        Dim grpVincAc5SM As String = ""

        '/*campos para versão 6.3*/
        Dim grpPorcServProp As String = ""
        Dim grpPorcAdmCozinha As String = ""
        Dim grpPorcRefConv As String = ""
        Dim grpPorcRefTransp As String = ""
        Dim grpPorcCestaAlim As String = ""
        Dim grpPorcAlimConv As String = ""

        '/*campos para versão 6.7*/
        Dim grpIndEncer As String = ""
        Dim grpDtEncerr As String = ""
        Dim grpCNPJSindPatrContrAssoc As String = ""
        Dim gprValorSindPatrContrAssoc As String = ""
        Dim gprCNPJSindPatrContrSind As String = ""
        Dim gprValorSindPatrContrSind As String = ""
        Dim gprCNPJSindPatrContrAssist As String = ""
        Dim gprValorSindPatrContrAssist As String = ""
        Dim gprCNPJSindPatrContrConfed As String = ""
        Dim gprValorSindPatrContrConfed As String = "" 'fim versão 6.7

        Dim gprAtividade As String = "" 'versão 6.9

        Dim sListaEmp As String = ""
        Dim sCodEmp As String = ""
        Dim iIndEmp As Short
        Dim iNrEmpProc As Short

        Dim IdReg0 As Short
        Dim IdReg9 As Short

        Dim vt_RaisAfast() As TD_RaisAfast
        Dim iTotDiasAfast As Short

        ''' <summary>
        ''' Two rows by 32 columns: the first index takes 0 or 1, the second 0 through 31.
        ''' </summary>
        Dim iVetor(1, 31) As Short
        ''' <summary>
        ''' dTrab, dFerias and dAfast are all Short through the shared As clause.
        ''' </summary>
        Dim dTrab, dFerias, dAfast As Short
        Dim dDescReal As Short
End Class
