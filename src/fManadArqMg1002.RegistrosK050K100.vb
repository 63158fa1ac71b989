' Builds two pipe-delimited records, K050 for a worker and K100 for a lotação, from the current
' row of the dsethd recordset and a few form controls. Each function clears its record structure,
' fills it, joins the fields into RegK050x or RegK100x, and passes the line with its keys to oMan
' for storage. Both functions share the class counter vrNrSeq and the totals TtRegBlK, TtRegK050
' and TtRegK100. The caller must position dsethd on the wanted row first. A result of 0 means the
' record was stored or skipped, and -1 means a storage or unhandled error.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports CR77Lib
Imports CR77LibLogin
Partial Friend Class fManadArqMg1002
    Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Builds the K050 line for the worker on the current dsethd row. pPrimReg only chooses between
	''' two branches that compute DT_ATUALIZ identically.
	''' </summary>
	Private Function fGeraRegK050(ByVal pPrimReg As Short) As Short
		Dim vlParamGlobal As String = ""
		On Error GoTo L0

        ' Every field is cleared first because most are set only conditionally, so values from the
        ' previous worker must not carry over into this one.
        RegK050.REG.Value = ""
		RegK050.CNPJCEI = ""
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
		
        ' The sequence number is taken before the record is built and handed back below if oMan
        ' does not save it.
        vrNrSeq += 1
		
		RegK050.REG.Value = "K050"
		' A company type of "1" takes the CNPJ padded to 14 digits, and any other type takes the
		' CEI padded to 12. A null source leaves the field empty.
		If dsethd.Fields("empTipoEmpresa").Value = "1" Then
			If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then
				RegK050.CNPJCEI = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
			End If
		Else 
			If Not IsDBNull(dsethd.Fields("filCEINumero").Value) Then
				RegK050.CNPJCEI = VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0)
			End If
		End If
		If pPrimReg = 1 Then
			' Both dates are formatted as yyyy/mm/dd so that string comparison follows
			' chronological order. A payment in March before a validity start in May gives "01" +
			' "03" + four-digit year, which is the first day of the payment month. Otherwise the
			' result is the start date as ddmmyyyy.
			If VB6Methods.Format6(dsethd.Fields("fihDataPagto").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dsethd.Fields("fihDtInicVigencia").Value, "yyyy/mm/dd", 0, 0) Then
                RegK050.DT_ATUALIZ.Value = "01" & VB6Methods.Format6(Month(dsethd.Fields("fihDataPagto").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("fihDataPagto").Value), "000#", 0, 0)
			Else
                RegK050.DT_ATUALIZ.Value = VB6Methods.Format6(Day(dsethd.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Month(dsethd.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("fihDtInicVigencia").Value), "000#", 0, 0)
			End If
		Else 
			If VB6Methods.Format6(dsethd.Fields("fihDataPagto").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dsethd.Fields("fihDtInicVigencia").Value, "yyyy/mm/dd", 0, 0) Then
                RegK050.DT_ATUALIZ.Value = "01" & VB6Methods.Format6(Month(dsethd.Fields("fihDataPagto").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("fihDataPagto").Value), "000#", 0, 0)
			Else
                RegK050.DT_ATUALIZ.Value = VB6Methods.Format6(Day(dsethd.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Month(dsethd.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("fihDtInicVigencia").Value), "000#", 0, 0)
			End If
		End If
		
		' The first option button selects the internal person code as the worker code, and
		' otherwise the external registration number is used.
		If opRegEmp(0).Value Then
			RegK050.COD_REG_TRAB = dsethd.Fields("fihCodPessoa").Value
		Else 
			RegK050.COD_REG_TRAB = dsethd.Fields("fihNroMatrExterno").Value
		End If
		
		If Not IsDBNull(dsethd.Fields("pfiCPFNumeroDigito").Value) Then
			RegK050.CPF.Value = VB6Methods.Format6(dsethd.Fields("pfiCPFNumeroDigito").Value, "00000000000", 0, 0)
		End If
		If Not IsDBNull(dsethd.Fields("pfiPISNumeroDigito").Value) Then
			RegK050.NIT.Value = VB6Methods.Format6(dsethd.Fields("pfiPISNumeroDigito").Value, "00000000000", 0, 0)
		End If
        ' categ is padded to two digits, so 5 becomes "05". The Select statements below compare
        ' against this padded text.
        RegK050.COD_CATEG.Value = VB6Methods.Format6(categ, "00", 0, 0)
         
        If Not IsDBNull(dsethd.Fields("pesNomeExtenso").Value) Then
            RegK050.NOME_TRAB = Trim(dsethd.Fields("pesNomeExtenso").Value)
        End If
		
        RegK050.DT_NASC.Value = VB6Methods.Format6(Day(dsethd.Fields("pfiDataNascim").Value), "0#", 0, 0) & VB6Methods.Format6(Month(dsethd.Fields("pfiDataNascim").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("pfiDataNascim").Value), "000#", 0, 0)
        RegK050.DT_ADMISSAO.Value = VB6Methods.Format6(Day(dsethd.Fields("pfuDtInicioContrato").Value), "0#", 0, 0) & VB6Methods.Format6(Month(dsethd.Fields("pfuDtInicioContrato").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("pfuDtInicioContrato").Value), "000#", 0, 0)

        ' For categories 13 to 16 the admission date is replaced by eight spaces, which keeps the
        ' field width of a ddmmyyyy date.
        Select Case RegK050.COD_CATEG.Value
            Case "13", "14", "15", "16"
                RegK050.DT_ADMISSAO.Value = Space(8)
        End Select

		' An empty dataResc means no termination, so DT_DEMISSAO stays empty. Otherwise the value
		' is normalised to dd/mm/yyyy before its parts are taken.
		If dataResc <> "" Then
            RegK050.DT_DEMISSAO.Value = VB6Methods.Format6(Day(VB6Methods.Format6(dataResc, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & VB6Methods.Format6(Month(VB6Methods.Format6(dataResc, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & VB6Methods.Format6(Year(VB6Methods.Format6(dataResc, "dd/mm/yyyy", 0, 0)), "000#", 0, 0)
		End If

        Select Case RegK050.COD_CATEG.Value
            Case "13", "14", "15", "16"
                RegK050.DT_DEMISSAO.Value = Space(8)
        End Select
		' Global parameters 40 to 43 each hold the number of a user field. A non-numeric parameter
		' skips that field. If the lookup finds no value for the person, or the value is zero or
		' empty, the K050 field stays blank.
		vlParamGlobal = oModObj.CR_fGetParamGlobal(40)
		If VB6Methods.IsNumeric6(Trim(vlParamGlobal)) Then
			If oEstCUs.BuscaValorCmpUsr(dsethd.Fields("fihCodPessoa").Value, CShort(Val(Trim(vlParamGlobal)))) Then
				If oEstCUs.VcuValorInt <> 0 Then
                    RegK050.IND_VINC.Value = oEstCUs.VcuValorInt
				End If
			End If
		End If
		vlParamGlobal = oModObj.CR_fGetParamGlobal(41)
		If VB6Methods.IsNumeric6(Trim(vlParamGlobal)) Then
			If oEstCUs.BuscaValorCmpUsr(dsethd.Fields("fihCodPessoa").Value, CShort(Val(Trim(vlParamGlobal)))) Then
				If oEstCUs.VcuValorInt <> 0 Then
                    RegK050.TIPO_ATO_NOM.Value = oEstCUs.VcuValorInt
				End If
			End If
		End If
		vlParamGlobal = oModObj.CR_fGetParamGlobal(42)
		If VB6Methods.IsNumeric6(Trim(vlParamGlobal)) Then
			If oEstCUs.BuscaValorCmpUsr(dsethd.Fields("fihCodPessoa").Value, CShort(Val(Trim(vlParamGlobal)))) Then
				If oEstCUs.VcuString <> "" Then
					RegK050.NM_ATO_NOM = Trim(oEstCUs.VcuString)
				End If
			End If
		End If
		vlParamGlobal = oModObj.CR_fGetParamGlobal(43)
		If VB6Methods.IsNumeric6(Trim(vlParamGlobal)) Then
			If oEstCUs.BuscaValorCmpUsr(dsethd.Fields("fihCodPessoa").Value, CShort(Val(Trim(vlParamGlobal)))) Then
				If oEstCUs.VcuData <> "" Then
                    RegK050.DT_ATO_NOM.Value = VB6Methods.Format6(Day(VB6Methods.Format6(oEstCUs.VcuData, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & VB6Methods.Format6(Month(VB6Methods.Format6(oEstCUs.VcuData, "dd/mm/yyyy", 0, 0)), "0#", 0, 0) & VB6Methods.Format6(Year(VB6Methods.Format6(oEstCUs.VcuData, "dd/mm/yyyy", 0, 0)), "0#", 0, 0)
				End If
			End If
		End If
		
        ' Fields are joined in a fixed order, and an empty field still produces its delimiter, so
        ' every field keeps its position in the line.
        RegK050x = RegK050.REG.Value & "|" & RegK050.CNPJCEI & "|" & RegK050.DT_ATUALIZ.Value & "|" & RegK050.COD_REG_TRAB & "|" & RegK050.CPF.Value & "|" & RegK050.NIT.Value
        RegK050x = RegK050x & "|" & RegK050.COD_CATEG.Value & "|" & RegK050.NOME_TRAB & "|" & RegK050.DT_NASC.Value & "|" & RegK050.DT_ADMISSAO.Value & "|" & RegK050.DT_DEMISSAO.Value
        RegK050x = RegK050x & "|" & RegK050.IND_VINC.Value & "|" & RegK050.TIPO_ATO_NOM.Value & "|" & RegK050.NM_ATO_NOM & "|" & RegK050.DT_ATO_NOM.Value
		
		' The record is keyed by company, type "K050", sequence, CNPJ/CEI, update date and person
		' code, with ChaveAux4 fixed at "3". Both functions set these keys the same way.
		With oMan
			.CodEmpresa = HSIS.CodEmpresa
			.ChavePrincipal = "K050"
			.NroSequencia = vrNrSeq
			.ChaveAux1 = RegK050.CNPJCEI
            .ChaveAux2 = RegK050.DT_ATUALIZ.Value
            .ChaveAux3 = dsethd.Fields("fihCodPessoa").Value
            .ChaveAux4 = "3"
            .RegParte1 = RegK050x
			' If BuscaLotac returns True, the line is not saved and the sequence increment is
			' undone, so the stored numbers stay contiguous.
			If Not .BuscaLotac Then 
				.Salva(1)
				' A True Retorno after Salva is treated as failure. The counters grow only when
				' the save succeeds.
				If .Retorno Then
					Return - 1
				Else
					TtRegK050 += 1
					TtRegBlK += 1
				End If
			Else
                vrNrSeq -= 1
			End If
		End With
		
		Return 0
L0: 
		' A handler result of 4 retries the failing statement and 5 continues with the next one.
		' Any other result falls through and returns -1.
		Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K050")
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		Return - 1
	End Function
	
	
	''' <summary>
	''' Builds the K100 line for the lotação of the current dsethd row. The date is taken from the
	''' form rather than from the row.
	''' </summary>
	Private Function fGeraRegK100() As Short
		On Error GoTo L0
		
        RegK100.REG.Value = ""
        RegK100.DT_INC_ALT.Value = ""
		RegK100.COD_LTC = ""
		RegK100.CNPJCEI = ""
		RegK100.DESC_LTC = ""
		RegK100.CNPJCEITOM = ""
		
        RegK100.REG.Value = "K100"
        ' The start date typed on the form becomes ddmmyyyy here.
        RegK100.DT_INC_ALT.Value = VB6Methods.Format6(Day(txeDataInicio.Text), "00", 0, 0) & VB6Methods.Format6(Month(txeDataInicio.Text), "00", 0, 0) & VB6Methods.Format6(Year(txeDataInicio.Text), "0000", 0, 0)
		If Not IsDBNull(dsethd.Fields("fihCodLotacao").Value) Then
			RegK100.COD_LTC = Trim(dsethd.Fields("fihCodLotacao").Value)
		End If
		If dsethd.Fields("empTipoEmpresa").Value = "1" Then
			If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then
				RegK100.CNPJCEI = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
			End If
		Else 
			If Not IsDBNull(dsethd.Fields("filCEINumero").Value) Then
				RegK100.CNPJCEI = VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0)
			End If
		End If
		If Not IsDBNull(dsethd.Fields("lotDenominacao").Value) Then
			RegK100.DESC_LTC = Trim(dsethd.Fields("lotDenominacao").Value)
		End If
		' A tomador number is derived only for collection codes "150" and "155". Collection type 2
		' takes the CEI from grpCodCeiRecolhCei, and type 3 takes the tomador's CNPJ when
		' grpTipoEmpresaTomador is 1, or its CEI otherwise.
		If (dsethd.Fields("grpCodRecolhimento").Value = "150") Or (dsethd.Fields("grpCodRecolhimento").Value = "155") Then
			' For a CNPJ company, a type 2 CEI is copied without comparison. A type 3 tomador is
			' kept only when it differs from the company's own padded number.
			If dsethd.Fields("empTipoEmpresa").Value = "1" Then
				If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then
					RegK100.CNPJCEITOM = VB6Methods.Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
				ElseIf dsethd.Fields("grpTipoRecolhimento").Value = 3 Then 
					If dsethd.Fields("grpTipoEmpresaTomador").Value = 1 Then 
						If VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0) <> dsethd.Fields("grpCodCgcTomador").Value Then
							RegK100.CNPJCEITOM = VB6Methods.Format6(dsethd.Fields("grpCodCgcTomador").Value, "00000000000000", 0, 0)
						End If
					Else 
						If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiTomador").Value Then
							RegK100.CNPJCEITOM = VB6Methods.Format6(dsethd.Fields("grpCodCeiTomador").Value, "000000000000", 0, 0)
						End If
					End If
				End If
			Else 
				' For a CEI company, a type 2 CEI is used only when it is non-null and differs
				' from the company's own CEI. A type 3 CNPJ tomador is always taken.
				If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then
					If Not IsDBNull(dsethd.Fields("grpCodCeiRecolhCei").Value) Then
						If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiRecolhCei").Value Then
							RegK100.CNPJCEITOM = VB6Methods.Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
						End If
					End If
				ElseIf dsethd.Fields("grpTipoRecolhimento").Value = 3 Then 
					If dsethd.Fields("grpTipoEmpresaTomador").Value = 1 Then 
						RegK100.CNPJCEITOM = VB6Methods.Format6(dsethd.Fields("grpCodCgcTomador").Value, "00000000000000", 0, 0)
					Else 
						If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiTomador").Value Then
							RegK100.CNPJCEITOM = VB6Methods.Format6(dsethd.Fields("grpCodCeiTomador").Value, "000000000000", 0, 0)
						End If
					End If
				End If
			End If
		End If
		' When the checkbox is ticked, the tomador number is prefixed to the lotação code. With no
		' tomador the prefix is empty and the code is unchanged.
		If chkLotacTomador.Value = 1 Then
            RegK100.COD_LTC = RegK100.CNPJCEITOM & RegK100.COD_LTC
		End If
		
        RegK100x = RegK100.REG.Value & "|" & RegK100.DT_INC_ALT.Value & "|" & RegK100.COD_LTC & "|" & RegK100.CNPJCEI & "|" & RegK100.DESC_LTC & "|" & RegK100.CNPJCEITOM
		' The check runs after the prefix is applied, so a tomador number alone is enough to make
		' COD_LTC non-empty. A skipped record returns 0 without using a sequence number.
		If (RegK100.COD_LTC = "") Or (RegK100.CNPJCEI = "") Then
			Return 0
		End If
		 
        ' Unlike K050, the sequence is incremented only after the record has passed validation.
        vrNrSeq += 1

        With oMan
            .CodEmpresa = HSIS.CodEmpresa
            .ChavePrincipal = "K100"
            .NroSequencia = vrNrSeq
            .ChaveAux1 = RegK100.COD_LTC
            .ChaveAux2 = RegK100.CNPJCEI
            ' Without a tomador, the company's own CNPJ/CEI fills the third key, so that key is
            ' never blank when the record is stored.
            If Trim(RegK100.CNPJCEITOM) = "" Then
                .ChaveAux3 = RegK100.CNPJCEI
            Else
                .ChaveAux3 = RegK100.CNPJCEITOM
            End If
            .ChaveAux4 = "3"
            .RegParte1 = RegK100x
            If Not .BuscaLotac Then 
                .Salva(1)
                If .Retorno Then
                    Return - 1
                Else
                    TtRegK100 += 1
                    TtRegBlK += 1
                End If
            Else
                vrNrSeq -= 1
            End If
        End With
		
		Return 0
		
L0: 
		' The same retry, continue or fail rules apply here as in K050.
		Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K100")
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		Return - 1
	End Function
End Class
