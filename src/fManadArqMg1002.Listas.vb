' Declares the form's controls and loads three code lists from the database into form-level
' arrays: receipt codes from CODRECEB, person-type codes from TIPO_PESSOA and labour codes from
' MAOOBRA. Each loader resets its array, reads its table in key order and appends one code per
' row, then closes the recordset at L0. Errors go to CR77Lib.oErr.CR_TrataErros, whose return
' value picks retry, skip or an early jump to the cleanup. The loaders share no state with each
' other, so they can run in any order.
Option Strict Off
Option Explicit On

Friend Partial Class fManadArqMg1002
	Inherits VBLibrary.VB6Form
	
	Public WithEvents txGrpCtb As VBLibrary.VB6TextBox
	Public WithEvents txTpPlano As VBLibrary.VB6TextBox
	Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents txNroResp As VBLibrary.VB6TextBox
	Public WithEvents cmdInicResp As VBLibrary.VB6CommandButton
	Public WithEvents cmdInclResp As VBLibrary.VB6CommandButton
	Public WithEvents cmdProximo As VBLibrary.VB6CommandButton
	Public WithEvents cmdAnterior As VBLibrary.VB6CommandButton
	Public WithEvents txFax As VBLibrary.VB6TextBox
	Public WithEvents Frame10 As VBLibrary.VB6Frame
	Public WithEvents Label22 As VBLibrary.VB6Label
	Public WithEvents Label15 As VBLibrary.VB6Label
	Public WithEvents txCargo As VBLibrary.VB6TextBox
	Public WithEvents txNomeResp As VBLibrary.VB6TextBox
	Public WithEvents txEmailResp As VBLibrary.VB6TextBox
	Public WithEvents txTelefone As VBLibrary.VB6TextBox
	Public WithEvents txeCGC As VBLibrary.VB6MaskEdBox
	Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
	Public WithEvents Label13 As VBLibrary.VB6Label
	Public WithEvents Label2 As VBLibrary.VB6Label
	Public WithEvents Label5 As VBLibrary.VB6Label
	Public WithEvents lbCGC As VBLibrary.VB6Label
	Public WithEvents Label14 As VBLibrary.VB6Label
	Public WithEvents Label11 As VBLibrary.VB6Label
	Public WithEvents Label1 As VBLibrary.VB6Label
	Public WithEvents Label16 As VBLibrary.VB6Label
	Public WithEvents SSTab1_TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents fraOpt As VBLibrary.VB6Frame
	Public WithEvents Frame14 As VBLibrary.VB6Frame
	Public WithEvents chkRubricaTpPessoa As VBLibrary.VB6CheckBox
	Public WithEvents chkCtaCtblK300 As VBLibrary.VB6CheckBox
	Public WithEvents chkSelTipoPessoa As VBLibrary.VB6CheckBox
	Public WithEvents chkRubricaCodReceb As VBLibrary.VB6CheckBox
	Public WithEvents chkRubricaMDO As VBLibrary.VB6CheckBox
	Public WithEvents chkLotacTomador As VBLibrary.VB6CheckBox
	Public WithEvents Frame12 As VBLibrary.VB6Frame
	Public WithEvents Label27 As VBLibrary.VB6Label
	Public WithEvents Label26 As VBLibrary.VB6Label
	Public WithEvents Label25 As VBLibrary.VB6Label
	Public WithEvents Label24 As VBLibrary.VB6Label
	Public WithEvents Label23 As VBLibrary.VB6Label
	Public WithEvents Label20 As VBLibrary.VB6Label
	Public WithEvents Label18 As VBLibrary.VB6Label
	Public WithEvents Label19 As VBLibrary.VB6Label
	Public WithEvents cmdGeraArquivo As VBLibrary.VB6CommandButton
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents txeDataInicio As VBLibrary.VB6MaskEdBox
	Public WithEvents txeDtFimServ As VBLibrary.VB6MaskEdBox
	Public WithEvents txeDtIniServ As VBLibrary.VB6MaskEdBox
	Public WithEvents chkAlternativa As VBLibrary.VB6CheckBox
	
	Private Sub sCarregaTpCodReceb()
		
		Dim wssql As String = ""
		Dim rsTpCodReceb As ADODB.Recordset
		' wCont is a Short, so the row count cannot pass 32767; a longer table raises an overflow
		' that lands in the handler at L1.
		Dim wCont As Short
		
		On Error GoTo L1
		
		' Index 0 is left unused and codes start at index 1, so the upper bound ends equal to the
		' row count; an empty table leaves only element 0.
		ReDim vtTpCodReceb(0)
		wCont = 0
		
		wssql = "SELECT * FROM CODRECEB" & " ORDER BY cadCodDetAssunto"
		
		rsTpCodReceb = CR77LibLogin.HSIS.BDConexao.Execute(wssql, , 0)
		If rsTpCodReceb.EOF = False Then
			Do While rsTpCodReceb.EOF = False
				wCont = wCont + 1
				' With three rows, wCont goes 1, 2, 3 and each ReDim Preserve grows the array by
				' one slot while keeping the codes already stored.
				ReDim Preserve vtTpCodReceb(wCont)
				vtTpCodReceb(wCont) = rsTpCodReceb.Fields("cadCodDetAssunto").Value
				rsTpCodReceb.MoveNext()
			Loop 
		End If
		
L0: 
		' If Execute itself failed, the recordset was never assigned, so this check keeps Close
		' from being called on Nothing when the handler falls through to L0.
		If (Not rsTpCodReceb Is Nothing) Then
			rsTpCodReceb.Close()
		End If
		rsTpCodReceb = Nothing
		
		wssql = ""
		Exit Sub
		
L1: 
		' A return of 4 re-runs the statement that raised the error and 5 continues after it; any
		' other value goes to L0, so the recordset is still closed.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Cód. Recebimento")
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		Resume L0
		
	End Sub
	
	Private Sub sCarregaTpPessoa()
		
		Dim wssql As String = ""
		Dim rsTpPessoa As ADODB.Recordset
		Dim wCont As Short
		
		On Error GoTo L1
		
		' Same pattern as the receipt-code loader: vtTpPessoa ends holding tppCodTipoPessoa values
		' at indexes 1 to n, in ascending order.
		ReDim vtTpPessoa(0)
		wCont = 0
		
		wssql = "SELECT * FROM TIPO_PESSOA" & " ORDER BY tppCodTipoPessoa"
		
		rsTpPessoa = CR77LibLogin.HSIS.BDConexao.Execute(wssql, , 0)
		If rsTpPessoa.EOF = False Then
			Do While rsTpPessoa.EOF = False
				wCont = wCont + 1
				ReDim Preserve vtTpPessoa(wCont)
				vtTpPessoa(wCont) = rsTpPessoa.Fields("tppCodTipoPessoa").Value
				rsTpPessoa.MoveNext()
			Loop 
		End If
		
L0: 
		If (Not rsTpPessoa Is Nothing) Then
			rsTpPessoa.Close()
		End If
		rsTpPessoa = Nothing
		
		wssql = ""
		Exit Sub
		
L1: 
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Cód. Tipo Pessoa")
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		' Jumping to L0 keeps any codes appended before the error, so the array may hold only part
		' of the table.
		Resume L0
		
	End Sub
	
	Private Sub sCarregaTpMDO()
		
		Dim wssql As String = ""
		Dim rsTpMDO As ADODB.Recordset
		Dim wCont As Short
		
		On Error GoTo L1
		
		ReDim vtTpMDO(0)
		wCont = 0
		
		' MAOOBRA is sorted and read by cadCodDetAssunto, the same column used for CODRECEB, so
		' vtTpMDO holds those keys from index 1 upward.
		wssql = "SELECT * FROM MAOOBRA" & " ORDER BY cadCodDetAssunto"
		
		rsTpMDO = CR77LibLogin.HSIS.BDConexao.Execute(wssql, , 0)
		If rsTpMDO.EOF = False Then
			Do While rsTpMDO.EOF = False
				wCont = wCont + 1
				ReDim Preserve vtTpMDO(wCont)
				vtTpMDO(wCont) = rsTpMDO.Fields("cadCodDetAssunto").Value
				rsTpMDO.MoveNext()
			Loop 
		End If
		
L0: 
		If (Not rsTpMDO Is Nothing) Then
			rsTpMDO.Close()
		End If
		rsTpMDO = Nothing
		
		wssql = ""
		Exit Sub
		
L1: 
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Cód. MDO")
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		Resume L0
		
	End Sub
End Class
