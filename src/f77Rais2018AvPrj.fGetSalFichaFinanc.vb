' Looks up the latest contractual salary and job code from financial-record headers for the person
' on the current dsetrat row, within the period from dtInicio to the given end date. It restricts
' the search to the current company and branch, or to every company/branch pair mapped to the same
' unifying branch. Results go into the shared fields salContrFF and cargoFF. The return value is
' True only when the branch is missing from the unification table or when the error handler gives
' up.
Imports VBLibrary

Partial Friend Class f77Rais2018AvPrj
	Inherits VB6Form

	Public WithEvents Label19 As VB6Label
	Public WithEvents Label20 As VB6Label
	Public WithEvents Label26 As VB6Label
	Public WithEvents Label28 As VB6Label
	Public WithEvents frCPF As VB6Frame
	Public WithEvents txeCPF As VB6MaskEdBox
	Public WithEvents Label5 As VB6Label
	Public WithEvents frCAEPF As VB6Frame
	Public WithEvents txeCAEPF As VB6MaskEdBox
	Public WithEvents Label14 As VB6Label
	Public WithEvents frCNPJ As VB6Frame
	Public WithEvents txeCGC As VB6MaskEdBox
	Public WithEvents lbCGC As VB6Label
	Public WithEvents frCei As VB6Frame
	Public WithEvents txeCEI As VB6MaskEdBox
	Public WithEvents Label18 As VB6Label
	Public WithEvents txeDtNascResp As VB6MaskEdBox
	Public WithEvents txeCpfRespEntrega As VB6MaskEdBox
	Public WithEvents txeEndCep As VB6MaskEdBox
	Public WithEvents txeCodMunIBGE As VB6MaskEdBox
	Public WithEvents txNomeResp As VB6TextBox
	Public WithEvents txEmailResp As VB6TextBox
	Public WithEvents frTpPess As VB6Frame
	Public WithEvents txEndRua As VB6TextBox
	Public WithEvents txEndNumero As VB6TextBox
	Public WithEvents txEndComplem As VB6TextBox
	Public WithEvents txEndBairro As VB6TextBox
	Public WithEvents txEndCidade As VB6TextBox
	Public WithEvents txEndEstado As VB6TextBox
	Public WithEvents txTelefone As VB6TextBox
	Public WithEvents Picture1 As VB6PictureBox
	Public WithEvents lblTitulo As VB6Label
	Public WithEvents Label96 As VB6Label
	Public WithEvents PL1 As CRPLst80.PL
	Public WithEvents cmdRelEsp As VB6CommandButton
	Public WithEvents CMDialog1_old As VB6CommonDialog
	Public WithEvents cmdGeraRAIS As VB6CommandButton
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents Frame2 As VB6Frame
	Public WithEvents Label27 As VB6Label
	Public WithEvents Frame11 As VB6Frame
	Public WithEvents Label30 As VB6Label
	Public WithEvents Label29 As VB6Label

	''' <summary>
	''' A False return covers both found and not found, so callers read salContrFF and cargoFF
	''' afterwards rather than relying on the result.
	''' </summary>
	Private Function fGetSalFichaFinanc(ByRef pdtFimPesq As Object) As Short
		On Error GoTo Trata_Erro

		Dim dsetFicha As ADODB.Recordset
		Dim i, nAchou As Short

		' Reset first so that a search with no match leaves zero and an empty code instead of the
		' previous person's values.
		salContrFF = 0
		cargoFF = ""

		Sql = "SELECT fihCodCargo, fihSalario"
		Sql = Sql & " FROM FICHAFINANC_HEADER"
		Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value

		' When unified processing is off, the filter is only the current company code and the
		' row's branch.
		If chkProcUnif.Value = 0 Then
			Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
		Else
			nAchou = 0
			For i = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)

				If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then

					nAchou = nAchou + 1
					If nAchou = 1 Then
						Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
						Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
					Else
						Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
						Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
					End If
				End If
			Next
			' With no match the outer parenthesis was never opened, so the function warns the user
			' and returns True without querying. The message wording depends on whether ratOrigem
			' is "H".
			If nAchou = 0 Then
				If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
					VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
				Else
					VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
				End If
				fGetSalFichaFinanc = True
				GoTo Exit_Function
			End If
			Sql = Sql & ")"
		End If

		Sql = Sql & " AND fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(CStr(pdtFimPesq), CR77LibLogin.HSIS.BDClasse)
		' Sorting by newest start date, then newest payment date, makes the first row the latest
		' record in the window.
		Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC"
		dsetFicha = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		If dsetFicha.EOF = True Then
			fGetSalFichaFinanc = False
		Else
			' Only the first row is read.
			salContrFF = CR77Lib.oLib.CR_fFormataValor(dsetFicha.Fields("fihSalario").Value)
			cargoFF = dsetFicha.Fields("fihCodCargo").Value
			fGetSalFichaFinanc = False
		End If

Exit_Function:
		' The recordset may still be Nothing if an error happened before Execute, and it is closed
		' only when its State is 1 (open).
		If Not dsetFicha Is Nothing Then
			If dsetFicha.State = 1 Then dsetFicha.Close()
		End If
		dsetFicha = Nothing
		Sql = ""

		Exit Function
Trata_Erro:
		' A result of 4 retries the failing statement and 5 skips it. Any other result ends the
		' function returning True.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Ficha Financ. - Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGetSalFichaFinanc = True
		Resume Exit_Function

	End Function
End Class
