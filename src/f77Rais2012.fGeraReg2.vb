' Builds one fixed-width text line for a worker, the type-2 record, from the current row of the
' `dsetrai` dataset and passes it to the class's write routine. Each field of the `Reg2` structure
' is filled in turn, with zero- or space-filled defaults when a column is null. The fields are
' then joined in a fixed order into `Reg2Tx` before `fGravaRAIS(2)` is called. The counters
' `vrRegDisq` and `vrNrSeq` go up on entry, and `UltTipo` is set to 2 only after the write
' succeeds. The caller must position `dsetrai` on the worker's row first; the function also reads
' `opTpProc` and `iNroPrefixo` from the form.
Imports VBLibrary

Partial Friend Class f77Rais2012
    Inherits VBLibrary.VB6Form

#Region "Funções do Reg-2 Trabalhador"
    ''' <summary>
    ''' Takes no parameters; every input comes from class-level state. The Short result is 0 on
    ''' success and -1 on failure, and callers test for -1.
    ''' </summary>
    Private Function fGeraReg2() As Short
        ' Any runtime error below jumps to `ERR_fGeraReg2`, where the shared error handler decides
        ' whether to retry, skip or abort.
        On Error GoTo ERR_fGeraReg2

        ' Both counters advance before any field is built, so a record that later fails to write
        ' still uses up its counts.
        vrRegDisq += 1
        ' The new counter value becomes the six-digit sequence at the start of the line; for
        ' example, 41 becomes 42 and is written as "000042".
        vrNrSeq += 1

        ' Numero de Sequencia
        Reg2.Rais02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)

        ' CGC ou CEI
        If opTpProc(0).Value = True Then
            ' When `opTpProc(0)` is selected, only the company type picks the identifier. "1"
            ' takes `filCGCCompleto` and any other value takes `filCEINumero`, with no blank
            ' check.
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                ' The 14-zero mask left-pads a shorter number, so 123456789 becomes
                ' "00000000123456789" trimmed to fourteen digits, "00000123456789".
                Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                ' This branch also uses the 14-digit mask, so both identifiers take up the same
                ' width in the line.
                Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        ElseIf IsDBNull(dsetrai.Fields("filCGCCompleto").Value) = False Then
            ' In the other mode, a CGC that is non-null but blank (for example "   ", which `Trim`
            ' turns into "") falls back to the CEI number.
            If Trim(dsetrai.Fields("filCGCCompleto").Value) = "" Then
                ' Blank CGC: the CEI is used, padded to 14 digits.
                Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            Else
                ' Non-blank CGC wins over CEI in this mode.
                Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            End If
        Else
            ' A null CGC also falls back to CEI, so in this mode the CEI is used whenever no CGC
            ' text is present.
            Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
        End If

        ' Prefixo
        Reg2.Rais02Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)

        ' Tipo de Registro
        Reg2.Rais02Tipo.Value = "2"

        ' PIS/PASEP
        If IsDBNull(dsetrai.Fields("raiPisPasep").Value) = True Then
            ' A null PIS is written as eleven zeros so the field still takes its slot.
            Reg2.Rais02PisPasep.Value = VB6Methods.String6(11, "0")
        Else
            ' A non-null PIS is copied as stored, without padding, so its width comes from the
            ' database value.
            Reg2.Rais02PisPasep.Value = dsetrai.Fields("raiPisPasep").Value
        End If

        ' Nome do Empregado
        If IsDBNull(dsetrai.Fields("raiNome").Value) Then
            ' A null name becomes 52 spaces, keeping the positions of the fields after it.
            Reg2.Rais02Nome.Value = Space(52)
        Else
            ' Accents are removed before the cut to 52 characters, so the cut counts the cleaned
            ' characters.
            Reg2.Rais02Nome.Value = Strings.Left(oLib.CR_fEliminaAcentos(dsetrai.Fields("raiNome").Value, True), 52)
        End If

        ' Data de Nascimento
        If IsDBNull(dsetrai.Fields("raiDtNasc").Value) Then
            ' A null birth date becomes eight zeros.
            Reg2.Rais02DtNasc.Value = VB6Methods.String6(8, "0")
        Else
            ' A non-null date is taken as stored, and its width depends on the column's content.
            Reg2.Rais02DtNasc.Value = dsetrai.Fields("raiDtNasc").Value
        End If

        ' Codigo da Nacionalidade
        If IsDBNull(dsetrai.Fields("raiNacion").Value) Then
            ' Null nationality defaults to "00".
            Reg2.Rais02Nacion.Value = "00"
        Else
            Reg2.Rais02Nacion.Value = dsetrai.Fields("raiNacion").Value
        End If

        ' Ano de Chegada ao Brasil
        If IsDBNull(dsetrai.Fields("raiAnoCheg").Value) Then
            ' Null arrival year defaults to four zeros.
            Reg2.Rais02AnoCheg.Value = "0000"
        Else
            Reg2.Rais02AnoCheg.Value = dsetrai.Fields("raiAnoCheg").Value
        End If

        ' Grau de Instrução
        If IsDBNull(dsetrai.Fields("raiGrauInstr").Value) Then
            ' Null education level defaults to "00".
            Reg2.Rais02GrauInstr.Value = "00"
        Else
            ' Non-null values go through the two-digit mask, so 7 becomes "07".
            Reg2.Rais02GrauInstr.Value = VB6Methods.Format6(dsetrai.Fields("raiGrauInstr").Value, "00", 0, 0)
        End If

        ' CPF
        If IsDBNull(dsetrai.Fields("raiCPF").Value) Then
            ' A null CPF becomes eleven zeros.
            Reg2.Rais02CPF.Value = VB6Methods.String6(11, "0")
        Else
            ' A non-null CPF is copied as stored, without padding.
            Reg2.Rais02CPF.Value = dsetrai.Fields("raiCPF").Value
        End If

        ' Numero da Carteira de Trabalho
        If IsDBNull(dsetrai.Fields("raiNumCart").Value) Then
            ' A null card number becomes eight zeros.
            Reg2.Rais02NumCart.Value = VB6Methods.String6(8, "0")
        Else
            ' Zeros are prefixed and the rightmost eight characters kept. "12345" becomes
            ' "00012345", and a longer value such as "123456789" keeps "23456789".
            Reg2.Rais02NumCart.Value = Strings.Right("00000000" & Trim(dsetrai.Fields("raiNumCart").Value), 8)
        End If

        ' Serie da Carteira de Trabalho
        If IsDBNull(dsetrai.Fields("raiSerieCart").Value) Then
            ' A null series becomes five zeros.
            Reg2.Rais02SerieCart.Value = VB6Methods.String6(5, "0")
        Else
            ' The same pad-and-keep-right rule as the card number, over five characters, so "42"
            ' becomes "00042".
            Reg2.Rais02SerieCart.Value = Strings.Right("00000" & Trim(dsetrai.Fields("raiSerieCart").Value), 5)
        End If

        ' Data de Admissao
        If IsDBNull(dsetrai.Fields("raiDtAdm").Value) Then
            ' A null admission date becomes eight zeros.
            Reg2.Rais02DtAdm.Value = VB6Methods.String6(8, "0")
        Else
            Reg2.Rais02DtAdm.Value = dsetrai.Fields("raiDtAdm").Value
        End If

        ' Tipo de Admissao
        If IsDBNull(dsetrai.Fields("raiTpAdm").Value) Then
            ' A null admission type defaults to "00".
            Reg2.Rais02TpAdm.Value = "00"
        Else
            ' Pads to two characters: "7" becomes "07", and "123" keeps "23".
            Reg2.Rais02TpAdm.Value = Strings.Right("00" & Trim(dsetrai.Fields("raiTpAdm").Value), 2)
        End If

        ' Salario Contratual
        Reg2.Rais02SalContr.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 7) _
                                  & Strings.Right(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 2)

        ' Tipo de Remuneracao Contratual
        If IsDBNull(dsetrai.Fields("raiTipoSal").Value) Then
            ' A null remuneration type defaults to a single "0".
            Reg2.Rais02TipoSal.Value = "0"
        Else
            Reg2.Rais02TipoSal.Value = dsetrai.Fields("raiTipoSal").Value
        End If

        ' Horas Semanais Contratuais
        If IsDBNull(dsetrai.Fields("raiHoras").Value) Then
            ' Null weekly hours default to "00"; a non-null value is copied as stored.
            Reg2.Rais02Horas.Value = "00"
        Else
            Reg2.Rais02Horas.Value = dsetrai.Fields("raiHoras").Value
        End If

        ' Codigo do Cargo - CBO
        If IsDBNull(dsetrai.Fields("raiCBO").Value) Then
            ' A null CBO code becomes six zeros.
            Reg2.Rais02CBO.Value = "000000"
        Else
            Reg2.Rais02CBO.Value = dsetrai.Fields("raiCBO").Value
        End If

        ' Vinculo Empregaticio Principal
        If IsDBNull(dsetrai.Fields("raiVincEmpr").Value) Then
            ' A null employment-link code defaults to "00".
            Reg2.Rais02VincEmpr.Value = "00"
        Else
            Reg2.Rais02VincEmpr.Value = dsetrai.Fields("raiVincEmpr").Value
        End If

        ' Causa do Desligamento
        If IsDBNull(dsetrai.Fields("raiCausaDeslig").Value) Then
            ' A null termination cause defaults to "00".
            Reg2.Rais02CausaDeslig.Value = "00"
        Else
            Reg2.Rais02CausaDeslig.Value = dsetrai.Fields("raiCausaDeslig").Value
        End If

        ' Data do Desligamento
        If IsDBNull(dsetrai.Fields("raiDtDeslig").Value) Then
            ' A null termination date defaults to four zeros, not the eight used for the other
            ' dates above.
            Reg2.Rais02DtDeslig.Value = "0000"
        Else
            Reg2.Rais02DtDeslig.Value = dsetrai.Fields("raiDtDeslig").Value
        End If

        ' Remuneracao de Janeiro
        Reg2.Rais02RemJan.Value = fFmtVlr7x2(dsetrai.Fields("raiRemJan").Value)

        ' Remuneracao de Fevereiro
        Reg2.Rais02RemFev.Value = fFmtVlr7x2(dsetrai.Fields("raiRemFev").Value)

        ' Remuneracao de Marco
        Reg2.Rais02RemMar.Value = fFmtVlr7x2(dsetrai.Fields("raiRemMar").Value)

        ' Remuneracao de Abril
        Reg2.Rais02RemAbr.Value = fFmtVlr7x2(dsetrai.Fields("raiRemAbr").Value)

        ' Remuneracao de Maio
        Reg2.Rais02RemMai.Value = fFmtVlr7x2(dsetrai.Fields("raiRemMai").Value)

        ' Remuneracao de Junho
        Reg2.Rais02RemJun.Value = fFmtVlr7x2(dsetrai.Fields("raiRemJun").Value)

        ' Remuneracao de Julho
        Reg2.Rais02RemJul.Value = fFmtVlr7x2(dsetrai.Fields("raiRemJul").Value)

        ' Remuneracao de Agosto
        Reg2.Rais02RemAgo.Value = fFmtVlr7x2(dsetrai.Fields("raiRemAgo").Value)

        ' Remuneracao de Setembro
        Reg2.Rais02RemSet.Value = fFmtVlr7x2(dsetrai.Fields("raiRemSet").Value)

        ' Remuneracao de Outubro
        Reg2.Rais02RemOut.Value = fFmtVlr7x2(dsetrai.Fields("raiRemOut").Value)

        ' Remuneracao de Novembro
        Reg2.Rais02RemNov.Value = fFmtVlr7x2(dsetrai.Fields("raiRemNov").Value)

        ' Remuneracao de Dezembro
        Reg2.Rais02RemDez.Value = fFmtVlr7x2(dsetrai.Fields("raiRemDez").Value)

        ' Remuneração Adicional de 13. Salário
        Reg2.Rais02RemAd13.Value = fFmtVlr7x2(dsetrai.Fields("raiRemAd13").Value)

        ' Remuneração de 13. Salário
        Reg2.Rais02Rem13Sal.Value = fFmtVlr7x2(dsetrai.Fields("raiRem13Sal").Value)

        ' Mes de Adiantamento do 13. Salario
        Reg2.Rais02MesAd13.Value = dsetrai.Fields("raiMesAd13").Value

        ' Mes de Pagamento do 13. Salario
        Reg2.Rais02Mes13Sal.Value = dsetrai.Fields("raiMes13Sal").Value

        ' Raca Cor
        Reg2.Rais02RacaCor.Value = dsetrai.Fields("raiRacacor").Value

        ' Indicativo de Deficiencia
        If dsetrai.Fields("raiDeficFisico").Value = "0" Then
            ' The indicator is derived from the same column written next. Exactly "0" gives "2",
            ' and any other value gives "1".
            Reg2.Rais02IdDeficiencia.Value = "2"
        Else
            ' Reached for every value of `raiDeficFisico` other than "0".
            Reg2.Rais02IdDeficiencia.Value = "1"
        End If

        ' Deficiencia Fisica
        Reg2.Rais02DeficFisico.Value = dsetrai.Fields("raiDeficFisico").Value

        ' Portador de Alvara Judicial
        Reg2.Rais02IndAlvara.Value = dsetrai.Fields("raiIndAlvara").Value

        ' Sexo
        Reg2.Rais02Sexo.Value = dsetrai.Fields("raiSexo").Value

        ' Aviso Previo Indenizado
        Reg2.Rais02AvPrevioInd.Value = fFmtVlr7x2(dsetrai.Fields("raiAvPrevioInd").Value)

        ' Tipo de 1. Afastamento
        If IsDBNull(dsetrai.Fields("raiMotAf1").Value) Then
            ' All three absence slots follow the same null defaults: "00" for the motive and
            ' "0000" for each start and end date.
            Reg2.Rais02MotAf1.Value = "00"
        Else
            ' A non-null motive is copied as stored.
            Reg2.Rais02MotAf1.Value = dsetrai.Fields("raiMotAf1").Value
        End If

        ' Data de Inicio do 1. Afastamento
        If IsDBNull(dsetrai.Fields("raiDtIniAf1").Value) Then
            ' A null start of the first absence is written as "0000".
            Reg2.Rais02DtIniAf1.Value = "0000"
        Else
            Reg2.Rais02DtIniAf1.Value = dsetrai.Fields("raiDtIniAf1").Value
        End If

        ' Data de Final do 1. Afastamento
        If IsDBNull(dsetrai.Fields("raiDtFimAf1").Value) Then
            ' A null end of the first absence is written as "0000".
            Reg2.Rais02DtFimAf1.Value = "0000"
        Else
            Reg2.Rais02DtFimAf1.Value = dsetrai.Fields("raiDtFimAf1").Value
        End If

        ' Tipo de 2. Afastamento
        If IsDBNull(dsetrai.Fields("raiMotAf2").Value) Then
            ' The second absence slot repeats the first slot's defaults.
            Reg2.Rais02MotAf2.Value = "00"
        Else
            Reg2.Rais02MotAf2.Value = dsetrai.Fields("raiMotAf2").Value
        End If

        ' Data de Inicio do 2. Afastamento
        If IsDBNull(dsetrai.Fields("raiDtIniAf2").Value) Then
            Reg2.Rais02DtIniAf2.Value = "0000"
        Else
            Reg2.Rais02DtIniAf2.Value = dsetrai.Fields("raiDtIniAf2").Value
        End If

        ' Data de Final do 2. Afastamento
        If IsDBNull(dsetrai.Fields("raiDtFimAf2").Value) Then
            Reg2.Rais02DtFimAf2.Value = "0000"
        Else
            Reg2.Rais02DtFimAf2.Value = dsetrai.Fields("raiDtFimAf2").Value
        End If

        ' Tipo de 3. Afastamento
        If IsDBNull(dsetrai.Fields("raiMotAf3").Value) Then
            ' The third absence slot repeats the same defaults.
            Reg2.Rais02MotAf3.Value = "00"
        Else
            Reg2.Rais02MotAf3.Value = dsetrai.Fields("raiMotAf3").Value
        End If

        ' Data de Inicio do 3. Afastamento
        If IsDBNull(dsetrai.Fields("raiDtIniAf3").Value) Then
            Reg2.Rais02DtIniAf3.Value = "0000"
        Else
            Reg2.Rais02DtIniAf3.Value = dsetrai.Fields("raiDtIniAf3").Value
        End If

        ' Data de Final do 3. Afastamento
        If IsDBNull(dsetrai.Fields("raiDtFimAf3").Value) Then
            Reg2.Rais02DtFimAf3.Value = "0000"
        Else
            Reg2.Rais02DtFimAf3.Value = dsetrai.Fields("raiDtFimAf3").Value
        End If

        ' Quantidade Total de Dias de Afastamento
        If IsDBNull(dsetrai.Fields("raiQtdeDiasAf").Value) Then
            ' A null total of absence days becomes "000".
            Reg2.Rais02QtdeDiasAf.Value = "000"
        Else
            ' The three-digit mask pads the count, so 45 becomes "045".
            Reg2.Rais02QtdeDiasAf.Value = VB6Methods.Format6(dsetrai.Fields("raiQtdeDiasAf").Value, "000", 0, 0)
        End If

        ' Resumo da Folha de Pagamento para o Empregado
        ' Resumo - Ferias
        Reg2.Rais02ResFerias.Value = fFmtVlr6x2(dsetrai.Fields("raiResFerias").Value)

        ' Resumo - Horas Extras
        Reg2.Rais02ResHorExtras.Value = fFmtVlr6x2(dsetrai.Fields("raiResHorExtras").Value)

        ' Resumo - Mes de Horas Extras
        Reg2.Rais02ResHorExtrasM.Value = VB6Methods.Format6(dsetrai.Fields("raiResHorExtrasM").Value, "00", 0, 0)

        ' Resumo - Acrescimos Salariais
        Reg2.Rais02ResAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResAcrSalar").Value)

        ' Resumo - Mes de Acrescimos Salariais
        Reg2.Rais02ResAcrSalarM.Value = VB6Methods.Format6(dsetrai.Fields("raiResAcrSalarM").Value, "00", 0, 0)

        ' Resumo - Outros Acrescimos Salariais
        Reg2.Rais02ResOutrAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResOutrAcrSalar").Value)

        ' Resumo - Mes de Outros Acrescimos Salariais
        Reg2.Rais02ResOutrAcrSalarM.Value = VB6Methods.Format6(dsetrai.Fields("raiResOutrAcrSalarM").Value, "00", 0, 0)

        ' Resumo - Multa do FGTS
        Reg2.Rais02ResMultaFGTS.Value = fFmtVlr6x2(dsetrai.Fields("raiResMultaFGTS").Value)

        ' CNPJ da Contribuicao Associativa 1
        Reg2.Rais02CNPJContrAssociativa1.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssociativa1").Value, "00000000000000", 0, 0)

        ' Valor da Contribuicao Associativa 1
        Reg2.Rais02ValorContrAssociativa1.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssociativa1").Value)

        ' CNPJ da Contribuicao Associativa 2
        Reg2.Rais02CNPJContrAssociativa2.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssociativa2").Value, "00000000000000", 0, 0)

        ' Valor da Contribuicao Associativa 2
        Reg2.Rais02ValorContrAssociativa2.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssociativa2").Value)

        ' CNPJ do Sindicato
        Reg2.Rais02CNPJContrSindical.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrSindical").Value, "00000000000000", 0, 0)

        ' Valor da Contribuicao Sindical
        Reg2.Rais02ValorContrSindical.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrSindical").Value)

        ' CNPJ da Contribuicao Assistencial
        Reg2.Rais02CNPJContrAssistencial.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssistencial").Value, "00000000000000", 0, 0)

        ' Valor da Contribuicao Assistencial
        Reg2.Rais02ValorContrAssistencial.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssistencial").Value)

        ' CNPJ da Contribuicao Confederativa
        Reg2.Rais02CNPJContrConfederativa.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrConfederativa").Value, "00000000000000", 0, 0)

        ' Valor da Contribuicao Confederativa
        Reg2.Rais02ValorContrConfederativa.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrConfederativa").Value)

        ' Codigo do Municipio de Trabalho
        Reg2.Rais02CodMunicipioTrabalho.Value = VB6Methods.Format6(dsetrai.Fields("raiCodMunicipioTrabalho").Value, "0000000", 0, 0)

        ' Horas de Trabalho de Janeiro
        Reg2.Rais02HorasTrabJan.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJan").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Fevereiro
        Reg2.Rais02HorasTrabFev.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabFev").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Marco
        Reg2.Rais02HorasTrabMar.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMar").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Abril
        Reg2.Rais02HorasTrabAbr.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAbr").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Maio
        Reg2.Rais02HorasTrabMai.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMai").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Junho
        Reg2.Rais02HorasTrabJun.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJun").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Julho
        Reg2.Rais02HorasTrabJul.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJul").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Agosto
        Reg2.Rais02HorasTrabAgo.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAgo").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Setembro
        Reg2.Rais02HorasTrabSet.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabSet").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Outubro
        Reg2.Rais02HorasTrabOut.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabOut").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Novembro
        Reg2.Rais02HorasTrabNov.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabNov").Value), "000.00", 0, 0), 3)

        ' Horas de Trabalho de Dezembro
        Reg2.Rais02HorasTrabDez.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabDez").Value), "000.00", 0, 0), 3)

        ' Indicador de Trabalhador Sindicalizado
        Reg2.Rais02IndSindicalizado.Value = dsetrai.Fields("raiIndSindicalizado").Value

        ' Numero da Matricula
        Reg2.Rais02MatrTx.Value = "Mt"
        ' The matricula is copied as stored, right after the literal "Mt" set on the line above.
        Reg2.Rais02Matric.Value = dsetrai.Fields("raiMatric").Value

        ' Ultima Posicao
        Reg2.Rais02UltPos.Value = "1"

        ' Cria a string para montar o texto ASCII e gravar o registro no BD
        Reg2Tx = Reg2.Rais02NumSeq.Value _
               & Reg2.Rais02Cgc.Value _
               & Reg2.Rais02Prefixo.Value
        ' The order of this chain, not the order of the assignments, fixes each field's position
        ' in the line. Moving or adding a field means editing this chain, not just the assignment
        ' block.
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02Tipo.Value _
               & Reg2.Rais02PisPasep.Value _
               & Reg2.Rais02Nome.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02DtNasc.Value _
               & Reg2.Rais02Nacion.Value _
               & Reg2.Rais02AnoCheg.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02GrauInstr.Value _
               & Reg2.Rais02CPF.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02NumCart.Value _
               & Reg2.Rais02SerieCart.Value _
               & Reg2.Rais02DtAdm.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02TpAdm.Value _
               & Reg2.Rais02SalContr.Value _
               & Reg2.Rais02TipoSal.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02Horas.Value _
               & Reg2.Rais02CBO.Value _
               & Reg2.Rais02VincEmpr.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02CausaDeslig.Value _
               & Reg2.Rais02DtDeslig.Value _
               & Reg2.Rais02RemJan.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02RemFev.Value _
               & Reg2.Rais02RemMar.Value _
               & Reg2.Rais02RemAbr.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02RemMai.Value _
               & Reg2.Rais02RemJun.Value _
               & Reg2.Rais02RemJul.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02RemAgo.Value _
               & Reg2.Rais02RemSet.Value _
               & Reg2.Rais02RemOut.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02RemNov.Value _
               & Reg2.Rais02RemDez.Value _
               & Reg2.Rais02RemAd13.Value
        ' `MesAd13` is appended between `RemAd13` and `Rem13Sal`, although it was assigned after
        ' both.
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02MesAd13.Value _
               & Reg2.Rais02Rem13Sal.Value _
               & Reg2.Rais02Mes13Sal.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02RacaCor.Value _
               & Reg2.Rais02IdDeficiencia.Value _
               & Reg2.Rais02DeficFisico.Value
        ' `AvPrevioInd` is appended before `Sexo`, the reverse of the assignment order.
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02IndAlvara.Value _
               & Reg2.Rais02AvPrevioInd.Value
        ' `Sexo` comes right after `AvPrevioInd` and before the first absence slot.
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02Sexo.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02MotAf1.Value _
               & Reg2.Rais02DtIniAf1.Value _
               & Reg2.Rais02DtFimAf1.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02MotAf2.Value _
               & Reg2.Rais02DtIniAf2.Value _
               & Reg2.Rais02DtFimAf2.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02MotAf3.Value _
               & Reg2.Rais02DtIniAf3.Value _
               & Reg2.Rais02DtFimAf3.Value
        ' The absence-day total follows the three absence slots.
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02QtdeDiasAf.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02ResFerias.Value _
               & Reg2.Rais02ResHorExtras.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02ResHorExtrasM.Value _
               & Reg2.Rais02ResAcrSalar.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02ResAcrSalarM.Value _
               & Reg2.Rais02ResOutrAcrSalar.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02ResOutrAcrSalarM.Value _
               & Reg2.Rais02ResMultaFGTS.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02CNPJContrAssociativa1.Value _
               & Reg2.Rais02ValorContrAssociativa1.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02CNPJContrAssociativa2.Value _
               & Reg2.Rais02ValorContrAssociativa2.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02CNPJContrSindical.Value _
               & Reg2.Rais02ValorContrSindical.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02CNPJContrAssistencial.Value _
               & Reg2.Rais02ValorContrAssistencial.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02CNPJContrConfederativa.Value _
               & Reg2.Rais02ValorContrConfederativa.Value
        ' The municipality code sits between the contribution pairs and the twelve monthly hour
        ' fields.
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02CodMunicipioTrabalho.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02HorasTrabJan.Value _
               & Reg2.Rais02HorasTrabFev.Value _
               & Reg2.Rais02HorasTrabMar.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02HorasTrabAbr.Value _
               & Reg2.Rais02HorasTrabMai.Value _
               & Reg2.Rais02HorasTrabJun.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02HorasTrabJul.Value _
               & Reg2.Rais02HorasTrabAgo.Value _
               & Reg2.Rais02HorasTrabSet.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02HorasTrabOut.Value _
               & Reg2.Rais02HorasTrabNov.Value _
               & Reg2.Rais02HorasTrabDez.Value
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02IndSindicalizado.Value
        ' The line ends with the literal "Mt", the matricula and the closing "1" from
        ' `Rais02UltPos`.
        Reg2Tx = Reg2Tx _
               & Reg2.Rais02MatrTx.Value _
               & Reg2.Rais02Matric.Value _
               & Reg2.Rais02UltPos.Value

        ' Grava texto ASCII no BD
        RsFun = fGravaRAIS(2)
        ' The write routine signals failure with -1, and that is the only result checked here.
        If RsFun = -1 Then
            ' Failure is passed to the caller, and `UltTipo` keeps its previous value because the
            ' update below is skipped.
            fGeraReg2 = -1
            Exit Function
        End If

        ' Atualiza tipo de registro anterior
        UltTipo = 2

        'Retorno de Sucesso
        fGeraReg2 = 0
        ' Without this exit the success path would fall into the error handler and overwrite the 0
        ' with -1.
        Exit Function

' Reached from any runtime error in the body. The counters have already been incremented by then.
ERR_fGeraReg2:
        ' The handler receives the error number, its message and a context text built from the
        ' branch number and the matricula of the current row. The number it returns selects the
        ' recovery.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-2 Filial: " _
               & dsetrai.Fields("FilNroFilial").Value & " Matr.: " _
               & dsetrai.Fields("raiMatric").Value)
            ' 4 means retry.
            Case 4 ' Repetir
                ' `Resume` re-runs the statement that raised the error; if it fails again, control
                ' comes back to this handler.
                Resume
            ' 5 means continue.
            Case 5 ' Continuar
                ' `Resume Next` skips the failing statement, so the field it was assigning keeps
                ' whatever value it already held, and the build goes on.
                Resume Next
        End Select
        ' Any other handler result aborts the record with -1.
        fGeraReg2 = -1
        Exit Function

    End Function
#End Region
End Class
