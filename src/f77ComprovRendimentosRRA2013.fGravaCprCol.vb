' Accumulates one person's payroll income, deductions and withholding amounts across payroll rows,
' and writes them as statement records through oCRndPago when the group key changes. With pPtGrv =
' 0, a dsethea row with the same branch (or any branch when chkUnifCompr is checked), retention
' code and CPF as the previous row is merged into the running totals in vtCprGlo. Otherwise the
' previous group is flushed and the current row starts a new group; pPtGrv = 1 only flushes. The
' flush writes the subgroup totals, calls fGravaRegRRA, writes the RRA slots as group 997 and the
' dependants as group 999, and, when enabled, writes health plan beneficiaries through
' GeraRegBenefAssMed. Form-level state carries the group between calls: vtCprGlo, vtCprRd,
' vtDedINSS, the previous-key variables and the month markers, with the per-row inputs cleared
' after each merge or restart.
Partial Class f77ComprovRendimentosRRA2013
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 after a merge, a flush or a restart, and -1 when a delete, save, length check,
    ''' fGravaRegRRA or GeraRegBenefAssMed fails, or the error handler gives up. pPtGrv = 0 tries to
    ''' merge the current dsethea row first. Any other value skips the merge and flushes, and only 1
    ''' stops right after the flush, so 1 is the call that closes the last group. On that path
    ''' nothing is assigned to the result, so it returns the Short default of 0.
    ''' </summary>
    Private Function fGravaCprCol(ByRef pPtGrv As Short) As Short

        Dim vtPilha As New Stack(Of Integer)
        Dim iMsgRet As Short
        Dim lin As Short, col As Short, nSubGrupo As Short, iSubGrupo As Short
        Dim sqlRead As String = ""
        ' Amount and dependant deduction read from a record already stored under the same key.
        ' They are folded into the new value before that record is deleted and written again.
        Dim vlValorAnt As Double, vlDedDepAnt As Double
        Dim iNroDep As Short
        Dim sPesPrFil As String = ""
        Dim nIdDep As Short
        Dim sCNPJFornec As String = ""
        Dim sCPFAntRegBenef As String = ""
        ' iNroBenRBen is the vtRegBenef slot the current health plan row goes to: 1 is the holder,
        ' and 2 and above are dependants. iAnos is a beneficiary's age in whole years at DtFinal.
        Dim iNroBenRBen As Short, iAnos As Short
        Dim sCPFBenef As String = ""
        Dim vDtNascDep As Object = Nothing
        ' Set when a health plan row matches a dependant slot already in vtRegBenef, so that no
        ' new slot is appended.
        Dim Fim As Boolean
        Dim vNomeDepExt As String = ""
        Dim vCNPJFornec As String = ""
        Dim vNomeFornec As String = ""


        ' Any runtime error jumps to TrataErro, where the answer from CR_TrataErros decides
        ' whether the failing statement is retried, skipped, or the function returns -1.
        On Error GoTo TrataErro

        ' Merge path, taken only for pPtGrv = 0. If any key part below differs, control drops out
        ' of these nested Ifs into the flush that follows them.
        If pPtGrv = 0 Then
            ' A Null or blank CPF becomes an empty string, so rows without a CPF compare equal to
            ' each other.
            If IsDBNull(dsethea("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea("pfiCPFNumeroDigito").Value) = "" Then
                cpfAtu = ""
            Else
                cpfAtu = dsethea("pfiCPFNumeroDigito").Value
            End If

            ' The group key is branch, retention code and CPF. With chkUnifCompr checked the
            ' branch is ignored, so one person's rows from several branches merge into one
            ' statement under filialAnt, the branch of the group's first row.
            If dsethea("fihNroFilial").Value = filialAnt Or chkUnifCompr.Value = System.Windows.Forms.CheckState.Checked Then
                If dsethea("tppCodRetencao").Value = codRetAnt Then
                    If cpfAtu = cpfAnt Then 'Verifica se a pessoa é a mesma
                        ' Rows 4 to 8 and columns 1 to 120 of vtCprRd hold the current row's
                        ' amounts. They are added cell by cell into the running totals.
                        For lin = 4 To 8
                            'Soma o grupo de rendimentos da mesma pessoa 
                            For col = 1 To 120
                                vtCprGlo(lin, col) += vtCprRd(lin, col)
                            Next col
                        Next lin
                        ' INSS deductions are kept per payment month: row 1 holds the total and
                        ' row 2 the partial amount. This lets the flush pick one of the two for
                        ' each month; Month gives 1 to 12.
                        vtDedINSS(1, Month(dsethea("fihDataPagto").Value)) += DedTotINSS
                        vtDedINSS(2, Month(dsethea("fihDataPagto").Value)) += DedParcINSS

                        'Tratamento para Redução da Base do Imposto de Renda do Ano de Dezembro de 2004
                        'Decisão de Solicitação de Crédito devido ao Decreto N.º 5.307, de 16-12-2004
                        If chkSubDD.Value = System.Windows.Forms.CheckState.Checked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
                            ' The reduction block runs only with chkSubDD checked, reference year
                            ' 2004 and retention code 0561, and only for payments dated August to
                            ' December.
                            If Month(dsethea("fihDataPagto").Value) >= 8 And Month(dsethea("fihDataPagto").Value) <= 12 Then
                                'Redução da Base de Imposto de Renda - Rendimentos de Salário
                                If vtCprRd(4, 1) > 0 And RendSal > 0 Then
                                    ' The salary reduction is capped at 100 per payment month. On
                                    ' the first row of a month it is the smaller of RendSal and
                                    ' 100; later rows of the same month top it up until 100 is
                                    ' reached. Example: 60 then 70 in the same month reduce by 60
                                    ' and then by 40, 100 in all. Each reduction moves from
                                    ' vtCprGlo(4, 1) to vtCprGlo(5, 7), so the sum of the two
                                    ' cells is unchanged.
                                    If Month(dsethea("fihDataPagto").Value) <> mesAntSalDD Then
                                        ' With chkLimDed unchecked the amount is forced to 100, so
                                        ' the full 100 is moved whatever the salary was.
                                        If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
                                            RendSal = 100
                                        End If
                                        ' vRedAcSL records what has been used in this month. When
                                        ' RendSal is 100 or more it receives RendSal itself, which
                                        ' is at least 100, so later rows of the month add nothing.
                                        If RendSal < 100 Then
                                            vRedSL = RendSal
                                            vRedAcSL = RendSal
                                        Else
                                            vRedSL = 100
                                            vRedAcSL = RendSal
                                        End If
                                        vRendAntSL = RendSal
                                        vtCprGlo(4, 1) -= vRedSL
                                        vtCprGlo(5, 7) += vRedSL
                                        mesAntSalDD = Month(dsethea("fihDataPagto").Value)
                                    Else
                                        ' Second or later row of the same month: vRendAntSL sums
                                        ' the month's salary. While that sum stays below 100 the
                                        ' whole RendSal is reduced; otherwise only the remainder
                                        ' 100 - vRedAcSL is, after which vRedAcSL is 100 and
                                        ' further rows are skipped.
                                        If vRedAcSL < 100 Then
                                            vRendAntSL += RendSal
                                            If vRendAntSL < 100 Then
                                                vRedSL = RendSal
                                                vRedAcSL += vRedSL
                                            Else
                                                ' Example: with 60 already used and a running sum of
                                                ' 130, the reduction is 40 and the month is then
                                                ' full.
                                                vRedSL = 100 - vRedAcSL
                                                vRedAcSL = 100
                                            End If
                                            vtCprGlo(4, 1) -= vRedSL
                                            vtCprGlo(5, 7) += vRedSL
                                        End If
                                    End If
                                End If
                                'Redução da Base de Imposto de Renda - Rendimentos de Férias
                                If vtCprRd(4, 1) > 0 And RendFer > 0 Then
                                    ' Vacation pay follows the salary scheme with its own markers
                                    ' (mesAntFerDD, vRedAcFer, vRendAntFer), so salary and
                                    ' vacation each have their own cap of 100 per month.
                                    If Month(dsethea("fihDataPagto").Value) <> mesAntFerDD Then
                                        If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
                                            RendFer = 100
                                        End If
                                        If RendFer < 100 Then
                                            vRedFer = RendFer
                                            vRedAcFer = RendFer
                                        Else
                                            vRedFer = 100
                                            vRedAcFer = RendFer
                                        End If
                                        vRendAntFer = RendFer
                                        vtCprGlo(4, 1) -= vRedFer
                                        vtCprGlo(5, 7) += vRedFer
                                        mesAntFerDD = Month(dsethea("fihDataPagto").Value)
                                    Else
                                        If vRedAcFer < 100 Then
                                            vRendAntFer += RendFer
                                            If vRendAntFer < 100 Then
                                                vRedFer = RendFer
                                                vRedAcFer += vRedFer
                                            Else
                                                vRedFer = 100 - vRedAcFer
                                                vRedAcFer = 100
                                            End If
                                            vtCprGlo(4, 1) -= vRedFer
                                            vtCprGlo(5, 7) += vRedFer
                                        End If
                                    End If
                                End If
                                'Redução da Base de Imposto de Renda - Rendimentos de PLR
                                If vtCprRd(4, 1) > 0 And RendPL > 0 Then
                                    ' PLR uses the same scheme with its own markers and its own
                                    ' cap of 100 per month.
                                    If Month(dsethea("fihDataPagto").Value) <> mesAntPLDD Then
                                        If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
                                            RendPL = 100
                                        End If
                                        If RendPL < 100 Then
                                            vRedPL = RendPL
                                            vRedAcPL = RendPL
                                        Else
                                            vRedPL = 100
                                            vRedAcPL = RendPL
                                        End If
                                        vRendAntPL = RendPL
                                        vtCprGlo(4, 1) -= vRedPL
                                        vtCprGlo(5, 7) += vRedPL
                                        mesAntPLDD = Month(dsethea("fihDataPagto").Value)
                                    Else
                                        If vRedAcPL < 100 Then
                                            vRendAntPL += RendPL
                                            If vRendAntPL < 100 Then
                                                vRedPL = RendPL
                                                vRedAcPL += vRedPL
                                            Else
                                                vRedPL = 100 - vRedAcPL
                                                vRedAcPL = 100
                                            End If
                                            vtCprGlo(4, 1) -= vRedPL
                                            vtCprGlo(5, 7) += vRedPL
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        'Tratamento para Dedução Legal de Contribuições para Entidade de Previdência Complementar
                        If vtCprRd(4, 1) > 0 And RendSal > 0 And vlTotDed <> 0 Then
                            If Month(dsethea("fihDataPagto").Value) <> mesAntSal Then
                                vtCprGlo(4, 5) += vlTotDed
                                mesAntSal = Month(dsethea("fihDataPagto").Value)
                            End If
                        End If
                        If vtCprRd(4, 1) > 0 And RendFer > 0 And vlTotDed <> 0 Then
                            If Month(dsethea("fihDataPagto").Value) <> mesAntFer Then
                                vtCprGlo(4, 5) += vlTotDed
                                mesAntFer = Month(dsethea("fihDataPagto").Value)
                            End If
                        End If
                        If vtCprRd(4, 1) > 0 And RendPL > 0 And vlTotDed <> 0 Then
                            If Month(dsethea("fihDataPagto").Value) <> mesAntPL Then
                                vtCprGlo(4, 5) += vlTotDed
                                mesAntPL = Month(dsethea("fihDataPagto").Value)
                            End If
                        End If
                        ' Rows with taxable income but no salary, vacation or PLR amount use the
                        ' shared marker mesAnt, again once per month.
                        If vtCprRd(4, 1) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 And vlTotDed <> 0 Then
                            If Month(dsethea("fihDataPagto").Value) <> mesAnt Then
                                vtCprGlo(4, 5) += vlTotDed
                                mesAnt = Month(dsethea("fihDataPagto").Value)
                            End If
                        End If

                        'Tratamento para Dedução Legal de Dependentes
                        If vtCprRd(6, 1) > 0 And vlTotDed <> 0 Then
                            ' vlDepend is overwritten, not summed, so it holds vlTotDed from the
                            ' last merged row with a positive vtCprRd(6, 1). At flush it is taken
                            ' out of vtCprGlo(6, 1) and written as the DedDep of subgroup 601.
                            vlDepend = vlTotDed
                        End If
                        ' The PLR counterpart keeps vlTotDedPL from the last row with a positive
                        ' vtCprRd(7, 2). At flush it is taken out of cells (6, 3) and (7, 2) and
                        ' written as the DedDep of subgroup 702.
                        If vtCprRd(7, 2) > 0 And vlTotDedPL <> 0 Then
                            vlDependPL = vlTotDedPL
                        End If

                        ' The 13th salary reduction uses the same 2004 conditions and the same
                        ' August to December window as the reductions above.
                        If chkSubDD.Value = System.Windows.Forms.CheckState.Checked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
                            If Month(dsethea("fihDataPagto").Value) >= 8 And Month(dsethea("fihDataPagto").Value) <= 12 Then
                                ' Runs once per person: mes13SalDD is set below and cleared only
                                ' when the CPF changes at a flush.
                                If mes13SalDD = 0 Then
                                    ' The amount is vtCprRd(6, 1) + Ded13S capped at 100: 30 + 40
                                    ' gives 70, and 80 + 40 gives 100. It moves from vtCprGlo(6,
                                    ' 1) to vtCprGlo(5, 7). A sum of zero or less leaves
                                    ' mes13SalDD at 0, so a later row can still apply it.
                                    If vtCprRd(6, 1) + Ded13S > 0 Then
                                        If vtCprRd(6, 1) + Ded13S < 100 Then
                                            vRed13 = vtCprRd(6, 1) + Ded13S
                                        Else
                                            vRed13 = 100
                                        End If
                                        ' With chkLimDed unchecked the full 100 is moved, even
                                        ' when the sum was smaller.
                                        If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
                                            vRed13 = 100
                                        End If
                                        vtCprGlo(6, 1) -= vRed13
                                        vtCprGlo(5, 7) += vRed13
                                        mes13SalDD = Month(dsethea("fihDataPagto").Value)
                                    End If
                                End If
                            End If
                        End If

                        ' The per-row inputs are cleared after merging so that the next call
                        ' starts from zero; otherwise the same amounts would be added a second
                        ' time.
                        For lin = 4 To 8
                            'Limpa o grupo do mesmo colaborador 
                            For col = 1 To 120
                                vtCprRd(lin, col) = 0
                            Next col
                        Next lin
                        vlTotDed = 0
                        vlTotDedPL = 0
                        DedTotINSS = 0
                        DedParcINSS = 0
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                        Ded13S = 0
                        ' A merged row writes nothing. The group is written only when the key
                        ' changes or on the closing call.
                        fGravaCprCol = 0
                        Exit Function
                    End If
                End If
            End If
        End If


        ' Flush starts here. For each month the total INSS deduction is used when it is zero or
        ' positive, otherwise the partial one. Example: month 3 with total -10 and partial 25 adds
        ' 25 to vtCprGlo(4, 2); a month without payments adds 0.
        For lin = 1 To 12
            If vtDedINSS(1, lin) >= 0 Then
                vtCprGlo(4, 2) += vtDedINSS(1, lin)
            Else
                vtCprGlo(4, 2) += vtDedINSS(2, lin)
            End If
        Next lin
        ' Cleared so that the next group's months start from zero.
        For lin = 1 To 12
            vtDedINSS(1, lin) = 0
            vtDedINSS(2, lin) = 0
        Next lin

        ' The pension month markers are reset on every flush, while the 2004 reduction markers
        ' below are reset only on a CPF change. So the same person's monthly cap of 100 and single
        ' 13th reduction carry over when only the branch or retention code changes.
        mesAnt = 0
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0

        If cpfAtu <> cpfAnt Then
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0
        End If

        'Zerando Valores de Dedução por Dependente
        vtCprGlo(6, 1) -= vlDepend
        ' The dependant deductions are taken out of the income cells here. They are written
        ' instead as DedDep on subgroups 601 and 702 below.
        vtCprGlo(6, 3) -= vlDependPL
        vtCprGlo(7, 2) -= vlDependPL

        'Geração dos Registros de Rendimento Tributáveis
        If Not opAbrang(2).Value And opIndRet(1).Value And Not (vtCprGlo(4, 6) > 0) Then
            'Não gera Informação de Rendimentos Tributáveis
        Else
            ' The test above leaves out taxable income records when opAbrang(2) is off,
            ' opIndRet(1) is on and vtCprGlo(4, 6) is not positive. Everything below also needs a
            ' previous CPF, so a group whose cpfAnt is empty writes nothing.
            If cpfAnt <> "" Then
                ' With no positive taxable income, the other row 4 amounts in columns 2 to 6 are
                ' zeroed before writing.
                If vtCprGlo(4, 1) <= 0 Then
                    vtCprGlo(4, 2) = 0
                    vtCprGlo(4, 3) = 0
                    vtCprGlo(4, 4) = 0
                    vtCprGlo(4, 5) = 0
                    vtCprGlo(4, 6) = 0
                End If
                'Obtem os Subgrupos conforme Comprovante
                nSubGrupo = 0
                iSubGrupo = 0 'Identifica Quantidade de Subgrupo/Incrementa Subgrupo por Subgrupo Sem Rubrica dentro da DH
                ' Subgroups are read in code order, so codes sharing a first digit come together.
                ' iSubGrupo restarts at each new first digit.
                sqlRead = "SELECT * FROM GRUPAMENTO WHERE gsgCodEmpresa ='" _
                        & Replace(P_EmpRubrica, "'", "''") & "'"
                ' Subgroup definitions come from GRUPAMENTO for the rubric company and group
                ' vrCodGrupo. The company code has its quotes doubled; the group code is appended
                ' as a number.
                sqlRead = sqlRead & " AND gsgCodGrupo = " & vrCodGrupo
                sqlRead = sqlRead & " ORDER BY gsgCodSubGrupo"
                dsetgsg = HSIS.BDConexao.Execute(sqlRead)
                Do While Not dsetgsg.EOF
                    ' Only codes 401 to 799 are mapped to vtCprGlo cells.
                    If dsetgsg("gsgCodSubGrupo").Value > 400 And _
                        dsetgsg("gsgCodSubGrupo").Value < 800 Then
                        ' Grouping code 999 is never written.
                        If Trim(dsetgsg("gsgCodGrupamento").Value) <> "999" Then
                            ' The code is formatted to three digits: the first digit is the row
                            ' and the last two are the column. Example: 601 gives lin 6 and col 1;
                            ' 702 gives lin 7 and col 2. An index outside vtCprGlo raises error 9,
                            ' which the handler reports as a subgroup problem.
                            lin = Strings.Left(VBLibrary.VB6Methods.Format6(dsetgsg("gsgCodSubGrupo").Value, "000", 0, 0), 1)
                            col = Strings.Right(VBLibrary.VB6Methods.Format6(dsetgsg("gsgCodSubGrupo").Value, "000", 0, 0), 2)
                            ' Negative totals are stored as 0.
                            If vtCprGlo(lin, col) < 0 Then
                                vtCprGlo(lin, col) = 0
                            End If
                            ' Subgroups with grouping code 000 are written only when their cell is
                            ' nonzero; other grouping codes are written even when zero.
                            If Trim(dsetgsg("gsgCodGrupamento").Value) <> "000" Or _
                                vtCprGlo(lin, col) <> 0 Then
                                ' A new row digit restarts the sequence numbering.
                                If lin <> nSubGrupo Then
                                    nSubGrupo = lin
                                    iSubGrupo = 0
                                End If
                                vlValorAnt = 0
                                vlDedDepAnt = 0
                                'Verifica tabela descritor de dedução
                                'Com informações para outro cpf
                                With oCRndPago
                                    ' Looks up a record already stored for this company, branch,
                                    ' retention code, CPF, group and subgroup.
                                    .CodEmpresa = sCodEmp
                                    .NroFilial = filialAnt
                                    .CodRetencao = codRetAnt
                                    .CPF = cpfAnt
                                    .CodGrupo = vrCodGrupo
                                    .CodSubGrupo = dsetgsg("gsgCodSubGrupo").Value
                                    .MontaSet()
                                    ' Retorno 0 means a record was found. Its VALOR and DedDep are
                                    ' kept and the record is deleted so it can be written again
                                    ' with the combined value. A failed delete aborts with -1.
                                    If .Retorno = 0 Then
                                        vlValorAnt = CR77Lib.oLib.CR_fFormataValor(.VALOR)
                                        vlDedDepAnt = CR77Lib.oLib.CR_fFormataValor(.DedDep)
                                        .Exclui()
                                        If .Retorno <> 0 Then
                                            fGravaCprCol = -1
                                            Exit Function
                                        End If
                                    End If

                                    'Pesquisa valor do cpf principal já calculado
                                    .CodEmpresa = sCodEmp
                                    ' The key is set again in full because a new record is built
                                    ' and saved. The person code and name come from the group
                                    ' being flushed.
                                    .NroFilial = filialAnt
                                    .CodRetencao = codRetAnt
                                    .CPF = cpfAnt
                                    .CodPessoa = codPesAnt
                                    .NomeBenef = nomeAnt
                                    .CodGrupo = vrCodGrupo
                                    ' NroSeqSGrupo counts the subgroups written within the current
                                    ' row digit, starting at 1.
                                    iSubGrupo = iSubGrupo + 1 'Incrementa Subgrupo por Subgrupo Sem Rubrica do mesmo codSubgrupo
                                    ' CodCampo carries the row digit, for example 4 for the 4xx
                                    ' subgroups.
                                    .CodCampo = nSubGrupo
                                    .CodSubGrupo = dsetgsg("gsgCodSubGrupo").Value
                                    'Verifica se subgrupo é o "702", se sim, altera descrição padrão 
                                    If .CodSubGrupo = 702 Then
                                        .NomeSubGrupo = "O total informado na linha 03 do Quadro 5 já inclui o valor total pago a título de PLR correspondente a R$"
                                    Else
                                        .NomeSubGrupo = dsetgsg("gsgDenomGrupamento").Value
                                    End If
                                    ' The saved value adds the old record's VALOR and DedDep to
                                    ' the current total. Example: a cell of 500 with a stored
                                    ' record of 200 and DedDep 50 saves 750.
                                    .VALOR = vtCprGlo(lin, col) + vlValorAnt + vlDedDepAnt
                                    .NroSeqSGrupo = iSubGrupo
                                    'Seta Valor Total das Deduções
                                    If .CodSubGrupo = 601 Then
                                        ' Only 601 and 702 carry a dependant deduction; every
                                        ' other subgroup saves 0.
                                        .DedDep = vlDepend
                                        'Gravação de Subgrupos de PLR
                                    ElseIf .CodSubGrupo = 702 Then
                                        .DedDep = vlDependPL
                                    Else
                                        .DedDep = 0
                                    End If
                                    ' Central branch: option 0 uses the group's own branch and
                                    ' option 1 the number typed in cbFilialC. Otherwise
                                    ' CR_fPesqPrFil is called with argument 14, falling back to
                                    ' the own branch when the result is not numeric. The same
                                    ' choice is repeated for each record type below.
                                    If opIdFilial(0).Value = True Then
                                        .NroFilialCentral = filialAnt
                                    ElseIf opIdFilial(1).Value = True Then
                                        .NroFilialCentral = CShort(Val(cbFilialC.Text))
                                    Else
                                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                                        sPesPrFil = CR77Lib.oModObj.CR_fPesqPrFil(filialAnt, 14)
                                        If Not VBLibrary.VB6Methods.IsNumeric6(sPesPrFil) Then
                                            .NroFilialCentral = filialAnt
                                        Else
                                            .NroFilialCentral = CShort(Val(sPesPrFil))
                                        End If
                                    End If
                                    ' A failed save aborts with -1, and records saved earlier in
                                    ' this flush stay stored.
                                    .Salva()
                                    If .Retorno <> 0 Then
                                        fGravaCprCol = -1
                                        Exit Function
                                    End If
                                End With
                            End If
                        End If
                    End If
                    ' DoEvents keeps the form responsive during long runs.
                    dsetgsg.MoveNext()
                    VBLibrary.VB6Methods.DoEvents6()
                Loop

                'Verifica se o cadastro do IRRF do prestador de serviço é diferente do cadastro original, 
                'gera o novo cadastro.
                If Not fGravaRegRRA() Then
                    ' fGravaRegRRA runs after the subgroups and before the RRA slots. A False
                    ' result aborts with -1.
                    fGravaCprCol = -1
                    Exit Function
                End If

                'Grava as informações Processos RRA's do Colaborador
                For col = 0 To 9
                    ' There are ten RRA slots, 0 to 9. A slot is written when either the main or
                    ' the auxiliary array has a retention code in it.
                    If vtCprRRA(col).CodRetencao <> "" Or vtCprRRAAux(col).CodRetencao <> "" Then
                        With oCRndPago
                            .CodEmpresa = sCodEmp
                            .NroFilial = filialAnt
                            .CodRetencao = codRetAnt
                            .CPF = cpfAnt
                            .CodGrupo = 997
                            .CodSubGrupo = col
                            .MontaSet()
                            ' Retorno 1 means no record exists for group 997 and this slot, so
                            ' only new slots are inserted and an existing one is left unchanged.
                            If .Retorno = 1 Then
                                .CodEmpresa = sCodEmp
                                .NroFilial = filialAnt
                                .CodRetencao = codRetAnt
                                .CPF = cpfAnt
                                .CodPessoa = codPesAnt
                                .CodGrupo = 997
                                .CodCampo = 997
                                .CPFDepend = ""
                                .DedDep = 0
                                .CodSubGrupo = col
                                ' The auxiliary observation is used when it is not empty.
                                .NomeSubGrupo = If(vtCprRRAAux(col).Observacao <> "", vtCprRRAAux(col).Observacao, vtCprRRA(col).Observacao)
                                .VALOR = 0
                                .NroSeqSGrupo = col
                                If opIdFilial(0).Value = True Then
                                    .NroFilialCentral = filialAnt
                                ElseIf opIdFilial(1).Value = True Then
                                    .NroFilialCentral = CShort(Val(cbFilialC.Text))
                                Else
                                    CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                                    sPesPrFil = CR77Lib.oModObj.CR_fPesqPrFil(filialAnt, 14)
                                    If Not VBLibrary.VB6Methods.IsNumeric6(sPesPrFil) Then
                                        .NroFilialCentral = filialAnt
                                    Else
                                        .NroFilialCentral = CShort(Val(sPesPrFil))
                                    End If
                                End If
                                ' A description over 120 characters stops the whole run with a
                                ' message and -1, before anything is saved for this slot.
                                If VBLibrary.VB6Methods.Len6(.NomeSubGrupo) > 120 Then 'MT_MP0017
                                    VBLibrary.VB6Methods.MsgBox6("Informação beneficiário assist.médica maior que 120 caracteres! Ajuste o nome da operadora. Texto: " & .NomeSubGrupo, MsgBoxStyle.Information, "Crítica Tamanho Campo: " & VBLibrary.VB6Methods.Len6(.NomeSubGrupo) & " Caracteres")
                                    fGravaCprCol = -1
                                    Exit Function
                                End If
                                .Salva()
                                If .Retorno <> 0 Then
                                    fGravaCprCol = -1
                                    Exit Function
                                End If
                            End If
                        End With
                    End If
                Next col

                'Gravação das informações do colaborador - Dependentes
                'SOMENTE GERAR INFORMAÇÕES CASO POSSUA RENDIMENTOS A TRIBUTAR
                iSubGrupo = 0
                ' Dependants are written only when vtCprGlo(4, 4) is nonzero.
                If vtCprGlo(4, 4) <> 0 Then
                    iNroDep = 0
                    ' Counts the person's dependants flagged depBenefPenJudic = 1. The count
                    ' decides which cells each dependant's amounts are read from.
                    sqlRead = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
                    sqlRead = sqlRead & " AND depBenefPenJudic = 1"
                    dsetdep = HSIS.BDConexao.Execute(sqlRead)
                    ' Prefixing "0" turns a Null count into 0 and a count of 2 into "02", which
                    ' converts to 2.
                    iNroDep = 0 & dsetdep("c").Value

                    ' Ordered by dependant number, which is the order in which iSubGrupo numbers
                    ' them.
                    sqlRead = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
                    sqlRead = sqlRead & " AND depBenefPenJudic = 1"
                    sqlRead = sqlRead & " ORDER BY depNroDepend ASC"
                    dsetdep = HSIS.BDConexao.Execute(sqlRead)
                    ' The first pass (iSubGrupo 0) does not advance the recordset and writes a
                    ' summary record; each later pass writes the current dependant and then moves
                    ' on. With no matching dependants the loop never runs, so not even the summary
                    ' is written.
                    Do While Not dsetdep.EOF
                        With oCRndPago
                            .CodEmpresa = sCodEmp
                            .NroFilial = filialAnt
                            .CodRetencao = codRetAnt
                            .CPF = cpfAnt
                            .CodGrupo = 999
                            .CodSubGrupo = iSubGrupo
                            .MontaSet()
                            ' A record is inserted only when MontaSet finds no group 999 record
                            ' under subgroup iSubGrupo.
                            If .Retorno = 1 Then
                                .CodEmpresa = sCodEmp
                                .NroFilial = filialAnt
                                .CodRetencao = codRetAnt
                                .CPF = cpfAnt
                                .CodPessoa = codPesAnt
                                .NomeBenef = nomeAnt
                                .CodGrupo = 999
                                .CodCampo = 999
                                If iSubGrupo > 0 Then
                                    ' With a single dependant, that dependant's record repeats the
                                    ' summary totals from cells (4, 19) and (4, 20). It is stored
                                    ' under subgroup 1000 + iSubGrupo, which is 1001.
                                    If iNroDep = 1 Then
                                        .VALOR = vtCprGlo(4, 19)
                                        .DedDep = vtCprGlo(4, 20)
                                        .CodSubGrupo = 1000 + iSubGrupo
                                    Else
                                        ' A Null depIdDep1 becomes 0 and falls to Case Else, which
                                        ' saves zero amounts.
                                        If IsDBNull(dsetdep("depIdDep1").Value) Then
                                            nIdDep = 0
                                        Else
                                            nIdDep = dsetdep("depIdDep1").Value
                                        End If
                                        ' depIdDep1 from 1 to 10 picks a pair of cells: VALOR from
                                        ' column 19 + 2n and DedDep from column 20 + 2n. Example:
                                        ' 3 reads columns 25 and 26.
                                        Select Case nIdDep
                                            Case 1
                                                .VALOR = vtCprGlo(4, 21)
                                                .DedDep = vtCprGlo(4, 22)
                                            Case 2
                                                .VALOR = vtCprGlo(4, 23)
                                                .DedDep = vtCprGlo(4, 24)
                                            Case 3
                                                .VALOR = vtCprGlo(4, 25)
                                                .DedDep = vtCprGlo(4, 26)
                                            Case 4
                                                .VALOR = vtCprGlo(4, 27)
                                                .DedDep = vtCprGlo(4, 28)
                                            Case 5
                                                .VALOR = vtCprGlo(4, 29)
                                                .DedDep = vtCprGlo(4, 30)
                                            Case 6
                                                .VALOR = vtCprGlo(4, 31)
                                                .DedDep = vtCprGlo(4, 32)
                                            Case 7
                                                .VALOR = vtCprGlo(4, 33)
                                                .DedDep = vtCprGlo(4, 34)
                                            Case 8
                                                .VALOR = vtCprGlo(4, 35)
                                                .DedDep = vtCprGlo(4, 36)
                                            Case 9
                                                .VALOR = vtCprGlo(4, 37)
                                                .DedDep = vtCprGlo(4, 38)
                                            Case 10
                                                .VALOR = vtCprGlo(4, 39)
                                                .DedDep = vtCprGlo(4, 40)
                                            Case Else
                                                .VALOR = 0
                                                .DedDep = 0
                                        End Select
                                        .CodSubGrupo = iSubGrupo
                                    End If
                                    .NomeSubGrupo = dsetdep("depNomeDepend").Value
                                    ' Prefixing an empty string turns a Null CPF into an empty
                                    ' one.
                                    .CPFDepend = "" & dsetdep("depCPFNumeroDigito").Value
                                Else
                                    .NomeSubGrupo = ""
                                    .CPFDepend = ""
                                    ' The summary record has no name or CPF. It carries the totals
                                    ' of cells (4, 19) and (4, 20) under subgroup 1000.
                                    .VALOR = vtCprGlo(4, 19)
                                    .DedDep = vtCprGlo(4, 20)
                                    .CodSubGrupo = 1000 + iSubGrupo
                                End If

                                .NroSeqSGrupo = iSubGrupo
                                If opIdFilial(0).Value = True Then
                                    .NroFilialCentral = filialAnt
                                ElseIf opIdFilial(1).Value = True Then
                                    .NroFilialCentral = CShort(Val(cbFilialC.Text))
                                Else
                                    CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                                    sPesPrFil = CR77Lib.oModObj.CR_fPesqPrFil(filialAnt, 14)
                                    If Not VBLibrary.VB6Methods.IsNumeric6(sPesPrFil) Then
                                        .NroFilialCentral = filialAnt
                                    Else
                                        .NroFilialCentral = CShort(Val(sPesPrFil))
                                    End If
                                End If
                                .Salva()
                                If .Retorno <> 0 Then
                                    fGravaCprCol = -1
                                    Exit Function
                                End If
                            End If
                        End With
                        ' Advancing only after the summary pass makes the first dependant be read
                        ' on pass 1.
                        If iSubGrupo > 0 Then
                            dsetdep.MoveNext()
                        End If
                        VBLibrary.VB6Methods.DoEvents6()
                        ' iSubGrupo is then 1 for the first dependant, 2 for the second, and so
                        ' on, and it also becomes their NroSeqSGrupo.
                        iSubGrupo = iSubGrupo + 1
                    Loop
                End If

                '****************************************************************************************************
                ' Geração da Tabela Referente a "Lei 12.027 - Plano Privado de Assistência à Saúde"
                '****************************************************************************************************

                'Dessa forma, não compreendidas nas outras anteriores, para que pessoas físicas e jurídicas possam 
                'comprovar as despesas com assistência médica das pessoas de que trata o art. 30 da IN 1.500/2014.

                'Montado para identificação dos beneficiários da assistência médica.
                If chkIdPlanoPrivAssistSaude.Value <> 0 Then

                    ' Health plan amounts: monetary value and co-payment are each summed per
                    ' provider, holder CPF, beneficiary CPF, birth date, person and dependant
                    ' number. Only retention code 0561 payments between dtInicio and DtFinal whose
                    ' holder CPF is the flushed group's CPF are included.
                    sqlRead = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
                    sqlRead = sqlRead & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR, sum(finVlrCoparticipacao) AS VLRCO"
                    sqlRead = sqlRead & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
                    ' For CST0004 the RUBRICA table is joined, and only rubrics of type D count.
                    If HSIS.CustomID = "CST0004" Then
                        sqlRead = sqlRead & " RUBRICA,"
                    End If
                    sqlRead = sqlRead & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, EMPRESA_DESCRITOR"
                    sqlRead = sqlRead & " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"

                    sqlRead = sqlRead & " AND fihTipoPessoa = tppCodTipoPessoa"
                    sqlRead = sqlRead & " AND tppCodRetencao ='0561'"

                    sqlRead = sqlRead & " AND fihCodPessoa = pfuCodPessoa"

                    ' Only contracts started by DtFinal are included.
                    sqlRead = sqlRead & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

                    sqlRead = sqlRead & " AND fihCodPessoa = finCodPessoa"
                    sqlRead = sqlRead & " AND fihDataCompet = finDataCompet"
                    sqlRead = sqlRead & " AND fihTipoFolha = finTipoFolha"
                    sqlRead = sqlRead & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
                    sqlRead = sqlRead & " AND fihDtInicVigencia = finDtInicVigencia"
                    sqlRead = sqlRead & " AND fihCaracFolha = finCaracFolha"
                    ' Both dates are formatted for the database class in use through
                    ' CR_FormatData.
                    sqlRead = sqlRead & " AND finDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
                    sqlRead = sqlRead & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

                    sqlRead = sqlRead & " AND fihCodEmpresa = dcrCodEmpresa"

                    sqlRead = sqlRead & " AND finCodFornecedor = prsCodPrestador"
                    sqlRead = sqlRead & " AND prsCodEmpresa = dcrCodEmpPrest"

                    'A partir desta data deve ser considerado apenas o cpf do titular, para gerar a mesma chave do registro.
                    sqlRead = sqlRead & " AND finBenefCPFTitular = '" & Replace(cpfAnt, "'", "''") & "'"

                    If HSIS.CustomID = "CST0004" Then
                        sqlRead = sqlRead & " AND finCodigoRubrica = rubCodigoRubrica"
                        sqlRead = sqlRead & " AND rubTipo = 'D'"
                    End If

                    ' GROUP BY and ORDER BY use the same columns, so all rows for one provider
                    ' CNPJ arrive together. The loop below relies on this to detect the end of a
                    ' group.
                    sqlRead = sqlRead & " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
                    sqlRead = sqlRead & " finBenefDataNascimento, finCodPessoa, finNroDependente"

                    sqlRead = sqlRead & " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
                    sqlRead = sqlRead & " finBenefDataNascimento, finCodPessoa, finNroDependente"

                    dsetpsa = HSIS.BDConexao.Execute(sqlRead)
                    ' No rows means no health plan records and no call to GeraRegBenefAssMed.
                    If Not dsetpsa.EOF Then

                        vCNPJFornec = Trim("" & dsetpsa("prsCGCCompleto").Value) & ""
                        ' The provider name lookup passes the company sCodEmp unless P_EmpPrest is
                        ' "000", in which case "000" itself is passed.
                        If P_EmpPrest <> "000" Then
                            vNomeFornec = CR77Lib.oModObj.CR_fGetNomeFornecedor(sCodEmp, Trim("" & dsetpsa("finCodFornecedor").Value))
                        Else
                            vNomeFornec = CR77Lib.oModObj.CR_fGetNomeFornecedor(P_EmpPrest, Trim("" & dsetpsa("finCodFornecedor").Value))
                        End If
                        ' vCNPJFornec is copied into each slot, while sCNPJFornec is the key
                        ' compared against the following rows.
                        sCNPJFornec = Trim("" & dsetpsa("prsCGCCompleto").Value)
                        sCPFAntRegBenef = Trim("" & dsetpsa("finBenefCPFTitular").Value)

                        ' Redimensioning to 0 and then to 1 discards all slots and leaves two
                        ' empty ones. Slot 1 holds the holder and slots 2 and above the
                        ' dependants; slot 0 is not filled here.
                        ReDim vtRegBenef(0)
                        ReDim vtRegBenef(1)
                        ' iNroBenRBen at 0 makes the first dependant of the group go to slot 2
                        ' without a search.
                        iNroBenRBen = 0
                        iNroBenPLS = 0
                        Do While Not dsetpsa.EOF
                            ' Rows for the same holder CPF and provider CNPJ are merged into
                            ' vtRegBenef, and the first row that differs ends the group.
                            If Trim("" & dsetpsa("finBenefCPFTitular").Value) = sCPFAntRegBenef And
                                    sCNPJFornec = Trim("" & dsetpsa("prsCGCCompleto").Value) Then
                                'Titular
                                If Trim("" & dsetpsa("finBenefCPFTitular").Value) = Trim("" & dsetpsa("finBenefCPF").Value) Then
                                    ' A row whose beneficiary CPF equals the holder's belongs to
                                    ' the holder: its value is added and its other fields are
                                    ' overwritten.
                                    vtRegBenef(1).CPF = Trim("" & dsetpsa("finBenefCPF").Value) & ""
                                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsetpsa("finCodPessoa").Value)
                                    vtRegBenef(1).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa("VLR").Value) + CDbl(0 & dsetpsa("VLRCO").Value))
                                    vtRegBenef(1).DataNasc = "" & dsetpsa("finBenefDataNascimento").Value
                                    vtRegBenef(1).RelDepend = ""
                                    vtRegBenef(1).PrestadorCNPJ = vCNPJFornec
                                    vtRegBenef(1).PrestadorNome = vNomeFornec
                                    vtRegBenef(1).Proc = 0
                                ElseIf Not IsDBNull(dsetpsa("finBenefDataNascimento").Value) Then
                                    ' Age at DtFinal in whole years: DateDiff counts calendar
                                    ' years, and one is taken off below when the birthday in
                                    ' DtFinal's year falls after DtFinal.
                                    iAnos = VBLibrary.VB6VariantMethods.DateDiff6("yyyy", dsetpsa("finBenefDataNascimento").Value, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                                    ' Dates formatted as yyyy/mm/dd compare as strings in date
                                    ' order. Example: born 2000/12/31 with DtFinal 2013/06/30
                                    ' gives 13, and 2013/12/31 is later than 2013/06/30, so the
                                    ' age becomes 12.
                                    If VBLibrary.VB6Methods.Format6(VBLibrary.VB6VariantMethods.DateAdd6("yyyy", iAnos, dsetpsa("finBenefDataNascimento").Value), "yyyy/mm/dd", 0, 0) > VBLibrary.VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
                                        iAnos = iAnos - 1
                                    End If
                                    ' A birth date after DtFinal gives a negative age, which is
                                    ' held at 0.
                                    If iAnos < 0 Then
                                        iAnos = 0
                                    End If
                                    ' Minors always get their own dependant slot, even without a
                                    ' CPF.
                                    If iAnos < 18 Then 'Menor de 18 anos
                                        ' Slot choice: the first dependant of the group takes slot
                                        ' 2. Later ones search from slot 2 upward and reuse a slot
                                        ' only when CPF, birth date string and dependant name all
                                        ' match; otherwise a new slot is appended at the end.
                                        If iNroBenRBen < 2 Then
                                            iNroBenRBen = 2
                                            ReDim Preserve vtRegBenef(iNroBenRBen)
                                        Else
                                            Fim = False
                                            For lin = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                                sCPFBenef = Trim("" & dsetpsa("finBenefCPF").Value) & ""
                                                vDtNascDep = "" & dsetpsa("finBenefDataNascimento").Value
                                                vNomeDepExt = CR77Lib.oModObj.CR_fGetNomeDependente(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value) 'Melhoria da Comparação da ordenação de dependentes
                                                If sCPFBenef = vtRegBenef(lin).CPF And _
                                                    vDtNascDep = vtRegBenef(lin).DataNasc And _
                                                    vNomeDepExt = vtRegBenef(lin).Nome Then
                                                    iNroBenRBen = lin
                                                    Fim = True
                                                    Exit For
                                                End If
                                            Next lin
                                            ' No match: the array grows by one and the row goes
                                            ' into the new last slot, keeping the earlier slots.
                                            If Fim = False Then
                                                iNroBenRBen = VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                                ReDim Preserve vtRegBenef(iNroBenRBen)
                                            End If
                                        End If
                                        ' Amounts add up within the slot, so several rows for the
                                        ' same dependant give one total. The holder's CPF and name
                                        ' are also set in slot 1, so it is filled even when the
                                        ' holder has no row of their own.
                                        vtRegBenef(iNroBenRBen).CPF = Trim("" & dsetpsa("finBenefCPF").Value) & ""
                                        vtRegBenef(iNroBenRBen).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value)
                                        vtRegBenef(iNroBenRBen).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa("VLR").Value) + CDbl(0 & dsetpsa("VLRCO").Value))
                                        vtRegBenef(iNroBenRBen).DataNasc = "" & dsetpsa("finBenefDataNascimento").Value
                                        vtRegBenef(iNroBenRBen).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value)
                                        vtRegBenef(iNroBenRBen).PrestadorCNPJ = vCNPJFornec
                                        vtRegBenef(iNroBenRBen).PrestadorNome = vNomeFornec
                                        vtRegBenef(iNroBenRBen).Proc = 0
                                        vtRegBenef(1).CPF = Trim("" & dsetpsa("finBenefCPFTitular").Value) & ""
                                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsetpsa("finCodPessoa").Value)
                                    ElseIf Not IsDBNull(Trim(("" & dsetpsa("finBenefCPF").Value))) AndAlso Trim(Trim(("" & dsetpsa("finBenefCPF").Value))) <> "" Then
                                        If iNroBenRBen < 2 Then
                                            iNroBenRBen = 2
                                            ReDim Preserve vtRegBenef(iNroBenRBen)
                                        Else
                                            Fim = False
                                            For lin = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                                sCPFBenef = Trim("" & dsetpsa("finBenefCPF").Value) & ""
                                                vDtNascDep = "" & dsetpsa("finBenefDataNascimento").Value
                                                vNomeDepExt = CR77Lib.oModObj.CR_fGetNomeDependente(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value) 'Melhoria da Comparação da ordenação de dependentes
                                                If sCPFBenef = vtRegBenef(lin).CPF And _
                                                    vDtNascDep = vtRegBenef(lin).DataNasc And _
                                                    vNomeDepExt = vtRegBenef(lin).Nome Then
                                                    iNroBenRBen = lin
                                                    Fim = True
                                                    Exit For
                                                End If
                                            Next lin
                                            If Fim = False Then
                                                iNroBenRBen = VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                                ReDim Preserve vtRegBenef(iNroBenRBen)
                                            End If
                                        End If
                                        vtRegBenef(iNroBenRBen).CPF = Trim("" & dsetpsa("finBenefCPF").Value) & ""
                                        vtRegBenef(iNroBenRBen).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value)
                                        vtRegBenef(iNroBenRBen).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa("VLR").Value) + CDbl(0 & dsetpsa("VLRCO").Value))
                                        vtRegBenef(iNroBenRBen).DataNasc = "" & dsetpsa("finBenefDataNascimento").Value
                                        vtRegBenef(iNroBenRBen).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value)
                                        vtRegBenef(iNroBenRBen).PrestadorCNPJ = vCNPJFornec
                                        vtRegBenef(iNroBenRBen).PrestadorNome = vNomeFornec
                                        vtRegBenef(iNroBenRBen).Proc = 0
                                        vtRegBenef(1).CPF = Trim("" & dsetpsa("finBenefCPFTitular").Value) & ""
                                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsetpsa("finCodPessoa").Value)
                                    Else
                                        ' An adult without a CPF has the amount added to the
                                        ' holder's slot.
                                        vtRegBenef(1).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa("VLR").Value) + CDbl(0 & dsetpsa("VLRCO").Value))
                                        vtRegBenef(1).CPF = Trim("" & dsetpsa("finBenefCPFTitular").Value) & ""
                                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsetpsa("finCodPessoa").Value)
                                    End If
                                ElseIf Not IsDBNull(Trim(("" & dsetpsa("finBenefCPF").Value))) AndAlso Trim(Trim(("" & dsetpsa("finBenefCPF").Value))) <> "" Then
                                    ' No birth date but a non-blank CPF: the row is treated as a
                                    ' dependant with the same slot search, and the stored birth
                                    ' date is empty.
                                    If iNroBenRBen < 2 Then
                                        iNroBenRBen = 2
                                        ReDim Preserve vtRegBenef(iNroBenRBen)
                                    Else
                                        Fim = False
                                        For lin = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                            sCPFBenef = Trim("" & dsetpsa("finBenefCPF").Value) & ""
                                            vDtNascDep = "" & dsetpsa("finBenefDataNascimento").Value
                                            vNomeDepExt = CR77Lib.oModObj.CR_fGetNomeDependente(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value) 'Melhoria da Comparação da ordenação de dependentes
                                            If sCPFBenef = vtRegBenef(lin).CPF And _
                                                vDtNascDep = vtRegBenef(lin).DataNasc And _
                                                vNomeDepExt = vtRegBenef(lin).Nome Then
                                                iNroBenRBen = lin
                                                Fim = True
                                                Exit For
                                            End If
                                        Next lin
                                        If Fim = False Then
                                            iNroBenRBen = VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                            ReDim Preserve vtRegBenef(iNroBenRBen)
                                        End If
                                    End If
                                    vtRegBenef(iNroBenRBen).CPF = Trim("" & dsetpsa("finBenefCPF").Value) & ""
                                    vtRegBenef(iNroBenRBen).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value)
                                    vtRegBenef(iNroBenRBen).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa("VLR").Value) + CDbl(0 & dsetpsa("VLRCO").Value))
                                    vtRegBenef(iNroBenRBen).DataNasc = "" & dsetpsa("finBenefDataNascimento").Value
                                    vtRegBenef(iNroBenRBen).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsetpsa("finCodPessoa").Value, dsetpsa("finNroDependente").Value)
                                    vtRegBenef(iNroBenRBen).PrestadorCNPJ = vCNPJFornec
                                    vtRegBenef(iNroBenRBen).PrestadorNome = vNomeFornec
                                    vtRegBenef(iNroBenRBen).Proc = 0
                                    vtRegBenef(1).CPF = Trim("" & dsetpsa("finBenefCPFTitular").Value) & ""
                                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsetpsa("finCodPessoa").Value)
                                Else
                                    ' No birth date and no CPF: the amount goes to the holder.
                                    vtRegBenef(1).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa("VLR").Value) + CDbl(0 & dsetpsa("VLRCO").Value))
                                    vtRegBenef(1).CPF = Trim("" & dsetpsa("finBenefCPFTitular").Value) & ""
                                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsetpsa("finCodPessoa").Value)
                                End If
                            Else
                                ' The finished group is written. iSubGrupo and sPesPrFil are passed as
                                ' left above; sPesPrFil is "" unless a central-branch lookup ran.
                                If GeraRegBenefAssMed(iSubGrupo, sPesPrFil) = -1 Then
                                    fGravaCprCol = -1
                                    Exit Function
                                End If
                                ' iNroBenPLS is reset only when the holder CPF changes, not when
                                ' only the provider changes.
                                If Trim("" & dsetpsa("finBenefCPFTitular").Value) <> sCPFAntRegBenef Then
                                    iNroBenPLS = 0
                                End If
                                sCPFAntRegBenef = Trim("" & dsetpsa("finBenefCPFTitular").Value)
                                ' A new provider CNPJ refreshes the stored CNPJ, the provider name
                                ' lookup and the comparison key.
                                If Trim("" & dsetpsa("prsCGCCompleto").Value) <> sCNPJFornec Then
                                    vCNPJFornec = Trim("" & dsetpsa("prsCGCCompleto").Value) & ""
                                    If P_EmpPrest <> "000" Then
                                        vNomeFornec = CR77Lib.oModObj.CR_fGetNomeFornecedor(sCodEmp, Trim("" & dsetpsa("finCodFornecedor").Value))
                                    Else
                                        vNomeFornec = CR77Lib.oModObj.CR_fGetNomeFornecedor(P_EmpPrest, Trim("" & dsetpsa("finCodFornecedor").Value))
                                    End If
                                    sCNPJFornec = Trim("" & dsetpsa("prsCGCCompleto").Value)
                                End If

                                ' Slots are cleared for the next group.
                                ReDim vtRegBenef(0)
                                ReDim vtRegBenef(1)
                                iNroBenRBen = 0
                                ' Continue Do skips MoveNext, so the row that ended the group is
                                ' read again as the first row of the new group.
                                Continue Do
                            End If
                            dsetpsa.MoveNext()
                        Loop
                        ' The last group is still pending when the recordset ends, and it is
                        ' written here.
                        If GeraRegBenefAssMed(iSubGrupo, sPesPrFil) = -1 Then
                            fGravaCprCol = -1
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If

        ' Closing call: the pending group has been written and no new group is started.
        If pPtGrv = 1 Then
            Exit Function
        End If

        ' The current row becomes the new group. Its branch, retention code, person code, name and
        ' CPF are the key that later rows are compared with, and they supply the data written at
        ' the next flush.
        filialAnt = dsethea("fihNroFilial").Value
        codRetAnt = dsethea("tppCodRetencao").Value
        codPesAnt = dsethea("fihCodPessoa").Value
        nomeAnt = dsethea("mteNomeExtenso").Value
        If IsDBNull(dsethea("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea("pfiCPFNumeroDigito").Value) = "" Then
            cpfAnt = ""
        Else
            cpfAnt = dsethea("pfiCPFNumeroDigito").Value
        End If
        ' cpfAtu is aligned with cpfAnt for the next comparison.
        cpfAtu = cpfAnt

        'Zerando Valores de Rendimentos
        For lin = 4 To 8
            ' Totals are cleared before the current row is added below.
            For col = 1 To 120
                vtCprGlo(lin, col) = 0
            Next col
        Next lin

        'Zerando Grupo R.R.A.
        For col = 0 To 9
            ' The RRA slots of vtCprRRA are emptied for the new group.
            vtCprRRA(col).CodRetencao = ""
            vtCprRRA(col).DeclPagador = ""
            vtCprRRA(col).IdTpAdv = ""
            vtCprRRA(col).InscrAdv = ""
            vtCprRRA(col).NomeAdv = ""
            vtCprRRA(col).NroProcesso = ""
            vtCprRRA(col).Natureza = ""
            vtCprRRA(col).Observacao = ""
        Next col

        'Zerando Deduções por Dependentes
        vlDepend = 0
        vlDependPL = 0

        ' Adding into freshly zeroed totals copies the current row's amounts.
        For lin = 4 To 8
            For col = 1 To 120
                vtCprGlo(lin, col) = vtCprGlo(lin, col) + vtCprRd(lin, col)
            Next col
        Next lin
        ' The current row's INSS deductions start the new group's monthly table, which was cleared
        ' during the flush.
        vtDedINSS(1, Month(dsethea("fihDataPagto").Value)) += DedTotINSS
        vtDedINSS(2, Month(dsethea("fihDataPagto").Value)) += DedParcINSS

        'Tratamento para Redução da Base do Imposto de Renda do Ano de Dezembro de 2004
        'Decisão de Solicitação de Crédito devido ao Decreto N.º 5.307, de 16-12-2004
        If chkSubDD.Value = System.Windows.Forms.CheckState.Checked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
            ' Same 2004 reduction as in the merge path. The DD markers were cleared above only if
            ' the CPF changed, so a continuing person keeps the cap already used this month.
            If Month(dsethea("fihDataPagto").Value) >= 8 And Month(dsethea("fihDataPagto").Value) <= 12 Then
                'Redução da Base de Imposto de Renda - Rendimentos de Salário
                If vtCprRd(4, 1) > 0 And RendSal > 0 Then
                    ' A new month opens a fresh cap of 100, as in the merge path.
                    If Month(dsethea("fihDataPagto").Value) <> mesAntSalDD Then
                        If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
                            RendSal = 100
                        End If
                        If RendSal < 100 Then
                            vRedSL = RendSal
                            vRedAcSL = RendSal
                        Else
                            vRedSL = 100
                            vRedAcSL = RendSal
                        End If
                        vRendAntSL = RendSal
                        vtCprGlo(4, 1) -= vRedSL
                        vtCprGlo(5, 7) += vRedSL
                        mesAntSalDD = Month(dsethea("fihDataPagto").Value)
                    Else
                        If vRedAcSL < 100 Then
                            vRendAntSL += RendSal
                            If vRendAntSL < 100 Then
                                vRedSL = RendSal
                                vRedAcSL += vRedSL
                            Else
                                vRedSL = 100 - vRedAcSL
                                vRedAcSL = 100
                            End If
                            vtCprGlo(4, 1) -= vRedSL
                            vtCprGlo(5, 7) += vRedSL
                        End If
                    End If
                End If
                'Redução da Base de Imposto de Renda - Rendimentos de Férias
                If vtCprRd(4, 1) > 0 And RendFer > 0 Then
                    If Month(dsethea("fihDataPagto").Value) <> mesAntFerDD Then
                        If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
                            RendFer = 100
                        End If
                        If RendFer < 100 Then
                            vRedFer = RendFer
                            vRedAcFer = RendFer
                        Else
                            vRedFer = 100
                            vRedAcFer = RendFer
                        End If
                        vRendAntFer = RendFer
                        vtCprGlo(4, 1) -= vRedFer
                        vtCprGlo(5, 7) += vRedFer
                        mesAntFerDD = Month(dsethea("fihDataPagto").Value)
                    Else
                        If vRedAcFer < 100 Then
                            vRendAntFer += RendFer
                            If vRendAntFer < 100 Then
                                vRedFer = RendFer
                                vRedAcFer += vRedFer
                            Else
                                vRedFer = 100 - vRedAcFer
                                vRedAcFer = 100
                            End If
                            vtCprGlo(4, 1) -= vRedFer
                            vtCprGlo(5, 7) += vRedFer
                        End If
                    End If
                End If
                'Redução da Base de Imposto de Renda - Rendimentos de PLR
                If vtCprRd(4, 1) > 0 And RendPL > 0 Then
                    If Month(dsethea("fihDataPagto").Value) <> mesAntPLDD Then
                        If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
                            RendPL = 100
                        End If
                        If RendPL < 100 Then
                            vRedPL = RendPL
                            vRedAcPL = RendPL
                        Else
                            vRedPL = 100
                            vRedAcPL = RendPL
                        End If
                        vRendAntPL = RendPL
                        vtCprGlo(4, 1) -= vRedPL
                        vtCprGlo(5, 7) += vRedPL
                        mesAntPLDD = Month(dsethea("fihDataPagto").Value)
                    Else
                        If vRedAcPL < 100 Then
                            vRendAntPL += RendPL
                            If vRendAntPL < 100 Then
                                vRedPL = RendPL
                                vRedAcPL += vRedPL
                            Else
                                vRedPL = 100 - vRedAcPL
                                vRedAcPL = 100
                            End If
                            vtCprGlo(4, 1) -= vRedPL
                            vtCprGlo(5, 7) += vRedPL
                        End If
                    End If
                End If
            End If
        End If

        'Tratamento para Dedução Legal de Contribuições para Entidade de Previdência Complementar
        If vtCprRd(4, 1) > 0 And RendSal > 0 And vlTotDed <> 0 Then
            ' Same pension deduction rule. The month markers were reset by the flush, so the first
            ' row of the new group always counts when its conditions hold.
            If Month(dsethea("fihDataPagto").Value) <> mesAntSal Then
                vtCprGlo(4, 5) += vlTotDed
                mesAntSal = Month(dsethea("fihDataPagto").Value)
            End If
        End If
        If vtCprRd(4, 1) > 0 And RendFer > 0 And vlTotDed <> 0 Then
            If Month(dsethea("fihDataPagto").Value) <> mesAntFer Then
                vtCprGlo(4, 5) += vlTotDed
                mesAntFer = Month(dsethea("fihDataPagto").Value)
            End If
        End If
        If vtCprRd(4, 1) > 0 And RendPL > 0 And vlTotDed <> 0 Then
            If Month(dsethea("fihDataPagto").Value) <> mesAntPL Then
                vtCprGlo(4, 5) += vlTotDed
                mesAntPL = Month(dsethea("fihDataPagto").Value)
            End If
        End If
        If vtCprRd(4, 1) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 And vlTotDed <> 0 Then
            If Month(dsethea("fihDataPagto").Value) <> mesAnt Then
                vtCprGlo(4, 5) += vlTotDed
                mesAnt = Month(dsethea("fihDataPagto").Value)
            End If
        End If


        'Tratamento para Dedução Legal de Dependentes
        If vtCprRd(6, 1) > 0 And vlTotDed <> 0 Then
            ' The dependant deductions restart from this row.
            vlDepend = vlTotDed
        End If
        If vtCprRd(7, 2) > 0 And vlTotDedPL <> 0 Then
            vlDependPL = vlTotDedPL
        End If

        'Tratamento Tributação Exclusiva 13º Salário
        If chkSubDD.Value = System.Windows.Forms.CheckState.Checked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
            ' The 13th salary reduction applies here only if mes13SalDD is still 0 for this
            ' person.
            If Month(dsethea("fihDataPagto").Value) >= 8 And Month(dsethea("fihDataPagto").Value) <= 12 Then
                If mes13SalDD = 0 Then
                    If vtCprRd(6, 1) + Ded13S > 0 Then
                        If vtCprRd(6, 1) + Ded13S < 100 Then
                            vRed13 = vtCprRd(6, 1) + Ded13S
                        Else
                            vRed13 = 100
                        End If

                        If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
                            vRed13 = 100
                        End If

                        vtCprGlo(6, 1) -= vRed13
                        vtCprGlo(5, 7) += vRed13
                        mes13SalDD = Month(dsethea("fihDataPagto").Value)
                    End If
                End If
            End If
        End If

        ' Per-row inputs are cleared, as in the merge path.
        For lin = 4 To 8
            'Zerando Valores de Rendimentos
            For col = 1 To 120
                vtCprRd(lin, col) = 0
            Next col
        Next lin
        vlTotDed = 0
        vlTotDedPL = 0
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0
        Ded13S = 0
        fGravaCprCol = 0

Exit_fGravaCprCol:
        Exit Function

TrataErro:

        ' Error 9 is subscript out of range. Its message points at the subgroup setup, whose codes
        ' give the vtCprGlo indexes.
        If Err.Number = 9 Then
            iMsgRet = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Comprovante Colaboradores - Revise os Subgrupos")
        Else
            iMsgRet = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Comprovante Colaboradores")
        End If

        ' vbRetry reruns the failing statement and vbIgnore continues with the next one. Any other
        ' answer returns -1 through Exit_fGravaCprCol.
        Select Case iMsgRet
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select

        fGravaCprCol = -1

        Resume Exit_fGravaCprCol
        Resume

    End Function
End Class
