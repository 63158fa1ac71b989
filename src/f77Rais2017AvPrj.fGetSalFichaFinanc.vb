' Looks up an employee's contractual salary and job code in the financial-record header table and
' leaves them in the shared fields salContrFF and cargoFF for the rest of the report generation.
' The employee and branch come from the current row of dsetrat. The search window runs from
' dtInicio to the date the caller passes in. In unified processing, the company filter is built
' from the parallel arrays tbEmp, tbFil and tbFilUni. The return value is False when the query
' runs, whether or not a row is found, and True when the branch is not a unifier or the error
' handler gives up.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class f77Rais2017AvPrj
	Inherits VBLibrary.VB6Form
	
	Public WithEvents txEndRua As VBLibrary.VB6TextBox
	Public WithEvents frTpPess As VBLibrary.VB6Frame
	Public WithEvents txEmailResp As VBLibrary.VB6TextBox
	Public WithEvents txNomeResp As VBLibrary.VB6TextBox
	Public WithEvents txeCodMunIBGE As VBLibrary.VB6MaskEdBox
	Public WithEvents txeEndCep As VBLibrary.VB6MaskEdBox
	Public WithEvents frCNPJ As VBLibrary.VB6Frame
	Public WithEvents txeCGC As VBLibrary.VB6MaskEdBox
	Public WithEvents lbCGC As VBLibrary.VB6Label
	Public WithEvents frCei As VBLibrary.VB6Frame
	Public WithEvents txeCEI As VBLibrary.VB6MaskEdBox
	Public WithEvents Label18 As VBLibrary.VB6Label
	Public WithEvents frCPF As VBLibrary.VB6Frame
	Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
	Public WithEvents Label5 As VBLibrary.VB6Label
	Public WithEvents txeCpfRespEntrega As VBLibrary.VB6MaskEdBox
	Public WithEvents txeDtNascResp As VBLibrary.VB6MaskEdBox
	Public WithEvents Label28 As VBLibrary.VB6Label
	Public WithEvents Label26 As VBLibrary.VB6Label
	Public WithEvents Label20 As VBLibrary.VB6Label
	Public WithEvents Label19 As VBLibrary.VB6Label
	Public WithEvents Label10 As VBLibrary.VB6Label
	Public WithEvents Label17 As VBLibrary.VB6Label
	Public WithEvents Label16 As VBLibrary.VB6Label
	Public WithEvents Label15 As VBLibrary.VB6Label
	Public WithEvents Label14 As VBLibrary.VB6Label
	Public WithEvents Label13 As VBLibrary.VB6Label
	Public WithEvents Label9 As VBLibrary.VB6Label
	Public WithEvents Label7 As VBLibrary.VB6Label
	Public WithEvents Label2 As VBLibrary.VB6Label
	Public WithEvents Label1 As VBLibrary.VB6Label
	Public WithEvents Label11 As VBLibrary.VB6Label
	Public WithEvents Picture1 As VBLibrary.VB6PictureBox
	Public WithEvents lblTitulo As VBLibrary.VB6Label
	Public WithEvents Label96 As VBLibrary.VB6Label
	Public WithEvents PL1 As CRPLst80.PL
	Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
	Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
	Public WithEvents cmdGeraRAIS As VBLibrary.VB6CommandButton
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents Frame2 As VBLibrary.VB6Frame
	Public WithEvents Label27 As VBLibrary.VB6Label
	Public WithEvents Frame11 As VBLibrary.VB6Frame
	Public WithEvents Label30 As VBLibrary.VB6Label
	Public WithEvents Label29 As VBLibrary.VB6Label
	Public WithEvents ShpEspelho As VBLibrary.VB6Shape
	Public WithEvents Shape3 As VBLibrary.VB6Shape
	
	'Fazer Leitura Ficha Financ. : 2002/07/24
	
	Private Function fGetSalFichaFinanc(ByRef pdtFimPesq As Object) As Short
		
		On Error GoTo L2
		Dim ErrNum As Short
		Dim rst As ADODB.Recordset
		
		' The outputs are cleared first, so when no record is found the caller sees a zero salary
		' and an empty job code rather than values left over from the previous employee.
		salContrFF = 0
		cargoFF = ""
		
		Sql = "SELECT fihCodCargo, fihSalario"
		Sql = Sql & " FROM FICHAFINANC_HEADER"
		Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value
		' When unified processing is off, only the current company code and the branch of the
		' current row are searched.
		If chkProcUnif.Value = 0 Then 
			Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
		Else
			Dim i As Short
			Dim iFil As Short
			iFil = 0
			' The arrays are read in parallel from index 1 up to the upper bound of tbEmp. Every
			' position whose tbFilUni entry equals the current branch adds one company/branch
			' pair. For example, matches at positions 1 and 3 give " AND ((emp1 pair) OR (emp3
			' pair)", and the final ")" closes it.
			For i = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp, 1)
				If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
					iFil = iFil + 1
					If iFil = 1 Then
						Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'" & " AND fihNroFilial=" & tbFil(i) & ")"
					Else
						Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'" & " AND fihNroFilial=" & tbFil(i) & ")"
					End If
				End If
			Next 
			' No matching pair means the branch is not set up as a unifier. The message text
			' differs for rows whose origin is "H".
			If iFil = 0 Then 
				If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
					VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
				Else
					VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
				End If
				' Jumping to L1 skips the query. rst is still Nothing here, so the cleanup does
				' not call Close.
				fGetSalFichaFinanc = True
				GoTo L1
			Else
				Sql = Sql & ")"
			End If
		End If
		' Both dates are formatted for the connected database class. The ordering puts the latest
		' validity date first, with the latest payment date breaking ties, so the first row is the
		' most recent record.
		Sql = Sql & " AND fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(CStr(pdtFimPesq), CR77LibLogin.HSIS.BDClasse)
		Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC"

		rst = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
		If rst.EOF Then
			fGetSalFichaFinanc = False
		Else
			' Only the first row is read, and it is the most recent record in the date window.
			salContrFF = CR77Lib.oLib.CR_fFormataValor(rst.Fields("fihSalario").Value)
			cargoFF = rst.Fields("fihCodCargo").Value
			fGetSalFichaFinanc = False
		End If
L1: 
		If Not rst Is Nothing Then
			rst.Close()
		End If
		rst = Nothing
		
		' Sql appears to be a shared variable, so it is cleared after use.
		Sql = ""
		
		Exit Function

L2: 
		' The error handler reports the branch and external registration number. Code 4 retries
		' the failing statement and code 5 continues with the next one.
		ErrNum = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Ficha Financ. - Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
		Select Case ErrNum
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		' Any other code marks the call as failed and still runs the recordset cleanup at L1.
		fGetSalFichaFinanc = True
		Resume L1
		
	End Function
End Class
