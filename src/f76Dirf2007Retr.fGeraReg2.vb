' Builds the type "2" records of a fixed-width DIRF text file for the payee held in oDrf, under
' the CGC in filialCGCCompleto, and passes each one to fGravaDirf. For reference years up to 2006
' it writes one record, with the four deduction kinds summed into each slot's deduction column.
' For later years the first record carries zero deductions. Up to two more records may follow: one
' splitting Dp, PrevOfic and PensaoAl across the three columns, and one carrying PrevPriv alone.
' Each record advances vrRegDisq and vrNrSeq and adds its amounts into vtDirf, so these form
' fields keep running state between calls. A -1 from the writer or from the error handler stops
' the routine.
Imports VBLibrary

Partial Friend Class f76Dirf2007Retr
    Inherits VBLibrary.VB6Form

#Region "Rotinas Internas"
    ''' <summary>
    ''' Returns -1 when fGravaDirf returns -1 or the error handler gives up. The skip test leaves
    ''' the Short default 0, and the end of the routine sets 0 explicitly. When no PrevPriv record
    ''' is needed, it returns whatever the most recent fGravaDirf call gave. It reads oDrf,
    ''' txeAnoRef, opSitEst, vtSitEst and filialCGCCompleto, and writes RegDirf02, RegDirf02Tx,
    ''' vrRegDisq, vrNrSeq and vtDirf. So oDrf must already hold the current payee's amounts when it
    ''' is called.
    ''' </summary>
    Private Function fGeraReg2() As Short
        ' Any run-time error in the body jumps to ProcError, where the value returned by
        ' CR_TrataErros decides whether to retry the statement, skip it, or return -1.
        On Error GoTo ProcError
        ' No record is written, and 0 is returned, when opSitEst(2) is set, or when opSitEst(3) is
        ' set and the vtSitEst entry for oDrf.NroFilial is "E". VB's Or and And evaluate both
        ' operands. So vtSitEst(oDrf.NroFilial) is read even when opSitEst(2) alone decides, and
        ' an index outside vtSitEst raises an error that goes to ProcError.
        If opSitEst(2).Value Or (opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E") Then
            Exit Function
        End If

        '---------------------------------------------------
        'Rend. Tributáveis  : Mensais acumulados (1 a 12)
        '---------------------------------------------------
        vrRegDisq += 1
        ' Both counters advance once per record. vrNrSeq becomes the 8-digit sequence field, so it
        ' must be increased before the record is formatted. vrRegDisq is only counted in this
        ' routine, never read.
        vrNrSeq += 1
        ' Inside this block the leading-dot names are oDrf amounts for slots 01 to 13: Rend, IR,
        ' and the four deduction kinds Dp, PrevOfic, PensaoAl and PrevPriv.
        With oDrf
            'SEPARA VALORES - (PAGTOS MANUAIS E DEPENDENTES  /  PENSÃO ALIMENTICIA)
            'EXIBE APENAS CAMPOS REFERENTES á PREVIDENCIA OFICIAL NO MESMO QUADRO

            ' IRPF retido, na fonte, sobre rendimentos do trabalho assalariado e de proventos de
            '                         aposentadoria, reserva remunerada ou reforma e pensão, a partir das informações
            '                         prestadas ao Plano Gerador 2.02;                                                              (Apendice II Anexo Único Item 3)

            '----------------------------------------------------------------  CAMPOS AGLUTINADOS NESTE QUADRO
            'DECIMO TERCEIRO SALARIO - CLT
            'PREVIDENCIA PRIVADA
            '---------------------------------------------------------------- OS CAMPOS DE PREVIDENCIA PRIV E PENSAO
            'ALIMENTICIA EH INFORMADO TAMBEM NO PROPRIO QUADRO
            'DURANTE O ANO

            'Validação Layout 05.2007
            '---------------------------------------------------------------------------------------------
            'PARA EXERCICIO ANTERIOR A 2007  E  05.2007 (IN RFB Nº 805 DE 27 DE OUTUBRO DE 2007)
            '---------------------------------------------------------------------------------------------

            Dim vrDedManualDp01 As Double
            ' One local per slot 01 to 13 holds the amount written to that slot's deduction column
            ' and added to vtDirf column 2. Both branches below set all thirteen.
            Dim vrDedManualDp02 As Double
            Dim vrDedManualDp03 As Double
            Dim vrDedManualDp04 As Double
            Dim vrDedManualDp05 As Double
            Dim vrDedManualDp06 As Double
            Dim vrDedManualDp07 As Double
            Dim vrDedManualDp08 As Double
            Dim vrDedManualDp09 As Double
            Dim vrDedManualDp10 As Double
            Dim vrDedManualDp11 As Double
            Dim vrDedManualDp12 As Double
            Dim vrDedManualDp13 As Double

            ' Val reads the reference year from txeAnoRef; a blank or non-numeric entry gives 0
            ' and so takes the up-to-2006 path. Up to 2006, each slot's deduction is the sum of
            ' its four kinds. For example, Dp 100.00, PrevOfic 50.00, PensaoAl 0 and PrevPriv
            ' 25.00 give 175.00 for that slot.
            If Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) <= 2006 Then
                'QUADRO DE DEDUCOES
                vrDedManualDp01 = .DedDp01 + .DedPrevOfic01 + .DedPensaoAl01 + .DedPrevPriv01
                vrDedManualDp02 = .DedDp02 + .DedPrevOfic02 + .DedPensaoAl02 + .DedPrevPriv02
                vrDedManualDp03 = .DedDp03 + .DedPrevOfic03 + .DedPensaoAl03 + .DedPrevPriv03
                vrDedManualDp04 = .DedDp04 + .DedPrevOfic04 + .DedPensaoAl04 + .DedPrevPriv04
                vrDedManualDp05 = .DedDp05 + .DedPrevOfic05 + .DedPensaoAl05 + .DedPrevPriv05
                vrDedManualDp06 = .DedDp06 + .DedPrevOfic06 + .DedPensaoAl06 + .DedPrevPriv06
                vrDedManualDp07 = .DedDp07 + .DedPrevOfic07 + .DedPensaoAl07 + .DedPrevPriv07
                vrDedManualDp08 = .DedDp08 + .DedPrevOfic08 + .DedPensaoAl08 + .DedPrevPriv08
                vrDedManualDp09 = .DedDp09 + .DedPrevOfic09 + .DedPensaoAl09 + .DedPrevPriv09
                vrDedManualDp10 = .DedDp10 + .DedPrevOfic10 + .DedPensaoAl10 + .DedPrevPriv10
                vrDedManualDp11 = .DedDp11 + .DedPrevOfic11 + .DedPensaoAl11 + .DedPrevPriv11
                vrDedManualDp12 = .DedDp12 + .DedPrevOfic12 + .DedPensaoAl12 + .DedPrevPriv12
                vrDedManualDp13 = .DedDp13 + .DedPrevOfic13 + .DedPensaoAl13 + .DedPrevPriv13
            Else 'PARA EXERCICIO POS 2006

                ' From 2007 on, the first record carries zero in every deduction column. The
                ' deduction kinds go instead into the separate records built after the first
                ' write, so they are not summed here.
                vrDedManualDp01 = 0
                vrDedManualDp02 = 0
                vrDedManualDp03 = 0
                vrDedManualDp04 = 0
                vrDedManualDp05 = 0
                vrDedManualDp06 = 0
                vrDedManualDp07 = 0
                vrDedManualDp08 = 0
                vrDedManualDp09 = 0
                vrDedManualDp10 = 0
                vrDedManualDp11 = 0
                vrDedManualDp12 = 0
                vrDedManualDp13 = 0

            End If
            'VALIDAÇÃO PARA EXERCICIO POS 2006
            '----------------------------------------------------------------------
            ' SALÁRIO FIXO MENSAL....: 0000000000000,00 A 99999999999999,99  (15-Numérico)
            ' IRRF ......................: 0000000000000,00 A 99999999999999,00  (15-Numérico)
            ' TOTAL RENDIMENTO 2......: 0000000000000,00 A 99999999999999,99  (15-Numérico)
            ' CONTRIBUIÇÃO INSS ........: 0000000000000,00 A 99999999999999,99  (15-Numérico)
            ' IRRF .........................: 0000000000000,00 A 99999999999999,00  (15-Numérico)
            ' RENDIMENTO I..............: 0000000000000,00 A 99999999999999,99  (15-Numérico)
            ' CONTRIBUIÇÃO .............: 0000000000000,00 A 99999999999999,99  (15-Numérico)
            ' IRRF .........................: 0000000000000,00 A 99999999999999,00  (15-Numérico)
            ' PENSAO ALIMENTICIA.....: 0000000000000,00 A 99999999999999,99  (15-Numérico)
            ' IRRF DECIMO TERCEIRO.: 0000000000000,00 A 99999999999999,00  (15-Numérico)
            ' SITUAÇÃO DO REG........: 0                                                           (1-Numérico)
            ' DEDUÇÕES ..................: 0                                                           (1-Numérico)

            'Conteúdo do Campo 9 do Registro 2:
            'Deverá ser preenchido com:
            '- “0” (Zero) para os Rendimentos Tributáveis de Dezembro ou da rescisão do contrato de
            'trabalho prestado a Preposto de Missão Diplomática ou Repartição Consular de países
            'estrangeiros (situação n.º 03 constante do campo 3 do registro 1);
            '- “1” (Um), para os rendimentos do Décimo Terceiro Salário; ou
            '- “2” (Dois), para os rendimentos Isentos relativos à Previdência Privada e à Pensão
            'Alimentícia.

            'Conteúdo do Campo 10 do Registro 2:
            'Deverá ser preenchido com:
            '- “0” (Zero) para os Rendimentos Tributáveis de Dezembro ou da rescisão do contrato de
            'trabalho prestado a Preposto de Missão Diplomática ou Repartição Consular de países
            'estrangeiros (situação n.º 03 constante do campo 3 do registro 1); ou
            '- “1” (Um) nos registros que contenham informações relativas ao Décimo Terceiro Salário;


            RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
            ' The sequence field set just above is vrNrSeq zero-padded to 8 digits, so 37 becomes
            ' 00000037. The header fields assigned in these lines are set only here. The later
            ' records of the same call reuse them, because RegDirf02 keeps its values until they
            ' are reassigned.
            RegDirf02.Dir02Tipo.Value = "2"
            ' The CGC is zero-padded to 14 digits.
            RegDirf02.Dir02Cgc.Value = VB6Methods.Format6(filialCGCCompleto, "00000000000000", 0, 0)
            ' The retention code is zero-padded to 4 digits, so 42 becomes 0042.
            RegDirf02.Dir02CodRet.Value = VB6Methods.Format6(.CodRetencao, "0000", 0, 0)
            ' TipoPessoa and Identificacao are copied as stored in oDrf, with no width formatting
            ' applied here.
            RegDirf02.Dir02EspBenef.Value = .TipoPessoa
            RegDirf02.Dir02CpfCgc.Value = .Identificacao
            ' NomeBenef goes through CR_fEliminaAcentos with True, and the returned text is stored
            ' with no padding applied here.
            RegDirf02.Dir02NomeBenef.Value = CR77Lib.oLib.CR_fEliminaAcentos(.NomeBenef, True)
            ' Every amount follows the same pattern. The value is formatted with 13 integer digits
            ' and 2 decimals, then the first 13 and last 2 characters are joined. This drops the
            ' decimal separator and leaves a 15-digit field with two implied decimals: 1234.5
            ' formats as 0000000001234.50 and is written 000000000123450. A value needing more
            ' than 13 integer digits gives a longer string, and the join keeps its first 13
            ' characters plus the decimals, dropping the digits in between.
            RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(.Rend01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend01, "0000000000000.00", 0, 0), 2)
            ' Deduction columns take the local sums chosen above rather than an oDrf field. So
            ' from 2007 on they hold fifteen zeros for every slot.
            RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp01, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(.IR01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR01, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(.Rend02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend02, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp02, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(.IR02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR02, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(.Rend03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend03, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp03, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(.IR03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR03, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(.Rend04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend04, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp04, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(.IR04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR04, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(.Rend05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend05, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp05, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(.IR05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR05, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(.Rend06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend06, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp06, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(.IR06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR06, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(.Rend07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend07, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp07, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(.IR07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR07, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(.Rend08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend08, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp08, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(.IR08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR08, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(.Rend09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend09, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp09, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(.IR09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR09, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(.Rend10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend10, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp10, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(.IR10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR10, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(.Rend11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend11, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp11, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(.IR11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR11, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(.Rend12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend12, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp12, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(.IR12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR12, "0000000000000.00", 0, 0), 2)
            ' Slot 13 uses the same three-column pattern as slots 01 to 12. That gives 39 amount
            ' fields of 15 characters each, 585 characters in all.
            RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(.Rend13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.Rend13, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(vrDedManualDp13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedManualDp13, "0000000000000.00", 0, 0), 2)
            RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(.IR13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.IR13, "0000000000000.00", 0, 0), 2)
            ' The first flag is 0 in all three record variants; only the deduction flag tells them
            ' apart.
            RegDirf02.Dir02IdSitRend.Value = "0"  'RENDIMENTOS TRIBUTAVEIS DE DEZEMBRO
            ' The deduction flag follows the same year split: a single space up to 2006, and 0
            ' afterwards. The later records use 1 and 2.
            If Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) <= 2006 Then
                RegDirf02.Dir02IdSitDed.Value = " "      'ESPACO
            Else
                RegDirf02.Dir02IdSitDed.Value = "0"  'DEDUCOES DE DEZEMBRO
            End If
            ' The trailing fields are eight spaces, the literal "Mt:", NroMatrExterno zero-padded
            ' to 9 digits, and the final character 9. These four assignments are repeated with the
            ' same values for each later record.
            RegDirf02.Dir02UsoSRF.Value = Space(8)
            RegDirf02.Dir02TxMAtr.Value = "Mt:"
            RegDirf02.Dir02Matri.Value = VB6Methods.Format6(.NroMatrExterno, "000000000", 0, 0)
            RegDirf02.Dir02Fill02.Value = "9"
            'Acumula os valores para registro 7
            vtDirf(1, 1) = vtDirf(1, 1) + .Rend01
            ' vtDirf is indexed by slot 1 to 13 and by column 1 to 3, matching the Rend, Dedc and
            ' IRRF columns of the record. Every record this routine writes adds exactly what it
            ' put in each column, so each total equals the sum of the amounts written in that
            ' position. Nothing here resets vtDirf, so the totals grow across calls. They are
            ' added before fGravaDirf runs.
            vtDirf(1, 2) = vtDirf(1, 2) + vrDedManualDp01
            vtDirf(1, 3) = vtDirf(1, 3) + .IR01
            vtDirf(2, 1) = vtDirf(2, 1) + .Rend02
            vtDirf(2, 2) = vtDirf(2, 2) + vrDedManualDp02
            vtDirf(2, 3) = vtDirf(2, 3) + .IR02
            vtDirf(3, 1) = vtDirf(3, 1) + .Rend03
            vtDirf(3, 2) = vtDirf(3, 2) + vrDedManualDp03
            vtDirf(3, 3) = vtDirf(3, 3) + .IR03
            vtDirf(4, 1) = vtDirf(4, 1) + .Rend04
            vtDirf(4, 2) = vtDirf(4, 2) + vrDedManualDp04
            vtDirf(4, 3) = vtDirf(4, 3) + .IR04
            vtDirf(5, 1) = vtDirf(5, 1) + .Rend05
            vtDirf(5, 2) = vtDirf(5, 2) + vrDedManualDp05
            vtDirf(5, 3) = vtDirf(5, 3) + .IR05
            vtDirf(6, 1) = vtDirf(6, 1) + .Rend06
            vtDirf(6, 2) = vtDirf(6, 2) + vrDedManualDp06
            vtDirf(6, 3) = vtDirf(6, 3) + .IR06
            vtDirf(7, 1) = vtDirf(7, 1) + .Rend07
            vtDirf(7, 2) = vtDirf(7, 2) + vrDedManualDp07
            vtDirf(7, 3) = vtDirf(7, 3) + .IR07
            vtDirf(8, 1) = vtDirf(8, 1) + .Rend08
            vtDirf(8, 2) = vtDirf(8, 2) + vrDedManualDp08
            vtDirf(8, 3) = vtDirf(8, 3) + .IR08
            vtDirf(9, 1) = vtDirf(9, 1) + .Rend09
            vtDirf(9, 2) = vtDirf(9, 2) + vrDedManualDp09
            vtDirf(9, 3) = vtDirf(9, 3) + .IR09
            vtDirf(10, 1) = vtDirf(10, 1) + .Rend10
            vtDirf(10, 2) = vtDirf(10, 2) + vrDedManualDp10
            vtDirf(10, 3) = vtDirf(10, 3) + .IR10
            vtDirf(11, 1) = vtDirf(11, 1) + .Rend11
            vtDirf(11, 2) = vtDirf(11, 2) + vrDedManualDp11
            vtDirf(11, 3) = vtDirf(11, 3) + .IR11
            vtDirf(12, 1) = vtDirf(12, 1) + .Rend12
            vtDirf(12, 2) = vtDirf(12, 2) + vrDedManualDp12
            vtDirf(12, 3) = vtDirf(12, 3) + .IR12
            vtDirf(13, 1) = vtDirf(13, 1) + .Rend13
            vtDirf(13, 2) = vtDirf(13, 2) + vrDedManualDp13
            vtDirf(13, 3) = vtDirf(13, 3) + .IR13
        End With

        'prepara o registro para gravação
        RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
        ' RegDirf02Tx is restarted by the assignment just above, then extended in fixed layout
        ' order. The order is sequence, type, CGC, retention code, EspBenef, CpfCgc and NomeBenef,
        ' then Rend, Dedc and IRRF for slots 01 to 13, then the two flags and the trailer.
        ' Reordering these lines changes the file layout. fGravaDirf receives only the record
        ' type, so RegDirf02Tx must be fully built before that call.
        RegDirf02Tx += RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
        RegDirf02Tx += RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
        RegDirf02Tx += RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
        RegDirf02Tx += RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
        RegDirf02Tx += RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
        RegDirf02Tx += RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value
        RegDirf02Tx += RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value
        RegDirf02Tx += RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value
        RegDirf02Tx += RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value
        RegDirf02Tx += RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value
        RegDirf02Tx += RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value
        RegDirf02Tx += RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value
        RegDirf02Tx += RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value
        RegDirf02Tx += RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value
        RegDirf02Tx += RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value
        RegDirf02Tx += RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value
        RegDirf02Tx += RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value
        RegDirf02Tx += RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value
        RegDirf02Tx += RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value
        RegDirf02Tx += RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value
        RegDirf02Tx += RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value
        RegDirf02Tx += RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value
        ' The two one-character flags sit between slot 13 and the eight-space filler. The space
        ' used up to 2006 keeps the same width as the digit used afterwards.
        RegDirf02Tx += RegDirf02.Dir02IdSitRend.Value
        RegDirf02Tx += RegDirf02.Dir02IdSitDed.Value
        RegDirf02Tx += RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value
        RegDirf02Tx += RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value

        'grava o registro
        fGeraReg2 = fGravaDirf(2)
        ' A -1 from the writer is returned at once, and no later record of this payee is written.
        ' The counters and vtDirf already include the record that was being written.
        If fGeraReg2 = -1 Then Exit Function

        'Dirf 2007 / alterações
        'Verificar os casos onde exista dedução por previdência privada no ano
        'na rescisão. Nestes casos criar 3a ocorrência

        If Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) <= 2006 Then 'Se anoref menor ou igual a 2006 não imprime 3a ocorrencia. Se maior ou igual a 2007 imprime 3a ocorrencia
            'FUNCIONA ATÉ EXERCICIO 2006
        Else

            '---------------------------------------------------------------------------------------------
            'PARA EXERCICIO POS 2006
            '---------------------------------------------------------------------------------------------

            Dim vrDedPrev As Double = 0

            ' From 2007 on, a second record is written only when Dp, PrevOfic and PensaoAl, summed
            ' over all 13 slots, total more than zero. PrevPriv is left out because it gets its
            ' own record below. For example, DedDp05 = 189.59 with everything else zero gives
            ' 189.59, so the record is written. A zero or negative total skips it.
            With oDrf
                vrDedPrev += .DedPrevOfic01 + .DedDp01 + .DedPensaoAl01
                vrDedPrev += .DedPrevOfic02 + .DedDp02 + .DedPensaoAl02
                vrDedPrev += .DedPrevOfic03 + .DedDp03 + .DedPensaoAl03
                vrDedPrev += .DedPrevOfic04 + .DedDp04 + .DedPensaoAl04
                vrDedPrev += .DedPrevOfic05 + .DedDp05 + .DedPensaoAl05
                vrDedPrev += .DedPrevOfic06 + .DedDp06 + .DedPensaoAl06
                vrDedPrev += .DedPrevOfic07 + .DedDp07 + .DedPensaoAl07
                vrDedPrev += .DedPrevOfic08 + .DedDp08 + .DedPensaoAl08
                vrDedPrev += .DedPrevOfic09 + .DedDp09 + .DedPensaoAl09
                vrDedPrev += .DedPrevOfic10 + .DedDp10 + .DedPensaoAl10
                vrDedPrev += .DedPrevOfic11 + .DedDp11 + .DedPensaoAl11
                vrDedPrev += .DedPrevOfic12 + .DedDp12 + .DedPensaoAl12
                vrDedPrev += .DedPrevOfic13 + .DedDp13 + .DedPensaoAl13
            End With
            'Verifica se existe algum valor para prepara a 3a ocorrencia
            If vrDedPrev <= 0 Then
            Else
                '3a ocorrencia se houver

                vrRegDisq += 1
                ' The second record takes its own sequence number and counter step.
                vrNrSeq += 1

                With oDrf
                    ' Among the header fields only the sequence is renewed. Type, CGC, retention
                    ' code, EspBenef, CpfCgc and NomeBenef still hold the first record's values.
                    RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
                    ' In this record the three columns are reused per slot: the Rend column
                    ' carries PrevOfic, the Dedc column carries Dp, and the IRRF column carries
                    ' PensaoAl. All 39 amount fields are reassigned, so no amount from the first
                    ' record carries over.
                    RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic01, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(.DedDp01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp01, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl01, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic02, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(.DedDp02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp02, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl02, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic03, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(.DedDp03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp03, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl03, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic04, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(.DedDp04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp04, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl04, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic05, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(.DedDp05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp05, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl05, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic06, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(.DedDp06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp06, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl06, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic07, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(.DedDp07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp07, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl07, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic08, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(.DedDp08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp08, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl08, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic09, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(.DedDp09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp09, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl09, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic10, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(.DedDp10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp10, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl10, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic11, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(.DedDp11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp11, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl11, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic12, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(.DedDp12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp12, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl12, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(.DedPrevOfic13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevOfic13, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(.DedDp13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedDp13, "0000000000000.00", 0, 0), 2)
                    RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(.DedPensaoAl13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPensaoAl13, "0000000000000.00", 0, 0), 2)

                    ' The first flag stays 0 and the deduction flag is 1, which sets this
                    ' breakdown record apart from the first record's space or 0.
                    RegDirf02.Dir02IdSitRend.Value = "0"  'RENDIMENTOS TRIBUTAVEIS DE DEZEMBRO
                    RegDirf02.Dir02IdSitDed.Value = "1" 'DEDUCOES DEZEMBRO  = ""   " PARA EXERCICIO ANTERIOR A 2007
                    RegDirf02.Dir02UsoSRF.Value = Space(8)
                    RegDirf02.Dir02TxMAtr.Value = "Mt:"
                    RegDirf02.Dir02Matri.Value = VB6Methods.Format6(.NroMatrExterno, "000000000", 0, 0)
                    RegDirf02.Dir02Fill02.Value = "9"

                    'Acumula os valores para registro 7
                    vtDirf(1, 1) = vtDirf(1, 1) + .DedPrevOfic01
                    ' Slot 1 shows the pattern for all 13 slots. The additions follow the column
                    ' reuse above, so column 1 gains PrevOfic, column 2 gains Dp and column 3
                    ' gains PensaoAl. These add on top of the Rend, deduction and IR totals the
                    ' first record already added.
                    vtDirf(1, 2) = vtDirf(1, 2) + .DedDp01
                    vtDirf(1, 3) = vtDirf(1, 3) + .DedPensaoAl01

                    vtDirf(2, 1) = vtDirf(2, 1) + .DedPrevOfic02
                    vtDirf(2, 2) = vtDirf(2, 2) + .DedDp02
                    vtDirf(2, 3) = vtDirf(2, 3) + .DedPensaoAl02

                    vtDirf(3, 1) = vtDirf(3, 1) + .DedPrevOfic03
                    vtDirf(3, 2) = vtDirf(3, 2) + .DedDp03
                    vtDirf(3, 3) = vtDirf(3, 3) + .DedPensaoAl03

                    vtDirf(4, 1) = vtDirf(4, 1) + .DedPrevOfic04
                    vtDirf(4, 2) = vtDirf(4, 2) + .DedDp04
                    vtDirf(4, 3) = vtDirf(4, 3) + .DedPensaoAl04

                    vtDirf(5, 1) = vtDirf(5, 1) + .DedPrevOfic05
                    vtDirf(5, 2) = vtDirf(5, 2) + .DedDp05
                    vtDirf(5, 3) = vtDirf(5, 3) + .DedPensaoAl05

                    vtDirf(6, 1) = vtDirf(6, 1) + .DedPrevOfic06
                    vtDirf(6, 2) = vtDirf(6, 2) + .DedDp06
                    vtDirf(6, 3) = vtDirf(6, 3) + .DedPensaoAl06

                    vtDirf(7, 1) = vtDirf(7, 1) + .DedPrevOfic07
                    vtDirf(7, 2) = vtDirf(7, 2) + .DedDp07
                    vtDirf(7, 3) = vtDirf(7, 3) + .DedPensaoAl07

                    vtDirf(8, 1) = vtDirf(8, 1) + .DedPrevOfic08
                    vtDirf(8, 2) = vtDirf(8, 2) + .DedDp08
                    vtDirf(8, 3) = vtDirf(8, 3) + .DedPensaoAl08

                    vtDirf(9, 1) = vtDirf(9, 1) + .DedPrevOfic09
                    vtDirf(9, 2) = vtDirf(9, 2) + .DedDp09
                    vtDirf(9, 3) = vtDirf(9, 3) + .DedPensaoAl09

                    vtDirf(10, 1) = vtDirf(10, 1) + .DedPrevOfic10
                    vtDirf(10, 2) = vtDirf(10, 2) + .DedDp10
                    vtDirf(10, 3) = vtDirf(10, 3) + .DedPensaoAl10

                    vtDirf(11, 1) = vtDirf(11, 1) + .DedPrevOfic11
                    vtDirf(11, 2) = vtDirf(11, 2) + .DedDp11
                    vtDirf(11, 3) = vtDirf(11, 3) + .DedPensaoAl11

                    vtDirf(12, 1) = vtDirf(12, 1) + .DedPrevOfic12
                    vtDirf(12, 2) = vtDirf(12, 2) + .DedDp12
                    vtDirf(12, 3) = vtDirf(12, 3) + .DedPensaoAl12

                    vtDirf(13, 1) = vtDirf(13, 1) + .DedPrevOfic13
                    vtDirf(13, 2) = vtDirf(13, 2) + .DedDp13
                    vtDirf(13, 3) = vtDirf(13, 3) + .DedPensaoAl13

                End With

                'prepara o registro para gravação
                RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
                ' The concatenation uses the same order as the first record. Only the sequence,
                ' the slot amounts and the deduction flag differ from it.
                RegDirf02Tx += RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
                RegDirf02Tx += RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
                RegDirf02Tx += RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
                RegDirf02Tx += RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
                RegDirf02Tx += RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
                RegDirf02Tx += RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value
                RegDirf02Tx += RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value
                RegDirf02Tx += RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value
                RegDirf02Tx += RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value
                RegDirf02Tx += RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value
                RegDirf02Tx += RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value
                RegDirf02Tx += RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value
                RegDirf02Tx += RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value
                RegDirf02Tx += RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value
                RegDirf02Tx += RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value
                RegDirf02Tx += RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value
                RegDirf02Tx += RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value
                RegDirf02Tx += RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value
                RegDirf02Tx += RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value
                RegDirf02Tx += RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value
                RegDirf02Tx += RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value
                RegDirf02Tx += RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value
                RegDirf02Tx += RegDirf02.Dir02IdSitRend.Value
                RegDirf02Tx += RegDirf02.Dir02IdSitDed.Value
                RegDirf02Tx += RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value
                RegDirf02Tx += RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value

                'grava o registro
                fGeraReg2 = fGravaDirf(2)
                ' Same stop rule as after the first write. When this record is skipped or written
                ' without a -1, control continues to the PrevPriv test below.
                If fGeraReg2 = -1 Then Exit Function
            End If

            'NOVA 3a ocorrencia  =  pensao CR_77 em 05/07
            'INTERPRETACAO DA INFORMACAO RECEBIDA VIA EMAIL
            'Considera a informação do campo: Dedução de Pensão Alimentícia...................2.650,60
            'O valor deverá ser informado no Campo 18 'Prev.Priv', do Registro 2, DE ALGUMA FORMA, COM
            'UMA INDICAÇÃO AO CONTRIBUINTE DE A QUE SE REFERE. COMO NÃO TEMOS ESPAÇO
            'SEPARAREMOS ESTA DEDUÇÃO EM UMA TERCEIRA DEDUÇÃO ONDE SOMENTE O CAMPO
            'DO CAMPO 14 DEVE SER PREENCHIDO COM ESSE VALOR (PO'E O NÚMERO DO CONTRATO
            'NO TEXTUAL DA DEDUCAO [CAMPO 13] PARA FACILITAR A IDENTIFICACAO DO BENEFICIARIO)
            'SE POSSÌVEL.


            'PROCEDIMENTOS: VERIFICAR SE EXISTE PENSAO PARA COMPOR A TERCEIRA DEDUCAO
            '               VERIFICAR SE EXISTE NR. DO CONTRATO

            With oDrf
                ' vrDedPrev is reused for the PrevPriv amounts alone over slots 01 to 13. The
                ' reset to 0 is needed because it still holds the previous total.
                vrDedPrev = 0
                vrDedPrev += .DedPrevPriv01
                vrDedPrev += .DedPrevPriv02
                vrDedPrev += .DedPrevPriv03
                vrDedPrev += .DedPrevPriv04
                vrDedPrev += .DedPrevPriv05
                vrDedPrev += .DedPrevPriv06
                vrDedPrev += .DedPrevPriv07
                vrDedPrev += .DedPrevPriv08
                vrDedPrev += .DedPrevPriv09
                vrDedPrev += .DedPrevPriv10
                vrDedPrev += .DedPrevPriv11
                vrDedPrev += .DedPrevPriv12
                vrDedPrev += .DedPrevPriv13
            End With
            ' With no positive PrevPriv total the routine ends here. fGeraReg2 then still holds
            ' what the most recent fGravaDirf call returned, not the 0 set at the end.
            If vrDedPrev <= 0 Then Exit Function

            'anoref menor ou igual a 2006 não imprime 3a ocorrencia. Se maior ou igual a 2007 imprime 3a ocorrencia
            vrDedPrev = 0

            ' A third sequence number and counter step are taken for the PrevPriv record.
            ' vrDedPrev was zeroed just above so that it can supply the zero amount for the other
            ' two columns.
            vrRegDisq += 1
            vrNrSeq += 1

            'verificar os casos onde exista dedução por previdência privada no ano
            'na rescisão. Nestes casos criar 3a ocorrência

            With oDrf
                ' As in the second record, the sequence is the only header field renewed.
                RegDirf02.Dir02NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
                ' Only the Rend column carries an amount, the slot's DedPrevPriv. The Dedc and
                ' IRRF columns take vrDedPrev, which is 0 here, so they format as fifteen zeros
                ' each. For example, PrevPriv 75.00 in slot 3 is written as 000000000007500
                ' followed by thirty zeros.
                RegDirf02.Dir02Rend01.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv01, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv01, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc01.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF01.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv02, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv02, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc02.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF02.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv03, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv03, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc03.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF03.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv04, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv04, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc04.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF04.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv05, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv05, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc05.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF05.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv06, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv06, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc06.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF06.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv07, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv07, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc07.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF07.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv08, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv08, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc08.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF08.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv09, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv09, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc09.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF09.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv10, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv10, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc10.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF10.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv11, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv11, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc11.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF11.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv12, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv12, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc12.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF12.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13.Value = Strings.Left(VB6Methods.Format6(.DedPrevPriv13, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(.DedPrevPriv13, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02Dedc13.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IRRF13.Value = Strings.Left(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vrDedPrev, "0000000000000.00", 0, 0), 2)
                RegDirf02.Dir02IdSitRend.Value = "0"  'RENDIMENTOS TRIBUTAVEIS DE DEZEMBRO
                ' Deduction flag 2 marks the PrevPriv record, after the first record's space or 0
                ' and the second record's 1.
                RegDirf02.Dir02IdSitDed.Value = "2" 'DEDUCOES DEZEMBRO 'ESPACO PARA EXERCICIO ANTERIOR A 2007
                RegDirf02.Dir02UsoSRF.Value = Space(8)
                RegDirf02.Dir02TxMAtr.Value = "Mt:"
                RegDirf02.Dir02Matri.Value = VB6Methods.Format6(.NroMatrExterno, "000000000", 0, 0)
                RegDirf02.Dir02Fill02.Value = "9"

                ' Only column 1 grows here, since this record's other two columns are zero. Each
                ' vtDirf(slot, 1) may now hold Rend, PrevOfic and PrevPriv added by up to three
                ' records.
                vtDirf(1, 1) = vtDirf(1, 1) + .DedPrevPriv01
                vtDirf(2, 1) = vtDirf(2, 1) + .DedPrevPriv02
                vtDirf(3, 1) = vtDirf(3, 1) + .DedPrevPriv03
                vtDirf(4, 1) = vtDirf(4, 1) + .DedPrevPriv04
                vtDirf(5, 1) = vtDirf(5, 1) + .DedPrevPriv05
                vtDirf(6, 1) = vtDirf(6, 1) + .DedPrevPriv06
                vtDirf(7, 1) = vtDirf(7, 1) + .DedPrevPriv07
                vtDirf(8, 1) = vtDirf(8, 1) + .DedPrevPriv08
                vtDirf(9, 1) = vtDirf(9, 1) + .DedPrevPriv09
                vtDirf(10, 1) = vtDirf(10, 1) + .DedPrevPriv10
                vtDirf(11, 1) = vtDirf(11, 1) + .DedPrevPriv11
                vtDirf(12, 1) = vtDirf(12, 1) + .DedPrevPriv12
                vtDirf(13, 1) = vtDirf(13, 1) + .DedPrevPriv13
            End With

            'prepara o registro para gravação
            RegDirf02Tx = RegDirf02.Dir02NumSeq.Value & RegDirf02.Dir02Tipo.Value
            ' Same layout and order as the two records above.
            RegDirf02Tx += RegDirf02.Dir02Cgc.Value & RegDirf02.Dir02CodRet.Value
            RegDirf02Tx += RegDirf02.Dir02EspBenef.Value & RegDirf02.Dir02CpfCgc.Value
            RegDirf02Tx += RegDirf02.Dir02NomeBenef.Value & RegDirf02.Dir02Rend01.Value
            RegDirf02Tx += RegDirf02.Dir02Dedc01.Value & RegDirf02.Dir02IRRF01.Value
            RegDirf02Tx += RegDirf02.Dir02Rend02.Value & RegDirf02.Dir02Dedc02.Value
            RegDirf02Tx += RegDirf02.Dir02IRRF02.Value & RegDirf02.Dir02Rend03.Value
            RegDirf02Tx += RegDirf02.Dir02Dedc03.Value & RegDirf02.Dir02IRRF03.Value
            RegDirf02Tx += RegDirf02.Dir02Rend04.Value & RegDirf02.Dir02Dedc04.Value
            RegDirf02Tx += RegDirf02.Dir02IRRF04.Value & RegDirf02.Dir02Rend05.Value
            RegDirf02Tx += RegDirf02.Dir02Dedc05.Value & RegDirf02.Dir02IRRF05.Value
            RegDirf02Tx += RegDirf02.Dir02Rend06.Value & RegDirf02.Dir02Dedc06.Value
            RegDirf02Tx += RegDirf02.Dir02IRRF06.Value & RegDirf02.Dir02Rend07.Value
            RegDirf02Tx += RegDirf02.Dir02Dedc07.Value & RegDirf02.Dir02IRRF07.Value
            RegDirf02Tx += RegDirf02.Dir02Rend08.Value & RegDirf02.Dir02Dedc08.Value
            RegDirf02Tx += RegDirf02.Dir02IRRF08.Value & RegDirf02.Dir02Rend09.Value
            RegDirf02Tx += RegDirf02.Dir02Dedc09.Value & RegDirf02.Dir02IRRF09.Value
            RegDirf02Tx += RegDirf02.Dir02Rend10.Value & RegDirf02.Dir02Dedc10.Value
            RegDirf02Tx += RegDirf02.Dir02IRRF10.Value & RegDirf02.Dir02Rend11.Value
            RegDirf02Tx += RegDirf02.Dir02Dedc11.Value & RegDirf02.Dir02IRRF11.Value
            RegDirf02Tx += RegDirf02.Dir02Rend12.Value & RegDirf02.Dir02Dedc12.Value
            RegDirf02Tx += RegDirf02.Dir02IRRF12.Value & RegDirf02.Dir02Rend13.Value
            RegDirf02Tx += RegDirf02.Dir02Dedc13.Value & RegDirf02.Dir02IRRF13.Value
            RegDirf02Tx += RegDirf02.Dir02IdSitRend.Value
            RegDirf02Tx += RegDirf02.Dir02IdSitDed.Value
            RegDirf02Tx += RegDirf02.Dir02UsoSRF.Value & RegDirf02.Dir02TxMAtr.Value
            RegDirf02Tx += RegDirf02.Dir02Matri.Value & RegDirf02.Dir02Fill02.Value

            'grava o registro
            fGeraReg2 = fGravaDirf(2)
            ' A -1 is returned at once; any other result reaches the explicit 0 below.
            If fGeraReg2 = -1 Then Exit Function
        End If
        '----------------------------------------------------------------------------------------
        fGeraReg2 = 0
        ' Reached after the single record of the up-to-2006 path, or after the PrevPriv record of
        ' the later path. Exit Function keeps control from falling into ProcError.
        Exit Function

' Handles errors raised anywhere in the routine, including the skip test, the formatting, the
' vtDirf additions and the writes.
ProcError:
        ' CR_TrataErros receives the error number and text, plus a context string made of "Geração
        ' DIRF - Reg2 -", the CGC, " Matr.: " and NroMatrExterno. Its return value selects how to
        ' continue.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrf.NroMatrExterno)
            Case vbRetry
                ' Resume runs the statement that raised the error again, without repeating the
                ' steps before it. So counters already advanced are not advanced a second time.
                Resume
            Case vbIgnore
                ' Resume Next continues after the failing statement. A field or total whose
                ' assignment failed keeps its earlier value, which may be the previous record's,
                ' and the record can still be written.
                Resume Next
            Case Else
                ' Any other result ends the routine with -1, the same code a failed write returns.
                fGeraReg2 = -1
        End Select

    End Function
#End Region
End Class
