' Builds the pipe-delimited K050 (worker) and K100 (lotação) records from the current row of
' dsethd and saves each through oMan, and manages a few form controls. Both generators share the
' vrNrSeq counter, which gives each saved record its NroSequencia, and the totals TtRegK050,
' TtRegK100 and TtRegBlK, which grow only after a successful save. Both return 0 on success and -1
' when saving fails or the error handler gives up. The two checkbox handlers together enable
' frRub650 only when chkProcRub650 is checked and chkInclAux is not 1, and clear txProv and txDesc
' in every other case.
Imports VBLibrary.VB6Methods

Partial Friend Class fManadArqMg
	Inherits VBLibrary.VB6Form
	
	Private Function fGeraRegK050() As Short
		On Error GoTo erro
		
		Dim CodParamAux As String
		CodParamAux = ""
		
		' Every field is blanked first so that a null column or a failed lookup leaves an empty
		' field instead of the previous worker's value.
		RegK050.REG.Value = ""
		RegK050.CNPJ.Value = ""
		RegK050.DT_ATUALIZ.Value = ""
		RegK050.COD_REG_TRAB = ""
		RegK050.CPF.Value = ""
		RegK050.NIT.Value = ""
		RegK050.COD_CATEG.Value = ""
		RegK050.NOME_TRAB = ""
		RegK050.DT_NASC.Value = ""
		RegK050.DT_ADMISSAO.Value = ""
		RegK050.DT_DEMISSAO.Value = ""
		RegK050.IND_VINC.Value = ""
		RegK050.TIPO_ATO_NOM.Value = ""
		RegK050.NM_ATO_NOM = ""
		RegK050.DT_ATO_NOM.Value = ""
		
		' Each K050 takes the next sequence number before it is saved.
		vrNrSeq = vrNrSeq + 1
		RegK050.REG.Value = "K050"
		
		If Not IsDBNull(dsethd.Fields.Item("filCGCCompleto").Value) Then
			' Pads the CNPJ to 14 digits with leading zeros, so a 13-digit value gains one leading
			' zero.
			RegK050.CNPJ.Value = Format6(dsethd.Fields.Item("filCGCCompleto").Value, "00000000000000", 0, 0)
		End If
		
		' Builds the date as day, month and year with no separators, padding day and month to two
		' digits: day 7 and month 3 give "0703" followed by the year.
		RegK050.DT_ATUALIZ.Value = Format6(Day(dsethd.Fields.Item("fihDtInicVigencia").Value), "0#", 0, 0) & Format6(Month(dsethd.Fields.Item("fihDtInicVigencia").Value), "0#", 0, 0) & Format6(Year(dsethd.Fields.Item("fihDtInicVigencia").Value), "000#", 0, 0)
		
		'Verifica se gera pela matricula na empresa ou pela matricula no externo da ficha historica
		If opRegEmp(0).Value Then
			' Unlike the other columns, this one is not checked for null.
			RegK050.COD_REG_TRAB = dsethd.Fields.Item("fihCodPessoa").Value
		Else
			RegK050.COD_REG_TRAB = dsethd.Fields.Item("fihNroMatrExterno").Value
		End If
		
		If Not IsDBNull(dsethd.Fields.Item("pfiCPFNumeroDigito").Value) Then
			RegK050.CPF.Value = Format6(dsethd.Fields.Item("pfiCPFNumeroDigito").Value, "00000000000", 0, 0)
		End If
		
		If Not IsDBNull(dsethd.Fields.Item("pfiPISNumeroDigito").Value) Then
			RegK050.NIT.Value = Format6(dsethd.Fields.Item("pfiPISNumeroDigito").Value, "00000000000", 0, 0)
		End If
		
		' Pads categ to two digits, so 1 becomes "01".
		RegK050.COD_CATEG.Value = Format6(categ, "00", 0, 0)
		
		If Not IsDBNull(dsethd.Fields.Item("pesNomeExtenso").Value) Then
			RegK050.NOME_TRAB = dsethd.Fields.Item("pesNomeExtenso").Value
		End If
		
		RegK050.DT_NASC.Value = Format6(Day(dsethd.Fields.Item("pfiDataNascim").Value), "0#", 0, 0) & Format6(Month(dsethd.Fields.Item("pfiDataNascim").Value), "0#", 0, 0) & Format6(Year(dsethd.Fields.Item("pfiDataNascim").Value), "000#", 0, 0)
		RegK050.DT_ADMISSAO.Value = Format6(Day(dsethd.Fields.Item("pfuDtInicioContrato").Value), "0#", 0, 0) & Format6(Month(dsethd.Fields.Item("pfuDtInicioContrato").Value), "0#", 0, 0) & Format6(Year(dsethd.Fields.Item("pfuDtInicioContrato").Value), "000#", 0, 0)
		
		' An empty dataResc means there is no termination, so DT_DEMISSAO stays blank.
		If dataResc <> "" Then
			' Formats dataResc as dd/mm/yyyy before splitting it into day, month and year in the
			' same layout as the other dates.
			RegK050.DT_DEMISSAO.Value = Format6(Day(Format6(dataResc, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & Format6(Month(Format6(dataResc, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & Format6(Year(Format6(dataResc, "dd/mm/yyyy", 0, 0)), "000#", 0, 0)
		End If
		
		' Global parameters 40 to 43 each hold the code of a user field. When a code is numeric,
		' that field is read for the person, and its value is copied only if it is non-zero or
		' non-empty. Otherwise the record field stays blank.
		CodParamAux = CR77Lib.oModObj.CR_fGetParamGlobal(40)
		
		If IsNumeric6(Trim(CodParamAux)) Then
			If oEstCUs.BuscaValorCmpUsr(dsethd.Fields.Item("fihCodPessoa").Value, Val(Trim(CodParamAux))) Then
				If oEstCUs.VcuValorInt <> 0 Then
					RegK050.IND_VINC.Value = oEstCUs.VcuValorInt
				End If
			End If
		End If
		
		CodParamAux = CR77Lib.oModObj.CR_fGetParamGlobal(41)
		
		If IsNumeric6(Trim(CodParamAux)) Then
			If oEstCUs.BuscaValorCmpUsr(dsethd.Fields.Item("fihCodPessoa").Value, Val(Trim(CodParamAux))) Then
				If oEstCUs.VcuValorInt <> 0 Then
					RegK050.TIPO_ATO_NOM.Value = oEstCUs.VcuValorInt
				End If
			End If
		End If
		
		CodParamAux = CR77Lib.oModObj.CR_fGetParamGlobal(42)
		
		If IsNumeric6(Trim(CodParamAux)) Then
			If oEstCUs.BuscaValorCmpUsr(dsethd.Fields.Item("fihCodPessoa").Value, Val(Trim(CodParamAux))) Then
				If oEstCUs.VcuString <> "" Then
					RegK050.NM_ATO_NOM = Trim(oEstCUs.VcuString)
				End If
			End If
		End If
		
		CodParamAux = CR77Lib.oModObj.CR_fGetParamGlobal(43)
		
		If IsNumeric6(Trim(CodParamAux)) Then
			If oEstCUs.BuscaValorCmpUsr(dsethd.Fields.Item("fihCodPessoa").Value, Val(Trim(CodParamAux))) Then
				If oEstCUs.VcuData <> "" Then
					' Day and month are padded to two digits as in the other dates, but the year
					' uses the "0#" mask here.
					RegK050.DT_ATO_NOM.Value = Format6(Day(Format6(oEstCUs.VcuData, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & Format6(Month(Format6(oEstCUs.VcuData, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & Format6(Year(Format6(oEstCUs.VcuData, "dd/mm/yyyy", 0, 0)), "0#", 0, 0)
				End If
			End If
		End If
		
		
		' Joins the 15 fields with "|" in a fixed order. Empty fields still get their delimiters,
		' so every field keeps its position.
		RegK050x = RegK050.REG.Value & "|" & RegK050.CNPJ.Value & "|" & RegK050.DT_ATUALIZ.Value & "|" & RegK050.COD_REG_TRAB & "|" & RegK050.CPF.Value & "|" & RegK050.NIT.Value
		RegK050x = RegK050x & "|" & RegK050.COD_CATEG.Value & "|" & RegK050.NOME_TRAB & "|" & RegK050.DT_NASC.Value & "|" & RegK050.DT_ADMISSAO.Value & "|" & RegK050.DT_DEMISSAO.Value
		RegK050x = RegK050x & "|" & RegK050.IND_VINC.Value & "|" & RegK050.TIPO_ATO_NOM.Value & "|" & RegK050.NM_ATO_NOM & "|" & RegK050.DT_ATO_NOM.Value
		
		With oMan
			.CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
			.ChavePrincipal = "K050"
			.NroSequencia = vrNrSeq
			.ChaveAux1 = "1"
			.ChaveAux2 = "1"
			.ChaveAux3 = "1"
			.ChaveAux4 = "3"
			.RegParte1 = RegK050x
			' A true Retorno means the save failed. The function returns -1 before the totals
			' change, so the totals count only saved records.
			.Salva(1)
			If .Retorno Then
				fGeraRegK050 = -1
				Exit Function
			End If
		End With
		TtRegK050 = TtRegK050 + 1
		TtRegBlK = TtRegBlK + 1
		fGeraRegK050 = 0
		Exit Function
		
erro: 
		' A result of 4 retries the failing statement and 5 continues after it. Any other result
		' falls through and returns -1.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração MANAD Reg. K050")
			Case 4
				Resume 
			Case 5
				Resume Next
			Case Else
		End Select
		fGeraRegK050 = -1
	End Function
	
	''' <summary>
	''' Builds and saves a K100 record for the current row's lotação, skipping it when a key is
	''' missing or when BuscaLotac returns true.
	''' </summary>
	Private Function fGeraRegK100() As Short
		On Error GoTo erro
		
		
		RegK100.REG.Value = ""
		RegK100.COD_LTC = ""
		RegK100.CNPJ.Value = ""
		RegK100.DESC_LTC = ""
		
		RegK100.REG.Value = "K100"
		
		If Not IsDBNull(dsethd.Fields.Item("fihCodLotacao").Value) Then
			RegK100.COD_LTC = dsethd.Fields.Item("fihCodLotacao").Value
		End If
		
		If Not IsDBNull(dsethd.Fields.Item("filCGCCompleto").Value) Then
			RegK100.CNPJ.Value = Format6(dsethd.Fields.Item("filCGCCompleto").Value, "00000000000000", 0, 0)
		End If
		
		If Not IsDBNull(dsethd.Fields.Item("lotDenominacao").Value) Then
			RegK100.DESC_LTC = dsethd.Fields.Item("lotDenominacao").Value
		End If
		
		RegK100x = RegK100.REG.Value & "|" & RegK100.COD_LTC & "|" & RegK100.CNPJ.Value & "|" & RegK100.DESC_LTC
		
		' A missing lotação code or CNPJ is not an error: the function returns 0 without using a
		' sequence number.
		If RegK100.COD_LTC = "" Or RegK100.CNPJ.Value = "" Then
			fGeraRegK100 = 0
			Exit Function
		End If
		
		' The number is taken before the lookup and given back when the record is not saved, so
		' saved records stay numbered consecutively.
		vrNrSeq = vrNrSeq + 1
		
		With oMan
			.CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
			.ChavePrincipal = "K100"
			.NroSequencia = vrNrSeq
			.ChaveAux1 = RegK100.COD_LTC
			.ChaveAux2 = RegK100.CNPJ.Value
			.ChaveAux3 = "1"
			.ChaveAux4 = "3"
			.RegParte1 = RegK100x
			' The keys and record text are set on oMan before BuscaLotac is called. The record is
			' saved only when BuscaLotac returns false.
			If Not .BuscaLotac() Then
				.Salva(1)
				If .Retorno Then
					fGeraRegK100 = -1
					Exit Function
				End If
				TtRegK100 = TtRegK100 + 1
				TtRegBlK = TtRegBlK + 1
			Else
				vrNrSeq = vrNrSeq - 1
			End If
		End With
		
		fGeraRegK100 = 0
		
		Exit Function
		
erro: 
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração MANAD Reg. K100")
			Case 4
				Resume 
			Case 5
				Resume Next
			Case Else
		End Select
		fGeraRegK100 = -1
	End Function
	
	
	
	Private Sub chkProcRub650_Click() Handles chkProcRub650.Click
		'se processa a rubrica 650, diligencia os campos para digitar a descricao
		'e o codigo previdenciario para identificação das rubricas a processar
		
		If chkProcRub650.Value = 0 Then
			txProv.Text = ""
			txDesc.Text = ""
			frRub650.Enabled = False
			Exit Sub
		End If
		
		' Repeats the chkInclAux_Click rule, so the panel ends in the same state whichever
		' checkbox was clicked last.
		If chkInclAux.Value = 1 Then
			txProv.Text = ""
			txDesc.Text = ""
			frRub650.Enabled = False
			Exit Sub
		End If
		
		frRub650.Enabled = True
	End Sub
	
	Private Sub chkInclAux_Click() Handles chkInclAux.Click
		'se o segmento aux for igual a 1 (Nao)
		'nao desbloqueia o pannel e zera conteudos
		If chkInclAux.Value = 1 Then
			txProv.Text = ""
			txDesc.Text = ""
			frRub650.Enabled = False
			Exit Sub
		End If
		
		' Mirrors chkProcRub650_Click: the panel is enabled only when both conditions allow it.
		If chkProcRub650.Value = 0 Then
			txProv.Text = ""
			txDesc.Text = ""
			frRub650.Enabled = False
			Exit Sub
		End If
		
		frRub650.Enabled = True
	End Sub
	
	Private Sub cmdDesmTodos_Click() Handles cmdDesmTodos.Click
		Dim i As Short
		
		'Desmarcando todos os itens no ListBox
		For i = 0 To lstTpFol.ListCount - 1
			' With an empty list the loop does not run.
			lstTpFol.Selected(i) = False
		Next 
	End Sub
End Class
