' Builds one fixed-width type-2 text record from the current row of dsetrai and hands it to
' fGravaRAIS. fGeraReg2 bumps the form-level counters vrRegDisq and vrNrSeq and fills each field
' of Reg2 from a column of the row, putting zero or blank strings in place of nulls and padding
' numbers with format masks. It then joins those fields into Reg2Tx in a fixed order. Reg2, Reg2Tx
' and the counters are form-level state, not arguments, so the caller must position dsetrai on the
' wanted row before each call. The function returns -1 if the write or the error handling fails
' and 0 otherwise, and it sets UltTipo to 2 only after a successful write.
Partial Friend Class f77Rais2015AvPrj
    Inherits VBLibrary.VB6Form

    Private Function fGeraReg2() As Short
        ' From here on, any run-time error jumps to the handler at the end, which can retry the
        ' failing statement, skip it, or give up with -1.
        On Error GoTo Erro_Renamed
        ' Both counters go up before anything is built or written, so a call that later returns -1
        ' still leaves them incremented; a Retry resumes at the failing statement and does not
        ' increment them again.
        vrRegDisq += 1
        vrNrSeq += 1
        ' The mask pads the sequence number to six digits, e.g. vrNrSeq going from 41 to 42 gives
        ' "000042".
        Reg2.Rais02NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
        ' With option 0 selected, the company type decides the identifier: type "1" uses the full
        ' CGC and any other type uses the CEI, whatever either column holds.
        If opTpProc(0).Value = True Then
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        Else
            ' With any other option, the CGC wins only when it is neither null nor blank after
            ' Trim; otherwise the CEI is used.
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
                If Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                    Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                Else
                    Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
                End If
            Else
                Reg2.Rais02Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        End If
        ' iNroPrefixo is form-level and goes out as two digits, e.g. 3 becomes "03".
        Reg2.Rais02Prefixo.Value = VBLibrary.VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
        ' Record type literal; it must agree with the 2 passed to fGravaRAIS and stored in UltTipo
        ' below.
        Reg2.Rais02Tipo.Value = "2"
        ' Null columns are replaced by zero strings as wide as the field, such as eleven zeros for
        ' the PIS/PASEP, so later fields keep their positions.
        If IsDBNull(dsetrai.Fields("raiPisPasep").Value) Then
            Reg2.Rais02PisPasep.Value = VBLibrary.VB6Methods.String6(11, "0")
        Else
            Reg2.Rais02PisPasep.Value = dsetrai.Fields("raiPisPasep").Value
        End If
        If IsDBNull(dsetrai.Fields("raiNome").Value) Then
            ' A null name becomes 52 spaces. Otherwise the name first passes through the
            ' accent-removal call, and Left then cuts it at 52 characters.
            Reg2.Rais02Nome.Value = Space(52)
        Else
            Reg2.Rais02Nome.Value = Strings.Left(CR77Lib.oLib.CR_fEliminaAcentos(dsetrai.Fields("raiNome").Value, True), 52)
        End If
        If IsDBNull(dsetrai.Fields("raiDtNasc").Value) Then
            ' Birth and admission dates default to eight zeros, while the dismissal and leave
            ' dates further down default to four.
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
            ' Unlike nationality, the schooling code is re-masked to two digits even when it is
            ' present, e.g. 7 becomes "07".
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
            ' The card number is trimmed, left-padded with zeros and cut to its last 8 characters,
            ' e.g. "1234" becomes "00001234" and "123456789" becomes "23456789".
            Reg2.Rais02NumCart.Value = Strings.Right("00000000" & Trim(dsetrai.Fields("raiNumCart").Value), 8)
        End If
        If IsDBNull(dsetrai.Fields("raiSerieCart").Value) Then
            Reg2.Rais02SerieCart.Value = VBLibrary.VB6Methods.String6(5, "0")
        Else
            Reg2.Rais02SerieCart.Value = Strings.Right("00000" & Trim(dsetrai.Fields("raiSerieCart").Value), 5)
        End If
        If IsDBNull(dsetrai.Fields("raiDtAdm").Value) Then
            Reg2.Rais02DtAdm.Value = VBLibrary.VB6Methods.String6(8, "0")
        Else
            Reg2.Rais02DtAdm.Value = dsetrai.Fields("raiDtAdm").Value
        End If
        If IsDBNull(dsetrai.Fields("raiTpAdm").Value) Then
            Reg2.Rais02TpAdm.Value = "00"
        Else
            ' Same pad-and-keep-rightmost rule at width 2, e.g. "5" becomes "05".
            Reg2.Rais02TpAdm.Value = Strings.Right("00" & Trim(dsetrai.Fields("raiTpAdm").Value), 2)
        End If
        'Antes de gravar, retirar a vírgula do campo Salário
        Reg2.Rais02SalContr.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 7) & Strings.Right(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 2)
        ' Salary type, hours, CBO, employment bond and dismissal cause are copied as stored when
        ' present; only their null defaults are fixed-width strings.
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
        'Verifica se os campos de remuneração contém valores em branco, para substituir por zeros.
        Reg2.Rais02RemJan.Value = fFmtVlr7x2(dsetrai.Fields("raiRemJan").Value)
        ' Every monthly amount and both 13th-salary amounts use fFmtVlr7x2, while the termination
        ' and contribution amounts further down use fFmtVlr6x2.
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
        ' These columns and the ones below without an IsDBNull test are copied straight from the
        ' row, with no default.
        Reg2.Rais02MesAd13.Value = dsetrai.Fields("raiMesAd13").Value
        Reg2.Rais02Mes13Sal.Value = dsetrai.Fields("raiMes13Sal").Value
        Reg2.Rais02RacaCor.Value = dsetrai.Fields("raiRacacor").Value
        ' Only the exact value "0" maps to "2"; every other value maps to "1", and the original
        ' column value is still written to DeficFisico next.
        If dsetrai.Fields("raiDeficFisico").Value = "0" Then
            'raiDeficFisico informa se é portador de deficiência dentro do 1º trimestre: 1=Sim 2=Não
            Reg2.Rais02IdDeficiencia.Value = "2"
        Else
            Reg2.Rais02IdDeficiencia.Value = "1"
        End If
        Reg2.Rais02DeficFisico.Value = dsetrai.Fields("raiDeficFisico").Value
        Reg2.Rais02IndAlvara.Value = dsetrai.Fields("raiIndAlvara").Value
        Reg2.Rais02Sexo.Value = dsetrai.Fields("raiSexo").Value
        ' The notice-pay amount is formatted here, but in the record it is placed before Sexo,
        ' which is assigned after it.
        Reg2.Rais02AvPrevioInd.Value = fFmtVlr7x2(dsetrai.Fields("raiAvPrevioInd").Value)
        ' Each of the three leave slots follows the same rule: a null reason becomes "00" and a
        ' null start or end date becomes "0000".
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
        If IsDBNull(dsetrai.Fields("raiQtdeDiasAf").Value) Then
            Reg2.Rais02QtdeDiasAf.Value = "000"
        Else
            ' A present day count is masked to three digits, e.g. 45 becomes "045".
            Reg2.Rais02QtdeDiasAf.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiQtdeDiasAf").Value, "000", 0, 0)
        End If
        Reg2.Rais02ResFerias.Value = fFmtVlr6x2(dsetrai.Fields("raiResFerias").Value)
        Reg2.Rais02ResHorExtras.Value = fFmtVlr6x2(dsetrai.Fields("raiResHorExtras").Value)
        ' The month-count fields paired with the termination amounts are masked to two digits and
        ' have no null test.
        Reg2.Rais02ResHorExtrasM.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiResHorExtrasM").Value, "00", 0, 0)
        Reg2.Rais02ResAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResAcrSalar").Value)
        Reg2.Rais02ResAcrSalarM.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiResAcrSalarM").Value, "00", 0, 0)
        Reg2.Rais02ResOutrAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResOutrAcrSalar").Value)
        Reg2.Rais02ResOutrAcrSalarM.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiResOutrAcrSalarM").Value, "00", 0, 0)
        Reg2.Rais02ResMultaFGTS.Value = fFmtVlr6x2(dsetrai.Fields("raiResMultaFGTS").Value)
        ' Each contribution CNPJ is padded to 14 digits and is followed in the record by its
        ' amount.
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
        ' The work municipality code is padded to seven digits.
        Reg2.Rais02CodMunicipioTrabalho.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("raiCodMunicipioTrabalho").Value, "0000000", 0, 0)
        ' Monthly hours keep only the integer part: the value is formatted as "000.00" and Left
        ' takes 3 characters, e.g. 176.5 gives "176.50" and then "176".
        Reg2.Rais02HorasTrabJan.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJan").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabFev.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabFev").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabMar.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMar").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabAbr.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAbr").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabMai.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMai").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabJun.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJun").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabJul.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJul").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabAgo.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAgo").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabSet.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabSet").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabOut.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabOut").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabNov.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabNov").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabDez.Value = Strings.Left(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabDez").Value), "000.00", 0, 0), 3)
        Reg2.Rais02IndSindicalizado.Value = dsetrai.Fields("raiIndSindicalizado").Value
        ' The literal "Mt" precedes the registration number, and the closing "1" marks the last
        ' position of the record.
        Reg2.Rais02MatrTx.Value = "Mt"
        Reg2.Rais02Matric.Value = dsetrai.Fields("raiMatric").Value
        Reg2.Rais02UltPos.Value = "1"
        ' The concatenation order, not the assignment order above, defines the record layout. For
        ' example, MesAd13 sits between RemAd13 and Rem13Sal, and Sexo follows AvPrevioInd. Moving
        ' or resizing any piece shifts every field after it.
        Reg2Tx = Reg2.Rais02NumSeq.Value & Reg2.Rais02Cgc.Value & Reg2.Rais02Prefixo.Value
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
        Reg2Tx = Reg2Tx & Reg2.Rais02IndSindicalizado.Value
        Reg2Tx = Reg2Tx & Reg2.Rais02MatrTx.Value & Reg2.Rais02Matric.Value & Reg2.Rais02UltPos.Value
        ' Reg2Tx is not passed as an argument, so it must be complete in form-level state before
        ' this call; only a result of -1 is treated as failure.
        RsFun = fGravaRAIS(2)
        If RsFun = -1 Then
            fGeraReg2 = -1
            Exit Function
        End If
        ' UltTipo is updated only after a successful write, so a failed write leaves it at its
        ' previous value.
        UltTipo = 2
        Exit Function

Erro_Renamed:
        ' The context text passed for the message names the branch and the registration number of
        ' the current row.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-2 Filial: " & dsetrai.Fields("FilNroFilial").Value & " Matr.: " & dsetrai.Fields("raiMatric").Value)
            Case vbRetry
                ' Retry re-runs the statement that raised the error.
                Resume
            Case vbIgnore
                ' Ignore skips the failing statement and continues with the next one, so a skipped
                ' Reg2 field keeps whatever it last held.
                Resume Next
        End Select
        ' Any other answer from the error routine makes the call return -1.
        fGeraReg2 = -1
    End Function
End Class
