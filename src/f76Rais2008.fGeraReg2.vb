' Builds one fixed-width employee line of type "2" from the current row of dsetrai and then writes
' it through fGravaRAIS(2). Each column is read from dsetrai. Most nullable columns are replaced
' by a zero- or space-filled default, and the result is formatted and stored in a member of Reg2.
' Those members are then joined in a fixed order into the form-level string Reg2Tx. The method
' shares form state: it advances the counters vrRegDisq and vrNrSeq, reads iNroPrefixo and the
' option opTpProc(0), and sets UltTipo to 2 after a successful write. The caller must position
' dsetrai on the employee's row before each call.
Option Strict Off
Option Explicit On

Imports VBLibrary

Partial Friend Class f76Rais2008
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns -1 when fGravaRAIS reports a write error or when the error handler does not resume;
    ''' every other path leaves the Short result at its default of 0.
    ''' </summary>
    Private Function fGeraReg2() As Short
        ' Receives the action code chosen by oErr.CR_TrataErros in the error handler.
        Dim iCR As Short

        ' Any runtime error from here on, in a field read, a conversion or the write, jumps to
        ' Erro_Reg2 instead of reaching the caller.
        On Error GoTo Erro_Reg2

        'Inicializacao dos campos de trabalho
        vrRegDisq += 1

        ' Both counters are advanced before any field is read, so a call that later fails still
        ' uses up its sequence number; for example, vrNrSeq = 41 becomes 42 and is written as
        ' "000042".
        vrNrSeq += 1

        'Numero sequencial
        Reg2.Rais02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)

        'Numero de inscricao do estab. / CPF
        If opTpProc(0).Value = True Then
            ' With opTpProc(0) selected, the company type alone picks the number: type "1" uses
            ' the CGC and any other type uses the CEI, even when a CGC is present. Both are padded
            ' to 14 digits.
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        Else
            'Numero de inscricao do estab. / CEI
            If (Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value)) AndAlso (Trim(dsetrai.Fields("filCGCCompleto").Value) <> "") Then
                ' In the other mode, the CGC is used whenever it is non-null and not blank after
                ' Trim.
                Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                ' Only a null or all-blank CGC falls back to the CEI number.
                Reg2.Rais02Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
        End If

        'prefixo
        Reg2.Rais02Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)

        'constante 2
        Reg2.Rais02Tipo.Value = "2"

        'PIS/PASEP
        'Trata os empregados que nao tem PIS
        If IsDBNull(dsetrai.Fields("raiPisPasep").Value) Then
            ' A missing PIS becomes eleven zeros; a present value is copied as stored, with no
            ' padding or trimming.
            Reg2.Rais02PisPasep.Value = VB6Methods.String6(11, "0")
        Else
            Reg2.Rais02PisPasep.Value = dsetrai.Fields("raiPisPasep").Value
        End If

        'Nome do empregado
        If IsDBNull(dsetrai.Fields("raiNome").Value) Then
            ' A missing name becomes 52 spaces.
            Reg2.Rais02Nome.Value = Space(52)
        Else
            ' Prefixing "" turns the field into a string before accents are removed, and
            ' Strings.Left cuts longer names to 52 characters. It does not pad shorter ones.
            Reg2.Rais02Nome.Value = Strings.Left(oLib.CR_fEliminaAcentos("" & dsetrai.Fields("raiNome").Value, True), 52)
        End If

        'Data de nascimento
        If IsDBNull(dsetrai.Fields("raiDtNasc").Value) Then
            ' From here on, each null column gets a string of zeros of a fixed width, while a
            ' non-null value is copied unchanged, so its width depends on how the column is
            ' stored.
            Reg2.Rais02DtNasc.Value = VB6Methods.String6(8, "0")
        Else
            Reg2.Rais02DtNasc.Value = dsetrai.Fields("raiDtNasc").Value
        End If

        'Nacionalidade
        If IsDBNull(dsetrai.Fields("raiNacion").Value) Then
            Reg2.Rais02Nacion.Value = "00"
        Else
            Reg2.Rais02Nacion.Value = dsetrai.Fields("raiNacion").Value
        End If

        'Ano de chegada
        If IsDBNull(dsetrai.Fields("raiAnoCheg").Value) Then
            Reg2.Rais02AnoCheg.Value = "0000"
        Else
            Reg2.Rais02AnoCheg.Value = dsetrai.Fields("raiAnoCheg").Value
        End If

        'Grau de instrucao
        If IsDBNull(dsetrai.Fields("raiGrauInstr").Value) Then
            Reg2.Rais02GrauInstr.Value = "00"
        Else
            ' Unlike the neighbouring codes, a present education grade is reformatted to two
            ' digits, so 5 becomes "05".
            Reg2.Rais02GrauInstr.Value = VB6Methods.Format6(dsetrai.Fields("raiGrauInstr").Value, "00", 0, 0)
        End If

        'CPF
        If IsDBNull(dsetrai.Fields("raiCPF").Value) Then
            Reg2.Rais02CPF.Value = VB6Methods.String6(11, "0")
        Else
            Reg2.Rais02CPF.Value = dsetrai.Fields("raiCPF").Value
        End If

        'Numero da carteira de trabalho
        If IsDBNull(dsetrai.Fields("raiNumCart").Value) Then
            Reg2.Rais02NumCart.Value = VB6Methods.String6(8, "0")
        Else
            ' The value is trimmed first and then limited to 8 characters, so extra characters on
            ' the right are dropped.
            Reg2.Rais02NumCart.Value = Strings.Left(Trim(dsetrai.Fields("raiNumCart").Value), 8)
        End If

        'Serie da carteira de trabalho
        If IsDBNull(dsetrai.Fields("raiSerieCart").Value) Then
            Reg2.Rais02SerieCart.Value = VB6Methods.String6(5, "0")
        Else
            ' The series follows the same trim-then-cut rule, limited to 5 characters.
            Reg2.Rais02SerieCart.Value = Strings.Left(Trim(dsetrai.Fields("raiSerieCart").Value), 5)
        End If

        'Data de admissao
        If IsDBNull(dsetrai.Fields("raiDtAdm").Value) Then
            Reg2.Rais02DtAdm.Value = VB6Methods.String6(8, "0")
        Else
            Reg2.Rais02DtAdm.Value = dsetrai.Fields("raiDtAdm").Value
        End If

        'Tipo de admissao
        If IsDBNull(dsetrai.Fields("raiTpAdm").Value) Then
            ' Admission type, salary type and similar one-character codes default to a single "0".
            Reg2.Rais02TpAdm.Value = "0"
        Else
            Reg2.Rais02TpAdm.Value = dsetrai.Fields("raiTpAdm").Value
        End If

        'Salario contratual
        Reg2.Rais02SalContr.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 7) & Strings.Right(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiSalContr").Value), "0000000.00", 0, 0), 2)

        'Tipo de salario
        If IsDBNull(dsetrai.Fields("raiTipoSal").Value) Then
            Reg2.Rais02TipoSal.Value = "0"
        Else
            Reg2.Rais02TipoSal.Value = dsetrai.Fields("raiTipoSal").Value
        End If

        'Horas semanais de trabalho
        If IsDBNull(dsetrai.Fields("raiHoras").Value) Then
            Reg2.Rais02Horas.Value = "00"
        Else
            Reg2.Rais02Horas.Value = dsetrai.Fields("raiHoras").Value
        End If

        'CBO
        If IsDBNull(dsetrai.Fields("raiCBO").Value) Then
            ' A missing occupation code becomes six zeros; a present code is not padded.
            Reg2.Rais02CBO.Value = "000000"
        Else
            Reg2.Rais02CBO.Value = dsetrai.Fields("raiCBO").Value
        End If

        'Vinculo com a empresa
        If IsDBNull(dsetrai.Fields("raiVincEmpr").Value) Then
            Reg2.Rais02VincEmpr.Value = "00"
        Else
            Reg2.Rais02VincEmpr.Value = dsetrai.Fields("raiVincEmpr").Value
        End If

        'Causa do desligamento
        If IsDBNull(dsetrai.Fields("raiCausaDeslig").Value) Then
            Reg2.Rais02CausaDeslig.Value = "00"
        Else
            Reg2.Rais02CausaDeslig.Value = dsetrai.Fields("raiCausaDeslig").Value
        End If

        'Data do desligamento
        If IsDBNull(dsetrai.Fields("raiDtDeslig").Value) Then
            ' A missing dismissal date gets four zeros, not the eight used for birth and admission
            ' dates.
            Reg2.Rais02DtDeslig.Value = "0000"
        Else
            Reg2.Rais02DtDeslig.Value = dsetrai.Fields("raiDtDeslig").Value
        End If

        'Remuneracao de janeiro a dezembro incluindo o 13 salario no ultimo mes
        'e 20% sobre o 13 salario
        'Formata e pega tambem o primeiro digito do valor para demonstrar corretamente
        'salarios acima de R$ 99.999,99.
        Reg2.Rais02RemJan.Value = fFmtVlr7x2(dsetrai.Fields("raiRemJan").Value)
        ' February to December repeat the January pattern. The raw column value, null or not, goes
        ' straight to fFmtVlr7x2 with no IsDBNull check here.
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
        ' The 13th-salary advance and the 13th salary use the same fFmtVlr7x2 formatter as the
        ' monthly amounts.
        Reg2.Rais02RemAd13.Value = fFmtVlr7x2(dsetrai.Fields("raiRemAd13").Value)
        Reg2.Rais02Rem13Sal.Value = fFmtVlr7x2(dsetrai.Fields("raiRem13Sal").Value)

        'Mes de adiantamento da 1a. parcela do 13 salario
        Reg2.Rais02MesAd13.Value = dsetrai.Fields("raiMesAd13").Value

        'Mes de pagamento do 13 salario
        Reg2.Rais02Mes13Sal.Value = dsetrai.Fields("raiMes13Sal").Value

        'Cor/raca
        Reg2.Rais02RacaCor.Value = dsetrai.Fields("raiRacacor").Value

        'Portador de deficiencia fisica
        If dsetrai.Fields("raiDeficFisico").Value = "0" Then
            ' Only the exact value "0" gives indicator "2"; any other value gives "1".
            Reg2.Rais02IdDeficiencia.Value = "2"
        Else
            Reg2.Rais02IdDeficiencia.Value = "1"
        End If

        ' The raw deficiency code is kept in its own field next to the indicator derived from it.
        Reg2.Rais02DeficFisico.Value = dsetrai.Fields("raiDeficFisico").Value

        'Indicador de entrega do Alvara  "N" nao e sim e "D" ||Desligado
        Reg2.Rais02IndAlvara.Value = dsetrai.Fields("raiIndAlvara").Value

        'Sexo
        Reg2.Rais02Sexo.Value = dsetrai.Fields("raiSexo").Value
        'Aviso previo indenizado (layout da Rais 2008)
        Reg2.Rais02AvPrevioInd.Value = fFmtVlr7x2(dsetrai.Fields("raiAvPrevioInd").Value)

        'Motivos de afastamentos
        'RAIS 2008
        'Codigo do motivo de afastamento 1
        If IsDBNull(dsetrai.Fields("raiMotAf1").Value) Then
            ' Each of the three leave periods follows the same scheme: the motive code defaults to
            ' "00", and the start and end dates default to "0000".
            Reg2.Rais02MotAf1.Value = "00"
        Else
            Reg2.Rais02MotAf1.Value = dsetrai.Fields("raiMotAf1").Value
        End If

        'Data de inicio do periodo de afastamento 1
        If IsDBNull(dsetrai.Fields("raiDtIniAf1").Value) Then
            Reg2.Rais02DtIniAf1.Value = "0000"
        Else
            Reg2.Rais02DtIniAf1.Value = dsetrai.Fields("raiDtIniAf1").Value
        End If

        'Data de fim do periodo de afastamento 1
        If IsDBNull(dsetrai.Fields("raiDtFimAf1").Value) Then
            Reg2.Rais02DtFimAf1.Value = "0000"
        Else
            Reg2.Rais02DtFimAf1.Value = dsetrai.Fields("raiDtFimAf1").Value
        End If

        'Codigo do motivo de afastamento 2
        If IsDBNull(dsetrai.Fields("raiMotAf2").Value) Then
            Reg2.Rais02MotAf2.Value = "00"
        Else
            Reg2.Rais02MotAf2.Value = dsetrai.Fields("raiMotAf2").Value
        End If

        'Data de inicio do periodo de afastamento 2
        If IsDBNull(dsetrai.Fields("raiDtIniAf2").Value) Then
            Reg2.Rais02DtIniAf2.Value = "0000"
        Else
            Reg2.Rais02DtIniAf2.Value = dsetrai.Fields("raiDtIniAf2").Value
        End If

        'Data de fim do periodo de afastamento 2
        If IsDBNull(dsetrai.Fields("raiDtFimAf2").Value) Then
            Reg2.Rais02DtFimAf2.Value = "0000"
        Else
            Reg2.Rais02DtFimAf2.Value = dsetrai.Fields("raiDtFimAf2").Value
        End If

        'Codigo do motivo de afastamento 3
        If IsDBNull(dsetrai.Fields("raiMotAf3").Value) Then
            Reg2.Rais02MotAf3.Value = "00"
        Else
            Reg2.Rais02MotAf3.Value = dsetrai.Fields("raiMotAf3").Value
        End If

        'Data de inicio do periodo de afastamento 3
        If IsDBNull(dsetrai.Fields("raiDtIniAf3").Value) Then
            Reg2.Rais02DtIniAf3.Value = "0000"
        Else
            Reg2.Rais02DtIniAf3.Value = dsetrai.Fields("raiDtIniAf3").Value
        End If

        'Data de fim do periodo de afastamento 3
        If IsDBNull(dsetrai.Fields("raiDtFimAf3").Value) Then
            Reg2.Rais02DtFimAf3.Value = "0000"
        Else
            Reg2.Rais02DtFimAf3.Value = dsetrai.Fields("raiDtFimAf3").Value
        End If

        'Quantidade totais de dias de afastamento
        If IsDBNull(dsetrai.Fields("raiQtdeDiasAf").Value) Then
            Reg2.Rais02QtdeDiasAf.Value = "000"
        Else
            ' The total leave days are reformatted to three digits, so 7 becomes "007"; null gives
            ' "000".
            Reg2.Rais02QtdeDiasAf.Value = VB6Methods.Format6(dsetrai.Fields("raiQtdeDiasAf").Value, "000", 0, 0)
        End If
        'Fim dos campos REG2 de 2007

        'RAIS 2008 REG2 (Exigencias da Rais 2008:Resumo do salario contratual e outros proventos
        'Valor do 1/3 ferias
        Reg2.Rais02ResFerias.Value = fFmtVlr6x2(dsetrai.Fields("raiResFerias").Value)

        'Valor das horas extras
        Reg2.Rais02ResHorExtras.Value = fFmtVlr6x2(dsetrai.Fields("raiResHorExtras").Value)

        'Mes de Pagto das horas extras
        Reg2.Rais02ResHorExtrasM.Value = VB6Methods.Format6(dsetrai.Fields("raiResHorExtrasM").Value, "00", 0, 0)

        'Valor dos Adicionais Noturno, Insalubridade, Periculosidade e outros com pagam basicos
        Reg2.Rais02ResAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResAcrSalar").Value)

        'Mes de Pagto dos adicionais
        Reg2.Rais02ResAcrSalarM.Value = VB6Methods.Format6(dsetrai.Fields("raiResAcrSalarM").Value, "00", 0, 0)

        'Outros Valores
        Reg2.Rais02ResOutrAcrSalar.Value = fFmtVlr6x2(dsetrai.Fields("raiResOutrAcrSalar").Value)

        'Mes do outros Valores
        Reg2.Rais02ResOutrAcrSalarM.Value = VB6Methods.Format6(dsetrai.Fields("raiResOutrAcrSalarM").Value, "00", 0, 0)

        'Valor da multa do FGTS
        Reg2.Rais02ResMultaFGTS.Value = fFmtVlr6x2(dsetrai.Fields("raiResMultaFGTS").Value)
        'Fim dos campos de 2008 REG2
        'Contribuicao Sindical Confederada, Assistencial e Associativa.Rais2007
        Reg2.Rais02CNPJContrAssociativa1.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssociativa1").Value, "00000000000000", 0, 0)
        ' Each contribution is a pair of a 14-digit CNPJ and an amount from fFmtVlr6x2. The five
        ' pairs are later concatenated in the same order: associative 1, associative 2, union,
        ' assistance and confederative.
        Reg2.Rais02ValorContrAssociativa1.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssociativa1").Value)
        Reg2.Rais02CNPJContrAssociativa2.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssociativa2").Value, "00000000000000", 0, 0)
        Reg2.Rais02ValorContrAssociativa2.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssociativa2").Value)
        Reg2.Rais02CNPJContrSindical.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrSindical").Value, "00000000000000", 0, 0)
        Reg2.Rais02ValorContrSindical.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrSindical").Value)
        Reg2.Rais02CNPJContrAssistencial.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrAssistencial").Value, "00000000000000", 0, 0)
        Reg2.Rais02ValorContrAssistencial.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrAssistencial").Value)
        Reg2.Rais02CNPJContrConfederativa.Value = VB6Methods.Format6(dsetrai.Fields("raiCNPJContrConfederativa").Value, "00000000000000", 0, 0)
        Reg2.Rais02ValorContrConfederativa.Value = fFmtVlr6x2(dsetrai.Fields("raiValorContrConfederativa").Value)
        ' The work municipality code is padded to seven digits.
        Reg2.Rais02CodMunicipioTrabalho.Value = VB6Methods.Format6(dsetrai.Fields("raiCodMunicipioTrabalho").Value, "0000000", 0, 0)
        ' Each month's hours use the pattern "000.00", and Strings.Left keeps the first three
        ' characters, so the fraction is dropped. For example, 176.5 formats as "176.50" and is
        ' written as "176". The contractual salary instead keeps both its integer and decimal
        ' digits.
        Reg2.Rais02HorasTrabJan.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJan").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabFev.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabFev").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabMar.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMar").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabAbr.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAbr").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabMai.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabMai").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabJun.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJun").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabJul.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabJul").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabAgo.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabAgo").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabSet.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabSet").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabOut.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabOut").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabNov.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabNov").Value), "000.00", 0, 0), 3)
        Reg2.Rais02HorasTrabDez.Value = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(dsetrai.Fields("raiHorasTrabDez").Value), "000.00", 0, 0), 3)
        ' The union-member indicator is copied with no null default.
        Reg2.Rais02IndSindicalizado.Value = dsetrai.Fields("raiIndSindicalizado").Value
        ' Identificacao do empregado no REG2
        Reg2.Rais02MatrTx.Value = "Mt"
        ' The registration number follows the constant text "Mt" and is copied without padding.
        Reg2.Rais02Matric.Value = dsetrai.Fields("raiMatric").Value
        ' The last position is fixed at "1" for every line.
        Reg2.Rais02UltPos.Value = "1"

        ' The line has no separators, so each field's position depends on the widths of all fields
        ' before it. Changing one width or the order shifts everything after it. The order here
        ' differs from the assignment order above; for example, MesAd13 sits between RemAd13 and
        ' Rem13Sal, and Sexo comes after AvPrevioInd.
        Reg2Tx = Reg2.Rais02NumSeq.Value & Reg2.Rais02Cgc.Value & Reg2.Rais02Prefixo.Value
        Reg2Tx &= Reg2.Rais02Tipo.Value & Reg2.Rais02PisPasep.Value & Reg2.Rais02Nome.Value
        Reg2Tx &= Reg2.Rais02DtNasc.Value & Reg2.Rais02Nacion.Value & Reg2.Rais02AnoCheg.Value
        Reg2Tx &= Reg2.Rais02GrauInstr.Value & Reg2.Rais02CPF.Value
        Reg2Tx &= Reg2.Rais02NumCart.Value & Reg2.Rais02SerieCart.Value & Reg2.Rais02DtAdm.Value
        Reg2Tx &= Reg2.Rais02TpAdm.Value & Reg2.Rais02SalContr.Value & Reg2.Rais02TipoSal.Value
        Reg2Tx &= Reg2.Rais02Horas.Value & Reg2.Rais02CBO.Value & Reg2.Rais02VincEmpr.Value
        Reg2Tx &= Reg2.Rais02CausaDeslig.Value & Reg2.Rais02DtDeslig.Value & Reg2.Rais02RemJan.Value
        Reg2Tx &= Reg2.Rais02RemFev.Value & Reg2.Rais02RemMar.Value & Reg2.Rais02RemAbr.Value
        Reg2Tx &= Reg2.Rais02RemMai.Value & Reg2.Rais02RemJun.Value & Reg2.Rais02RemJul.Value
        Reg2Tx &= Reg2.Rais02RemAgo.Value & Reg2.Rais02RemSet.Value & Reg2.Rais02RemOut.Value
        Reg2Tx &= Reg2.Rais02RemNov.Value & Reg2.Rais02RemDez.Value & Reg2.Rais02RemAd13.Value
        Reg2Tx &= Reg2.Rais02MesAd13.Value & Reg2.Rais02Rem13Sal.Value & Reg2.Rais02Mes13Sal.Value
        Reg2Tx &= Reg2.Rais02RacaCor.Value & Reg2.Rais02IdDeficiencia.Value & Reg2.Rais02DeficFisico.Value
        Reg2Tx &= Reg2.Rais02IndAlvara.Value & Reg2.Rais02AvPrevioInd.Value
        Reg2Tx &= Reg2.Rais02Sexo.Value
        Reg2Tx &= Reg2.Rais02MotAf1.Value & Reg2.Rais02DtIniAf1.Value & Reg2.Rais02DtFimAf1.Value
        Reg2Tx &= Reg2.Rais02MotAf2.Value & Reg2.Rais02DtIniAf2.Value & Reg2.Rais02DtFimAf2.Value
        Reg2Tx &= Reg2.Rais02MotAf3.Value & Reg2.Rais02DtIniAf3.Value & Reg2.Rais02DtFimAf3.Value
        Reg2Tx &= Reg2.Rais02QtdeDiasAf.Value
        Reg2Tx &= Reg2.Rais02ResFerias.Value & Reg2.Rais02ResHorExtras.Value
        Reg2Tx &= Reg2.Rais02ResHorExtrasM.Value & Reg2.Rais02ResAcrSalar.Value
        Reg2Tx &= Reg2.Rais02ResAcrSalarM.Value & Reg2.Rais02ResOutrAcrSalar.Value
        Reg2Tx &= Reg2.Rais02ResOutrAcrSalarM.Value & Reg2.Rais02ResMultaFGTS.Value
        Reg2Tx &= Reg2.Rais02CNPJContrAssociativa1.Value & Reg2.Rais02ValorContrAssociativa1.Value
        Reg2Tx &= Reg2.Rais02CNPJContrAssociativa2.Value & Reg2.Rais02ValorContrAssociativa2.Value
        Reg2Tx &= Reg2.Rais02CNPJContrSindical.Value & Reg2.Rais02ValorContrSindical.Value
        Reg2Tx &= Reg2.Rais02CNPJContrAssistencial.Value & Reg2.Rais02ValorContrAssistencial.Value
        Reg2Tx &= Reg2.Rais02CNPJContrConfederativa.Value & Reg2.Rais02ValorContrConfederativa.Value
        Reg2Tx &= Reg2.Rais02CodMunicipioTrabalho.Value
        Reg2Tx &= Reg2.Rais02HorasTrabJan.Value & Reg2.Rais02HorasTrabFev.Value & Reg2.Rais02HorasTrabMar.Value
        Reg2Tx &= Reg2.Rais02HorasTrabAbr.Value & Reg2.Rais02HorasTrabMai.Value & Reg2.Rais02HorasTrabJun.Value
        Reg2Tx &= Reg2.Rais02HorasTrabJul.Value & Reg2.Rais02HorasTrabAgo.Value & Reg2.Rais02HorasTrabSet.Value
        Reg2Tx &= Reg2.Rais02HorasTrabOut.Value & Reg2.Rais02HorasTrabNov.Value & Reg2.Rais02HorasTrabDez.Value
        Reg2Tx &= Reg2.Rais02IndSindicalizado.Value
        Reg2Tx &= Reg2.Rais02MatrTx.Value & Reg2.Rais02Matric.Value & Reg2.Rais02UltPos.Value

        'Gravacao do Registro no disco
        RsFun = fGravaRAIS(2)

        ' Only the value -1 from fGravaRAIS counts as failure; any other return is treated as a
        ' successful write.
        Select Case RsFun

            Case -1     'Erro na gravacao
                ' On a write failure, UltTipo is left unchanged and the caller receives -1.
                fGeraReg2 = -1
                Exit Function

            Case Else
                'Demarcacao do ultimo tipo gravado
                UltTipo = 2

        End Select

        ' The success path ends here, with UltTipo set to 2 and the result still 0.
        Exit Function

Erro_Reg2:

        ' The context text passed to the handler names the branch and the employee's registration.
        ' Building it reads dsetrai again.
        iCR = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-2 Filial: " & dsetrai.Fields("FilNroFilial").Value & " Matr.: " & dsetrai.Fields("raiMatric").Value)
        Select Case iCR

            ' Code 4 re-executes the statement that failed.
            Case 4
                Resume

            ' Code 5 skips the failing statement and continues with the next one.
            Case 5
                Resume Next

        End Select

        'Codigo para comportamento padrao em caso de erro
        fGeraReg2 = -1

        ' Any other handler code abandons the line and returns the -1 set just above.
        Exit Function

    End Function
End Class
