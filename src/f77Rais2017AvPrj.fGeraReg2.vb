' Builds one fixed-width type-2 line from the current row of the dsetrai recordset and hands it to
' fGravaRAIS(2) for writing. Each Reg2 field is filled from a column, with a zero- or space-filled
' placeholder of the field's width when the column is null. The fields are then joined in a fixed
' order into Reg2Tx. The method shares form-level state with the rest of the class: it advances
' the vrRegDisq and vrNrSeq counters, reads iNroPrefixo and opTpProc, and sets UltTipo to 2 after
' a successful write. The caller must have dsetrai positioned on the row to export.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = VBLibrary.VB6Methods
Imports ADODB
Partial Friend Class f77Rais2017AvPrj
	Inherits VBLibrary.VB6Form
	''' <summary>
	''' Returns 0 when the line was built and fGravaRAIS reported success, and -1 when the write
	''' returned -1 or any runtime error reached the handler below.
	''' </summary>
	Private Function fGeraReg2() As Short
		' Holds the value returned by CR_TrataErros in the error handler; the function result
		' itself is assigned separately.
		Dim fGeraReg2_Err As Short
		
		' Any runtime error, such as a failed cast of a null column, jumps to the handler, so the
		' function ends with -1 instead of raising.
		On Error GoTo fGeraReg2_Err
		
		' Both counters advance before any field is built, so they also count a record whose write
		' later fails.
		vrRegDisq = vrRegDisq + 1
		' vrNrSeq becomes the record's six-digit sequence number. For example, 41 before the call
		' becomes 42 and is formatted as "000042".
		vrNrSeq = vrNrSeq + 1
		
		'Colocando no objeto registro os valores buscados das tabelas
		Reg2.Rais02NumSeq.Value = VB6.Format6(vrNrSeq, "000000", 0, 0)
		' The opTpProc(0) option picks the rule for the 14-digit employer id. When it is set,
		' empTipoEmpresa "1" takes filCGCCompleto and any other type takes filCEINumero. When it
		' is not set, filCGCCompleto is used if it is non-null and non-blank, and filCEINumero
		' otherwise. Either value is zero-padded to 14 digits.
		If opTpProc(0).Value Then
			If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
				Reg2.Rais02Cgc.Value = VB6.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
			Else
				Reg2.Rais02Cgc.Value = VB6.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
			End If
		Else
			' The null test has to come before Trim, because converting DBNull to a string for
			' Trim would throw.
			If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
				If Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
					Reg2.Rais02Cgc.Value = VB6.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
				Else
					Reg2.Rais02Cgc.Value = VB6.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
				End If
			Else
				Reg2.Rais02Cgc.Value = VB6.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
			End If
		End If
		' The prefix is always two digits, so 3 becomes "03".
		Reg2.Rais02Prefixo.Value = VB6.Format6(iNroPrefixo, "00", 0, 0)
		' The literal "2" marks the record type; the same number is stored in UltTipo once the
		' write succeeds.
		Reg2.Rais02Tipo.Value = "2"
		If IsDBNull(dsetrai.Fields("raiPisPasep").Value) Then
			' A null PIS/PASEP becomes eleven zeros, which keeps the column width. A non-null
			' value is copied exactly as stored.
			Reg2.Rais02PisPasep.Value = VB6.String6(11, "0")
		Else
			Reg2.Rais02PisPasep.Value = dsetrai.Fields("raiPisPasep").Value
		End If
		If IsDBNull(dsetrai.Fields("raiNome").Value) Then
			' A null name becomes 52 spaces. Otherwise accents are stripped and Left keeps at most
			' the first 52 characters.
			Reg2.Rais02Nome.Value = Space(52)
		Else
			Reg2.Rais02Nome.Value = VB.Left(CR77Lib.oLib.CR_fEliminaAcentos(dsetrai.Fields("raiNome").Value, True), 52)
		End If
		If IsDBNull(dsetrai.Fields("raiDtNasc").Value) Then
			' Null dates in this method become runs of zeros matching the field width: eight for
			' full dates and four for the month-style fields further down.
			Reg2.Rais02DtNasc.Value = VB6.String6(8, "0")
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
			' The schooling code is zero-padded to two digits, so 7 becomes "07".
			Reg2.Rais02GrauInstr.Value = VB6.Format6(dsetrai.Fields("raiGrauInstr").Value, "00", 0, 0)
		End If
		If IsDBNull(dsetrai.Fields("raiCPF").Value) Then
			Reg2.Rais02CPF.Value = VB6.String6(11, "0")
		Else
			Reg2.Rais02CPF.Value = dsetrai.Fields("raiCPF").Value
		End If
		If IsDBNull(dsetrai.Fields("raiNumCart").Value) Then
			Reg2.Rais02NumCart.Value = VB6.String6(8, "0")
		Else
			' Prepending eight zeros and keeping the rightmost eight left-pads short numbers and
			' truncates long ones from the left. For example, "1234" becomes "00001234", and a
			' ten-character value keeps only its last eight characters.
			Reg2.Rais02NumCart.Value = VB.Right("00000000" & Trim(dsetrai.Fields("raiNumCart").Value), 8)
		End If
		If IsDBNull(dsetrai.Fields("raiSerieCart").Value) Then
			Reg2.Rais02SerieCart.Value = VB6.String6(5, "0")
		Else
			' The same pad-and-cut applies with width 5, so "12" becomes "00012".
			Reg2.Rais02SerieCart.Value = VB.Right("00000" & Trim(dsetrai.Fields("raiSerieCart").Value), 5)
		End If
		If IsDBNull(dsetrai.Fields("raiDtAdm").Value) Then
			Reg2.Rais02DtAdm.Value = VB6.String6(8, "0")
		Else
			Reg2.Rais02DtAdm.Value = dsetrai.Fields("raiDtAdm").Value
		End If
		If IsDBNull(dsetrai.Fields("raiTpAdm").Value) Then
			Reg2.Rais02TpAdm.Value = "00"
		Else
			' The admission type is padded to two characters, so "2" becomes "02".
			Reg2.Rais02TpAdm.Value = VB.Right("00" & Trim(dsetrai.Fields("raiTpAdm").Value), 2)
		End If
		' The salary is formatted as seven integer digits, a separator and two decimals. Left 7
		' and Right 2 then join the digits without the separator, whichever character the locale
		' uses. For example, 1234.5 gives "0001234.50", which becomes "000123450".
		Reg2.Rais02SalContr.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 7) & VB.Right(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 2)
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
		' Monthly and 13th-salary amounts go through fFmtVlr7x2, and no null check is made here
		' before the call.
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
		' These columns are assigned as stored, with no null default.
		Reg2.Rais02MesAd13.Value = dsetrai.Fields("raiMesAd13").Value
		Reg2.Rais02Mes13Sal.Value = dsetrai.Fields("raiMes13Sal").Value
		Reg2.Rais02RacaCor.Value = dsetrai.Fields("raiRacacor").Value
		' The deficiency indicator is derived from raiDeficFisico: "0" gives "2", and any other
		' value gives "1". The raw code is still copied into Rais02DeficFisico on the next line.
		If dsetrai.Fields("raiDeficFisico").Value = "0" Then
			Reg2.Rais02IdDeficiencia.Value = "2" ' = não tem deficiência
		Else
			Reg2.Rais02IdDeficiencia.Value = "1" ' = Portador de deficiência
		End If
		Reg2.Rais02DeficFisico.Value = dsetrai.Fields("raiDeficFisico").Value
		Reg2.Rais02IndAlvara.Value = dsetrai.Fields("raiIndAlvara").Value
		Reg2.Rais02Sexo.Value = dsetrai.Fields("raiSexo").Value
		' The notice-period amount uses the same fFmtVlr7x2 formatter as the monthly amounts.
		Reg2.Rais02AvPrevioInd.Value = fFmtVlr7x2(dsetrai.Fields("raiAvPrevioInd").Value)
		' Each of the three leave blocks has a reason code, a start and an end. A null reason
		' becomes "00", and null start or end values become "0000".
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
		' The leave day count is padded to three digits, so 15 becomes "015".
		If IsDBNull(dsetrai.Fields("raiQtdeDiasAf").Value) Then
			Reg2.Rais02QtdeDiasAf.Value = "000"
		Else
			Reg2.Rais02QtdeDiasAf.Value = VB6.Format6(dsetrai.Fields("raiQtdeDiasAf").Value, "000", 0, 0)
		End If
		' Termination amounts use fFmtVlr6x2, a different helper from the monthly amounts; no null
		' check is made here.
		Reg2.Rais02ResFerias.Value = fFmtVlr6x2(dsetrai.Fields("raiResFerias").Value)
		Reg2.Rais02ResHorExtras.Value = fFmtVlr6x2(dsetrai.Fields("raiResHorExtras").Value)
		' The month companions of the termination amounts are formatted to two digits, so 3
		' becomes "03".
		Reg2.Rais02ResHorExtrasM.Value = VB6.Format6(dsetrai.Fields("raiResHorExtrasM").Value, "00", 0, 0)
		Reg2.Rais02ResAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResAcrSalar").Value)
		Reg2.Rais02ResAcrSalarM.Value = VB6.Format6(dsetrai.Fields("raiResAcrSalarM").Value, "00", 0, 0)
		Reg2.Rais02ResOutrAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResOutrAcrSalar").Value)
		Reg2.Rais02ResOutrAcrSalarM.Value = VB6.Format6(dsetrai.Fields("raiResOutrAcrSalarM").Value, "00", 0, 0)
		Reg2.Rais02ResMultaFGTS.Value = fFmtVlr6x2(dsetrai.Fields("raiResMultaFGTS").Value)
		' Each contribution pairs a 14-digit zero-padded CNPJ with an amount formatted by
		' fFmtVlr6x2.
		Reg2.Rais02CNPJContrAssociativa1.Value = VB6.Format6(dsetrai.Fields("raiCNPJContrAssociativa1").Value, "00000000000000", 0, 0)
		Reg2.Rais02ValorContrAssociativa1.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssociativa1").Value)
		Reg2.Rais02CNPJContrAssociativa2.Value = VB6.Format6(dsetrai.Fields("raiCNPJContrAssociativa2").Value, "00000000000000", 0, 0)
		Reg2.Rais02ValorContrAssociativa2.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssociativa2").Value)
		Reg2.Rais02CNPJContrSindical.Value = VB6.Format6(dsetrai.Fields("raiCNPJContrSindical").Value, "00000000000000", 0, 0)
		Reg2.Rais02ValorContrSindical.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrSindical").Value)
		Reg2.Rais02CNPJContrAssistencial.Value = VB6.Format6(dsetrai.Fields("raiCNPJContrAssistencial").Value, "00000000000000", 0, 0)
		Reg2.Rais02ValorContrAssistencial.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssistencial").Value)
		Reg2.Rais02CNPJContrConfederativa.Value = VB6.Format6(dsetrai.Fields("raiCNPJContrConfederativa").Value, "00000000000000", 0, 0)
		Reg2.Rais02ValorContrConfederativa.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrConfederativa").Value)
		' The municipality code is zero-padded to seven digits.
		Reg2.Rais02CodMunicipioTrabalho.Value = VB6.Format6(dsetrai.Fields("raiCodMunicipioTrabalho").Value, "0000000", 0, 0)
		' Monthly hours are formatted as "000.00", and only the first three characters are kept.
		' This leaves whole hours with the fraction dropped: 176.5 gives "176.50", which becomes
		' "176", and 44 gives "044".
		Reg2.Rais02HorasTrabJan.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJan").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabFev.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabFev").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabMar.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMar").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabAbr.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAbr").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabMai.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMai").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabJun.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJun").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabJul.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJul").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabAgo.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAgo").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabSet.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabSet").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabOut.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabOut").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabNov.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabNov").Value), "000.00", 0, 0), 3)
		Reg2.Rais02HorasTrabDez.Value = VB.Left(VB6.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabDez").Value), "000.00", 0, 0), 3)
		' These indicator flags are copied as stored, with no null default.
		Reg2.Rais02IndSindicalizado.Value = dsetrai.Fields("raiIndSindicalizado").Value
		Reg2.Rais02VincAprGrav.Value = dsetrai.Fields("raiVincAprGrav").Value
		Reg2.Rais02IdTrabParcial.Value = dsetrai.Fields("raiIdTrabParcial").Value
		Reg2.Rais02IdTeletrabalho.Value = dsetrai.Fields("raiIdTeletrabalho").Value
		Reg2.Rais02IdTrabInterm.Value = dsetrai.Fields("raiIdTrabInterm").Value
		' Both registration fields are left empty, so they add nothing to the line. UltPos "1"
		' becomes the final character.
		Reg2.Rais02MatrTx.Value = ""
		Reg2.Rais02Matric.Value = ""
		Reg2.Rais02UltPos.Value = "1"
		
		'-----------------------------------------------------------------
		Reg2Tx = Reg2.Rais02NumSeq.Value & Reg2.Rais02Cgc.Value & Reg2.Rais02Prefixo.Value
		' The line has no separators, so each field's position comes only from the order of
		' concatenation and the widths set above. Reordering, inserting or changing the width of
		' any field shifts every column after it.
		Reg2Tx = Reg2Tx & Reg2.Rais02Tipo.Value & Reg2.Rais02PisPasep.Value & Reg2.Rais02Nome.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02DtNasc.Value & Reg2.Rais02Nacion.Value & Reg2.Rais02AnoCheg.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02GrauInstr.Value & Reg2.Rais02CPF.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02NumCart.Value & Reg2.Rais02SerieCart.Value & Reg2.Rais02DtAdm.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02TpAdm.Value & Reg2.Rais02SalContr.Value & Reg2.Rais02TipoSal.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02Horas.Value & Reg2.Rais02CBO.Value & Reg2.Rais02VincEmpr.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CausaDeslig.Value & Reg2.Rais02DtDeslig.Value & Reg2.Rais02RemJan.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RemFev.Value & Reg2.Rais02RemMar.Value & Reg2.Rais02RemAbr.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RemMai.Value & Reg2.Rais02RemJun.Value & Reg2.Rais02RemJul.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RemAgo.Value & Reg2.Rais02RemSet.Value & Reg2.Rais02RemOut.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RemNov.Value & Reg2.Rais02RemDez.Value & Reg2.Rais02RemAd13.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02MesAd13.Value & Reg2.Rais02Rem13Sal.Value & Reg2.Rais02Mes13Sal.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02RacaCor.Value & Reg2.Rais02IdDeficiencia.Value & Reg2.Rais02DeficFisico.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02IndAlvara.Value & Reg2.Rais02AvPrevioInd.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02Sexo.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02MotAf1.Value & Reg2.Rais02DtIniAf1.Value & Reg2.Rais02DtFimAf1.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02MotAf2.Value & Reg2.Rais02DtIniAf2.Value & Reg2.Rais02DtFimAf2.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02MotAf3.Value & Reg2.Rais02DtIniAf3.Value & Reg2.Rais02DtFimAf3.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02QtdeDiasAf.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02ResFerias.Value & Reg2.Rais02ResHorExtras.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02ResHorExtrasM.Value & Reg2.Rais02ResAcrSalar.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02ResAcrSalarM.Value & Reg2.Rais02ResOutrAcrSalar.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02ResOutrAcrSalarM.Value & Reg2.Rais02ResMultaFGTS.Value
		
		' The five contribution pairs follow the termination block, each CNPJ directly before its
		' amount.
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrAssociativa1.Value & Reg2.Rais02ValorContrAssociativa1.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrAssociativa2.Value & Reg2.Rais02ValorContrAssociativa2.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrSindical.Value & Reg2.Rais02ValorContrSindical.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrAssistencial.Value & Reg2.Rais02ValorContrAssistencial.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02CNPJContrConfederativa.Value & Reg2.Rais02ValorContrConfederativa.Value
		
		'Layout-2018
		Reg2Tx = Reg2Tx & Reg2.Rais02CodMunicipioTrabalho.Value
		' The twelve monthly hour fields follow in calendar order, three characters each, so they
		' add 36 characters.
		Reg2Tx = Reg2Tx & Reg2.Rais02HorasTrabJan.Value & Reg2.Rais02HorasTrabFev.Value & Reg2.Rais02HorasTrabMar.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02HorasTrabAbr.Value & Reg2.Rais02HorasTrabMai.Value & Reg2.Rais02HorasTrabJun.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02HorasTrabJul.Value & Reg2.Rais02HorasTrabAgo.Value & Reg2.Rais02HorasTrabSet.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02HorasTrabOut.Value & Reg2.Rais02HorasTrabNov.Value & Reg2.Rais02HorasTrabDez.Value
		' The five single-value indicators are appended one per statement, in a fixed order.
		Reg2Tx = Reg2Tx & Reg2.Rais02IndSindicalizado.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02VincAprGrav.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02IdTrabParcial.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02IdTeletrabalho.Value
		Reg2Tx = Reg2Tx & Reg2.Rais02IdTrabInterm.Value
		
		Reg2Tx = Reg2Tx & Reg2.Rais02MatrTx.Value & Reg2.Rais02Matric.Value
		' The last-position marker is appended last, as the final character of the line.
		REG2Tx = REG2Tx & Reg2.Rais02UltPos.Value
		' fGravaRAIS receives the record type 2; the text it writes is the form-level Reg2Tx built
		' above.
		RsFun = fGravaRAIS(2)
		' On a -1 from the writer, the method returns at once, so UltTipo keeps its previous
		' value.
		If RsFun = -1 Then
			fGeraReg2 = -1
			Exit Function
		End If
		' UltTipo records the type of the last record written successfully.
		UltTipo = 2
		fGeraReg2 = 0
		
		Exit Function
' Error handler for any runtime failure in the field mapping, concatenation or write above.
fGeraReg2_Err: 
		' The error is reported with the branch number and raiMatric of the current row, so the
		' failing employee can be found.
		fGeraReg2_Err = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0,  _
			"Geração RAIS: Reg-2 Filial: " & dsetrai.Fields("FilNroFilial").Value & " Matr.: " & dsetrai.Fields("raiMatric").Value)
		' Neither the retry case nor the ignore case resumes execution, so every choice falls
		' through to return -1.
		Select Case fGeraReg2_Err
			Case vbRetry
				'Resume
			Case vbIgnore
				'Resume Next
		End Select
		
		' Any error that reaches the handler makes the function return -1.
		fGeraReg2 = -1
		
	End Function
End Class
