' Builds one fixed-width type-2 text line of the RAIS output for the employee row currently in the
' dsetrai recordset, then hands it to fGravaRAIS. Each recordset column is copied into a Reg2
' field, zero-filled or padded when null, and the fields are joined in a fixed order into the
' shared Reg2Tx string. It relies on form-level state that the calling code must prepare: the
' current dsetrai row, the counters vrRegDisq and vrNrSeq, iNroPrefixo, and the opTpProc option
' buttons. On success it records 2 in UltTipo; on any failure it returns -1 so the caller can
' stop.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class f77Rais2018AvPrj
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Returns 0 (assigned as False) when the record was written, and -1 when fGravaRAIS reports -1
	''' or an error is not resolved by Retry or Ignore.
	''' </summary>
	Private Function fGeraReg2() As Short
		Dim iResp As Short
		' The handler covers every field read and library call below, so a missing column or a bad
		' conversion goes to TrataErro instead of escaping to the caller.
		On Error GoTo TrataErro
		
		' Both counters are incremented before any field is read, so they stay incremented even if
		' the function later returns -1.
		vrRegDisq = vrRegDisq + 1
		vrNrSeq = vrNrSeq + 1
		
		' The sequence number is zero-padded to six digits, e.g. vrNrSeq 42 becomes "000042".
		Reg2.Rais02NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
		
		' When opTpProc(0) is selected and empTipoEmpresa is "1", filCGCCompleto is used with no
		' null or blank check. Otherwise CEI and then CAEPF are tried, and the result is empty if
		' both are null or blank. Whichever number is used is formatted to 14 digits, so a
		' 12-digit CEI gets two leading zeros.
		If opTpProc(0).Value = True Then
			If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
				Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
			Else
				If Not IsDBNull(dsetrai.Fields("filCEINumero").Value) AndAlso Trim(CStr(dsetrai.Fields("filCEINumero").Value)) <> "" Then 
					Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
				Else
					If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) AndAlso Trim(CStr(dsetrai.Fields("filCAEPFNumero").Value)) <> "" Then 
						Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000", 0, 0)
					Else
						Reg2.Rais02Cgc.Value = ""
					End If
				End If
			End If
		Else
			' With the other processing option, the full CGC is tried first and CEI and CAEPF are
			' only fallbacks, in that order. If all three are null or blank, the field ends up
			' empty.
			If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(CStr(dsetrai.Fields("filCGCCompleto").Value)) <> "" Then 
				Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
			Else
				If Not IsDBNull(dsetrai.Fields("filCEINumero").Value) AndAlso Trim(CStr(dsetrai.Fields("filCEINumero").Value)) <> "" Then 
					Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
				Else
					If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) AndAlso Trim(CStr(dsetrai.Fields("filCAEPFNumero").Value)) <> "" Then 
						Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000", 0, 0)
					Else
						Reg2.Rais02Cgc.Value = ""
					End If
				End If
			End If
		End If
		
		' The prefix is two digits, e.g. iNroPrefixo 3 gives "03".
		Reg2.Rais02Prefixo.Value = VBLibrary.VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
		' The record type is fixed at "2", matching the argument passed to fGravaRAIS and the
		' value stored in UltTipo at the end.
		Reg2.Rais02Tipo.Value = "2"
		' Null columns are replaced by zero strings of the field width so later columns keep their
		' positions. A non-null value is copied unpadded, so it must already be stored at the
		' expected width.
		If IsDBNull(dsetrai.Fields("raiPisPasep").Value) Then
			Reg2.Rais02PisPasep.Value = VBLibrary.VB6Methods.String6(11, "0")
		Else
			Reg2.Rais02PisPasep.Value = dsetrai.Fields("raiPisPasep").Value
		End If
		If IsDBNull(dsetrai.Fields("raiNome").Value) Then
			Reg2.Rais02Nome.Value = Space(52)
		Else
			' Concatenating with "" turns the column into a string before CR_fEliminaAcentos
			' strips the accents. Left then truncates the result to at most 52 characters. A null
			' name becomes 52 spaces.
			Reg2.Rais02Nome.Value = VB.Left(CR77Lib.oLib.CR_fEliminaAcentos("" & dsetrai.Fields("raiNome").Value, True), 52)
		End If
		If IsDBNull(dsetrai.Fields("raiDtNasc").Value) Then
			Reg2.Rais02DtNasc.Value = VBLibrary.VB6Methods.String6(8, "0")
		Else
			Reg2.Rais02DtNasc.Value = dsetrai.Fields("raiDtNasc").Value
		End If
		If IsDBNull(dsetrai.Fields("raiNacion").Value) Then
			Reg2.Rais02Nacion.Value = "00"
		Else
			Reg2.Rais02Nacion.Value = dsetrai.Fields("raiNacion").Value
		End If
		
		If IsDBNull(dsetrai.Fields("raiAnoCheg").Value) Then 
			Reg2.Rais02AnoCheg.Value = "0000"
		Else
			Reg2.Rais02AnoCheg.Value = dsetrai.Fields("raiAnoCheg").Value
		End If
		
		If IsDBNull(dsetrai.Fields("raiGrauInstr").Value) Then
			Reg2.Rais02GrauInstr.Value = "00"
		Else
			Reg2.Rais02GrauInstr.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiGrauInstr").Value, "00", 0, 0)
		End If
		If IsDBNull(dsetrai.Fields("raiCPF").Value) Then
			Reg2.Rais02CPF.Value = VBLibrary.VB6Methods.String6(11, "0")
		Else
			Reg2.Rais02CPF.Value = dsetrai.Fields("raiCPF").Value
		End If
		If IsDBNull(dsetrai.Fields("raiNumCart").Value) Then
			Reg2.Rais02NumCart.Value = VBLibrary.VB6Methods.String6(8, "0")
		Else
			' The value is left-padded with zeros and the last 8 characters are kept: "1234"
			' becomes "00001234", and a value longer than 8 keeps only its rightmost 8 characters.
			Reg2.Rais02NumCart.Value = VB.Right("00000000" & Trim(CStr(dsetrai.Fields("raiNumCart").Value)), 8)
		End If
		
		If IsDBNull(dsetrai.Fields("raiSerieCart").Value) Then
			Reg2.Rais02SerieCart.Value = VBLibrary.VB6Methods.String6(5, "0")
		Else
			' Same padding scheme with width 5, e.g. "12" becomes "00012".
			Reg2.Rais02SerieCart.Value = VB.Right("00000" & Trim(CStr(dsetrai.Fields("raiSerieCart").Value)), 5)
		End If
		
		If IsDBNull(dsetrai.Fields("raiDtAdm").Value) Then
			Reg2.Rais02DtAdm.Value = VBLibrary.VB6Methods.String6(8, "0")
		Else
			Reg2.Rais02DtAdm.Value = dsetrai.Fields("raiDtAdm").Value
		End If
		
		If IsDBNull(dsetrai.Fields("raiTpAdm").Value) Then
			Reg2.Rais02TpAdm.Value = "00"
		Else
			' Same padding scheme with width 2, e.g. "2" becomes "02".
			Reg2.Rais02TpAdm.Value = VB.Right("00" & Trim(CStr(dsetrai.Fields("raiTpAdm").Value)), 2)
		End If
		' The salary is formatted with two decimals, and the 7 integer digits are then joined to
		' the 2 decimal digits, dropping the separator. For example, 1234.5 gives "0001234.50",
		' which becomes "000123450". Taking Left and Right pieces means the separator character
		' never reaches the output. There is no null check here, so the value goes straight into
		' CR_fFormataValor.
		Reg2.Rais02SalContr.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 7) & VB.Right(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 2)
		If IsDBNull(dsetrai.Fields("raiTipoSal").Value) Then
			Reg2.Rais02TipoSal.Value = "0"
		Else
			Reg2.Rais02TipoSal.Value = dsetrai.Fields("raiTipoSal").Value
		End If
		If IsDBNull(dsetrai.Fields("raiHoras").Value) Then
			Reg2.Rais02Horas.Value = "00"
		Else
			Reg2.Rais02Horas.Value = dsetrai.Fields("raiHoras").Value
		End If
		If IsDBNull(dsetrai.Fields("raiCBO").Value) Then
			Reg2.Rais02CBO.Value = "000000"
		Else
			Reg2.Rais02CBO.Value = dsetrai.Fields("raiCBO").Value
		End If
		If IsDBNull(dsetrai.Fields("raiVincEmpr").Value) Then
			Reg2.Rais02VincEmpr.Value = "00"
		Else
			Reg2.Rais02VincEmpr.Value = dsetrai.Fields("raiVincEmpr").Value
		End If
		If IsDBNull(dsetrai.Fields("raiCausaDeslig").Value) Then
			Reg2.Rais02CausaDeslig.Value = "00"
		Else
			Reg2.Rais02CausaDeslig.Value = dsetrai.Fields("raiCausaDeslig").Value
		End If
		If IsDBNull(dsetrai.Fields("raiDtDeslig").Value) Then
			Reg2.Rais02DtDeslig.Value = "0000"
		Else
			Reg2.Rais02DtDeslig.Value = dsetrai.Fields("raiDtDeslig").Value
		End If
		' Each monthly amount and both 13th-salary amounts go through fFmtVlr7x2, which receives
		' null values as they are.
		Reg2.Rais02RemJan.Value = fFmtVlr7x2(dsetrai.Fields("raiRemJan").Value)
		Reg2.Rais02RemFev.Value = fFmtVlr7x2(dsetrai.Fields("raiRemFev").Value)
		Reg2.Rais02RemMar.Value = fFmtVlr7x2(dsetrai.Fields("raiRemMar").Value)
		Reg2.Rais02RemAbr.Value = fFmtVlr7x2(dsetrai.Fields("raiRemAbr").Value)
		Reg2.Rais02RemMai.Value = fFmtVlr7x2(dsetrai.Fields("raiRemMai").Value)
		Reg2.Rais02RemJun.Value = fFmtVlr7x2(dsetrai.Fields("raiRemJun").Value)
		Reg2.Rais02RemJul.Value = fFmtVlr7x2(dsetrai.Fields("raiRemJul").Value)
		Reg2.Rais02RemAgo.Value = fFmtVlr7x2(dsetrai.Fields("raiRemAgo").Value)
		Reg2.Rais02RemSet.Value = fFmtVlr7x2(dsetrai.Fields("raiRemSet").Value)
		Reg2.Rais02RemOut.Value = fFmtVlr7x2(dsetrai.Fields("raiRemOut").Value)
		Reg2.Rais02RemNov.Value = fFmtVlr7x2(dsetrai.Fields("raiRemNov").Value)
		Reg2.Rais02RemDez.Value = fFmtVlr7x2(dsetrai.Fields("raiRemDez").Value)
		Reg2.Rais02RemAd13.Value = fFmtVlr7x2(dsetrai.Fields("raiRemAd13").Value)
		Reg2.Rais02Rem13Sal.Value = fFmtVlr7x2(dsetrai.Fields("raiRem13Sal").Value)
		' These three columns are copied without a null default, so a null here depends on how the
		' Reg2 field accepts it, and may raise an error that goes to TrataErro.
		Reg2.Rais02MesAd13.Value = dsetrai.Fields("raiMesAd13").Value
		Reg2.Rais02Mes13Sal.Value = dsetrai.Fields("raiMes13Sal").Value
		Reg2.Rais02RacaCor.Value = dsetrai.Fields("raiRacacor").Value
		
		' Any raiDeficFisico value other than "0" sets the indicator to "1"; only "0" gives "2".
		' The raw code is still copied into its own field at the next step.
		If dsetrai.Fields("raiDeficFisico").Value = "0" Then
			Reg2.Rais02IdDeficiencia.Value = "2"
		Else
			Reg2.Rais02IdDeficiencia.Value = "1"
		End If
		Reg2.Rais02DeficFisico.Value = dsetrai.Fields("raiDeficFisico").Value
		Reg2.Rais02IndAlvara.Value = dsetrai.Fields("raiIndAlvara").Value
		Reg2.Rais02Sexo.Value = dsetrai.Fields("raiSexo").Value
		Reg2.Rais02AvPrevioInd.Value = fFmtVlr7x2(dsetrai.Fields("raiAvPrevioInd").Value)
		' Up to three leave periods are written, each as a motive (default "00") plus start and
		' end values (default "0000"), so unused periods stay zero-filled.
		If IsDBNull(dsetrai.Fields("raiMotAf1").Value) Then
			Reg2.Rais02MotAf1.Value = "00"
		Else
			Reg2.Rais02MotAf1.Value = dsetrai.Fields("raiMotAf1").Value
		End If
		If IsDBNull(dsetrai.Fields("raiDtIniAf1").Value) Then
			Reg2.Rais02DtIniAf1.Value = "0000"
		Else
			Reg2.Rais02DtIniAf1.Value = dsetrai.Fields("raiDtIniAf1").Value
		End If
		If IsDBNull(dsetrai.Fields("raiDtFimAf1").Value) Then
			Reg2.Rais02DtFimAf1.Value = "0000"
		Else
			Reg2.Rais02DtFimAf1.Value = dsetrai.Fields("raiDtFimAf1").Value
		End If
		If IsDBNull(dsetrai.Fields("raiMotAf2").Value) Then
			Reg2.Rais02MotAf2.Value = "00"
		Else
			Reg2.Rais02MotAf2.Value = dsetrai.Fields("raiMotAf2").Value
		End If
		If IsDBNull(dsetrai.Fields("raiDtIniAf2").Value) Then
			Reg2.Rais02DtIniAf2.Value = "0000"
		Else
			Reg2.Rais02DtIniAf2.Value = dsetrai.Fields("raiDtIniAf2").Value
		End If
		If IsDBNull(dsetrai.Fields("raiDtFimAf2").Value) Then
			Reg2.Rais02DtFimAf2.Value = "0000"
		Else
			Reg2.Rais02DtFimAf2.Value = dsetrai.Fields("raiDtFimAf2").Value
		End If
		If IsDBNull(dsetrai.Fields("raiMotAf3").Value) Then
			Reg2.Rais02MotAf3.Value = "00"
		Else
			Reg2.Rais02MotAf3.Value = dsetrai.Fields("raiMotAf3").Value
		End If
		If IsDBNull(dsetrai.Fields("raiDtIniAf3").Value) Then
			Reg2.Rais02DtIniAf3.Value = "0000"
		Else
			Reg2.Rais02DtIniAf3.Value = dsetrai.Fields("raiDtIniAf3").Value
		End If
		If IsDBNull(dsetrai.Fields("raiDtFimAf3").Value) Then
			Reg2.Rais02DtFimAf3.Value = "0000"
		Else
			Reg2.Rais02DtFimAf3.Value = dsetrai.Fields("raiDtFimAf3").Value
		End If
		' The leave day count is three digits, e.g. 7 becomes "007"; null becomes "000".
		If IsDBNull(dsetrai.Fields("raiQtdeDiasAf").Value) Then
			Reg2.Rais02QtdeDiasAf.Value = "000"
		Else
			Reg2.Rais02QtdeDiasAf.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiQtdeDiasAf").Value, "000", 0, 0)
		End If
		' Termination amounts use fFmtVlr6x2, and the month fields that follow some of them are
		' formatted to two digits, e.g. 3 becomes "03".
		Reg2.Rais02ResFerias.Value = fFmtVlr6x2(dsetrai.Fields("raiResFerias").Value)
		Reg2.Rais02ResHorExtras.Value = fFmtVlr6x2(dsetrai.Fields("raiResHorExtras").Value)
		Reg2.Rais02ResHorExtrasM.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiResHorExtrasM").Value, "00", 0, 0)
		Reg2.Rais02ResAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResAcrSalar").Value)
		Reg2.Rais02ResAcrSalarM.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiResAcrSalarM").Value, "00", 0, 0)
		Reg2.Rais02ResOutrAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResOutrAcrSalar").Value)
		Reg2.Rais02ResOutrAcrSalarM.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiResOutrAcrSalarM").Value, "00", 0, 0)
		Reg2.Rais02ResMultaFGTS.Value = fFmtVlr6x2(dsetrai.Fields("raiResMultaFGTS").Value)
		' Each contribution pairs a 14-digit CNPJ with an amount in fFmtVlr6x2 format. Neither has
		' a null default here.
		Reg2.Rais02CNPJContrAssociativa1.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssociativa1").Value, "00000000000000", 0, 0)
		
		Reg2.Rais02ValorContrAssociativa1.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssociativa1").Value)
		Reg2.Rais02CNPJContrAssociativa2.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssociativa2").Value, "00000000000000", 0, 0)
		
		Reg2.Rais02ValorContrAssociativa2.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssociativa2").Value)
		Reg2.Rais02CNPJContrSindical.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiCNPJContrSindical").Value, "00000000000000", 0, 0)
		
		Reg2.Rais02ValorContrSindical.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrSindical").Value)
		Reg2.Rais02CNPJContrAssistencial.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssistencial").Value, "00000000000000", 0, 0)
		
		Reg2.Rais02ValorContrAssistencial.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssistencial").Value)
		Reg2.Rais02CNPJContrConfederativa.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiCNPJContrConfederativa").Value, "00000000000000", 0, 0)
		
		Reg2.Rais02ValorContrConfederativa.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrConfederativa").Value)
		' The municipality code is formatted to seven digits.
		Reg2.Rais02CodMunicipioTrabalho.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiCodMunicipioTrabalho").Value, "0000000", 0, 0)
		' Hours are formatted with two decimals and only the first 3 characters are kept. For
		' example, 176.75 becomes "176.75", which becomes "176". Because rounding to two places
		' happens first, 99.999 becomes "100.00" and then "100".
		Reg2.Rais02HorasTrabJan.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJan").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabFev.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabFev").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabMar.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMar").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabAbr.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAbr").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabMai.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMai").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabJun.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJun").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabJul.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJul").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabAgo.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAgo").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabSet.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabSet").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabOut.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabOut").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabNov.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabNov").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabDez.Value = VB.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabDez").Value), "000.00", 0, 0), 3)
		' These indicator columns are copied as stored, with no null default or padding.
		Reg2.Rais02IndSindicalizado.Value = dsetrai.Fields("raiIndSindicalizado").Value
		Reg2.Rais02VincAprGrav.Value = dsetrai.Fields("raiVincAprGrav").Value
		Reg2.Rais02IdTrabParcial.Value = dsetrai.Fields("raiIdTrabParcial").Value
		Reg2.Rais02IdTeletrabalho.Value = dsetrai.Fields("raiIdTeletrabalho").Value
		Reg2.Rais02IdTrabInterm.Value = dsetrai.Fields("raiIdTrabInterm").Value
		' Both registration fields are set empty, and UltPos is set to "1" as the last character
		' of the line.
		Reg2.Rais02MatrTx.Value = ""
		Reg2.Rais02Matric.Value = ""
		Reg2.Rais02UltPos.Value = "1"
		
		' The concatenation order defines the column layout, not the assignment order above. For
		' example, MesAd13 sits between RemAd13 and Rem13Sal, and Sexo follows AvPrevioInd.
		' Changing the width of any field shifts every later column.
		Reg2Tx = Reg2.Rais02NumSeq.Value & Reg2.Rais02Cgc.Value & Reg2.Rais02Prefixo.Value & Reg2.Rais02Tipo.Value & Reg2.Rais02PisPasep.Value & Reg2.Rais02Nome.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02DtNasc.Value & Reg2.Rais02Nacion.Value & Reg2.Rais02AnoCheg.Value & Reg2.Rais02GrauInstr.Value & Reg2.Rais02CPF.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02NumCart.Value & Reg2.Rais02SerieCart.Value & Reg2.Rais02DtAdm.Value & Reg2.Rais02TpAdm.Value & Reg2.Rais02SalContr.Value & Reg2.Rais02TipoSal.Value & Reg2.Rais02Horas.Value & Reg2.Rais02CBO.Value & Reg2.Rais02VincEmpr.Value & Reg2.Rais02CausaDeslig.Value & Reg2.Rais02DtDeslig.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RemJan.Value & Reg2.Rais02RemFev.Value & Reg2.Rais02RemMar.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RemAbr.Value & Reg2.Rais02RemMai.Value & Reg2.Rais02RemJun.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RemJul.Value & Reg2.Rais02RemAgo.Value & Reg2.Rais02RemSet.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RemOut.Value & Reg2.Rais02RemNov.Value & Reg2.Rais02RemDez.Value & Reg2.Rais02RemAd13.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02MesAd13.Value & Reg2.Rais02Rem13Sal.Value & Reg2.Rais02Mes13Sal.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RacaCor.Value & Reg2.Rais02IdDeficiencia.Value & Reg2.Rais02DeficFisico.Value & Reg2.Rais02IndAlvara.Value & Reg2.Rais02AvPrevioInd.Value & Reg2.Rais02Sexo.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02MotAf1.Value & Reg2.Rais02DtIniAf1.Value & Reg2.Rais02DtFimAf1.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02MotAf2.Value & Reg2.Rais02DtIniAf2.Value & Reg2.Rais02DtFimAf2.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02MotAf3.Value & Reg2.Rais02DtIniAf3.Value & Reg2.Rais02DtFimAf3.Value & Reg2.Rais02QtdeDiasAf.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02ResFerias.Value & Reg2.Rais02ResHorExtras.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02ResHorExtrasM.Value & Reg2.Rais02ResAcrSalar.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02ResAcrSalarM.Value & Reg2.Rais02ResOutrAcrSalar.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02ResOutrAcrSalarM.Value & Reg2.Rais02ResMultaFGTS.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrAssociativa1.Value & Reg2.Rais02ValorContrAssociativa1.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrAssociativa2.Value & Reg2.Rais02ValorContrAssociativa2.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrSindical.Value & Reg2.Rais02ValorContrSindical.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrAssistencial.Value & Reg2.Rais02ValorContrAssistencial.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrConfederativa.Value & Reg2.Rais02ValorContrConfederativa.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CodMunicipioTrabalho.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02HorasTrabJan.Value & Reg2.Rais02HorasTrabFev.Value & Reg2.Rais02HorasTrabMar.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02HorasTrabAbr.Value & Reg2.Rais02HorasTrabMai.Value & Reg2.Rais02HorasTrabJun.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02HorasTrabJul.Value & Reg2.Rais02HorasTrabAgo.Value & Reg2.Rais02HorasTrabSet.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02HorasTrabOut.Value & Reg2.Rais02HorasTrabNov.Value & Reg2.Rais02HorasTrabDez.Value
		
		Reg2Tx = Reg2Tx & Reg2.Rais02IndSindicalizado.Value & Reg2.Rais02VincAprGrav.Value & Reg2.Rais02IdTrabParcial.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02IdTeletrabalho.Value & Reg2.Rais02IdTrabInterm.Value & Reg2.Rais02MatrTx.Value & Reg2.Rais02Matric.Value & Reg2.Rais02UltPos.Value
		
		' fGravaRAIS is called with type 2 after Reg2Tx is complete, and its -1 result is passed
		' on unchanged as this function's failure value.
		RsFun = fGravaRAIS(2)
		If RsFun = -1 Then
			fGeraReg2 = -1
			Exit Function
		Else
			' UltTipo is updated only after a successful write, so a failed write leaves the
			' previous record type in place.
			UltTipo = 2
			fGeraReg2 = False
		End If
		
		Exit Function
		
TrataErro: 
		' The message identifies the failing row by branch number and registration taken from the
		' current dsetrai row, so the row pointer must still be valid here.
		iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-2 Filial: " & dsetrai.Fields("FilNroFilial").Value & " Matr.: " & dsetrai.Fields("raiMatric").Value)
		Select Case iResp
			' Retry runs the failing statement again; Ignore skips it and continues with the next
			' one, leaving that Reg2 field unchanged from its previous value.
			Case vbRetry
				Resume 
			Case vbIgnore
				Resume Next
		End Select
		' Any other answer from the error dialog abandons the record and reports -1, the same
		' failure value used when the write fails.
		fGeraReg2 = -1
		Exit Function
	End Function
End Class
