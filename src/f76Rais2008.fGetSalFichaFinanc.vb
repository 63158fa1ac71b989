' Looks up the contractual salary and job code for the employee row currently in dsetrat,
' searching financial record headers whose validity starts between dtInicio and pdtFimPesq. The
' results go into the shared fields salContrFF and cargoFF, which the caller reads after the call.
' In unified processing the filter covers every company and branch pair that tbFilUni maps to the
' row's branch. A return of True means the row cannot be processed: either the branch is not a
' unifying one, or the error handler gave up.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports CR77Lib
Imports CR77LibLogin.HSIS
Partial Friend Class f76Rais2008
	Inherits VBLibrary.VB6Form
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
	Public WithEvents Label27 As VBLibrary.VB6Label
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
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents lblEspelho As VBLibrary.VB6Label
	Public WithEvents ShpEspelho As VBLibrary.VB6Shape
	Public WithEvents Shape3 As VBLibrary.VB6Shape
	''' <summary>
	''' Returns False both when a header is found and when none is, so callers can tell the two
	''' apart only through salContrFF and cargoFF.
	''' </summary>
	Private Function fGetSalFichaFinanc(ByRef pdtFimPesq As Object) As Short
		'pesquisa O SAL._CONTRATUAL NAS FICHAS FINANC DURANTE A VIGENCIA DO SAL_CONTRAT.
		Dim dsetfih As ADODB.Recordset
		On Error GoTo Erro_fGetSalFichaFinanc
		' Resetting first means a miss leaves zero and an empty code rather than the previous
		' employee's values.
		salContrFF = 0
		cargoFF = ""
		Sql = "SELECT fihCodCargo, fihSalario"
		Sql = Sql & " FROM FICHAFINANC_HEADER"
		'fihCodPessoa=rat.codpessoa E fihCodEmpresa=rat.codempresa e fihNroFilial=rat.nrofilial
		Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value
		If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			' Doubling single quotes keeps the company code intact inside the SQL string literal.
			Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
			Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
		Else
			'PROCESSAMENTO UNIFICADO
			'OBTEM NRO.FILIAIS UNIFICADAS
			Dim CodEmp, b As Short
            ' b counts matching pairs: the first opens the grouped "AND ((" clause and later ones
            ' append OR groups, for example AND ((fihCodEmpresa='A' AND fihNroFilial=1) OR
            ' (fihCodEmpresa='B' AND fihNroFilial=2)).
            b = 0
            For CodEmp = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(CodEmp) = dsetrat.Fields("ratNroFilial").Value Then
                    b = b + 1
                    If b = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(CodEmp), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(CodEmp) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(CodEmp), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(CodEmp) & ")"
                    End If
                End If
            Next CodEmp
			'VERIFICA SE FILIAL CONSTA COMO UNIFICADORA CASO SEJA PROCESSAMENTO UNIFICADO
			If b = 0 Then
				' For origin "H" the message also points the user to the movement histories.
				If VB.Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
					VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "RAIS")
				Else
					VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "RAIS")
				End If
				' Jumping to LbFim skips the query, so nothing is executed for a branch with no
				' unified pairs.
				fGetSalFichaFinanc = True
                GoTo LbFim
            End If
            ' Closes the outer parenthesis, which was opened only because b is at least 1 here.
            Sql = Sql & ")"
		End If
		' BETWEEN includes both ends, and CR_FormatData formats each date for the connected
		' database.
		Sql = Sql & " AND fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(pdtFimPesq, HSIS.BDClasse)
		' With descending order the first row is the latest validity start, and ties go to the
		' latest payment date.
		Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC"
        dsetfih = HSIS.BDConexao.Execute(Sql)
		If dsetfih.EOF Then
			fGetSalFichaFinanc = False
		Else
			' Only the first row is read, which is the most recent header.
			salContrFF = oLib.CR_fFormataValor(dsetfih.Fields("fihSalario").Value)
			cargoFF = dsetfih.Fields("fihCodCargo").Value
			fGetSalFichaFinanc = False
		End If

LbFim:
		' Cleanup runs on every exit, including after the error handler's Resume LbFim; Sql is
		' cleared because it is shared.
		If Not dsetfih Is Nothing Then dsetfih.Close()
		dsetfih = Nothing
		Sql = ""
        Exit Function
Erro_fGetSalFichaFinanc:
		' A handler result of 4 retries the failing statement and 5 continues after it; any other
		' result returns True and goes to cleanup.
		Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Ficha Financ. - Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGetSalFichaFinanc = True
        Resume LbFim
	End Function
End Class
