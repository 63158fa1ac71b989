' Writes one person's yearly income-statement records by control break over the payroll rows read
' from dsethea. Each call either folds the current row's values (vtCprRd, RendSal, RendFer,
' RendPL, Ded13S, vlTotDed, vlTotDedPL, DedTotINSS, DedParcINSS) into the running totals in
' vtCprGlo and vtDedINSS, or, when filial, retention code or CPF differ from the stored *Ant keys
' or pPtGrv is not 0, first flushes those totals and then reseeds them from the current row. The
' flush saves, through oCRndPago, one record per configured subgroup cell and one per dependent
' flagged with depBenefPenJudic. When chkIdPlanoPrivAssistSaude is checked, it also groups
' provider beneficiaries into vtRegBenef and passes each group to GeraRegBenefAssMed. The per-row
' values are zeroed before every successful return, so the caller fills them afresh for each row,
' and a final call with pPtGrv 1 writes the last person without touching dsethea.
Partial Class f77ComprovRendimentos2013
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Control-break step for the current dsethea row. pPtGrv 0 is a normal row; 1 only flushes;
    ''' any other value flushes and then reseeds exactly as 0 does. The result is 0 on success, or
    ''' -1 when a save, delete, helper call or handled error fails.
    ''' </summary>
    Private Function fGravaCprCol(ByRef pPtGrv As Short) As Short

        Dim iErro As Short
        Dim iLinha As Short
        Dim iColuna As Short
        Dim iCampo As Short
        Dim iSubGrupo As Short
        Dim iNroDep As Short

        Dim sSQL As String = ""
        Dim vlValorAnt As Double
        Dim vlDedDepAnt As Double
        Dim sNroFilialC As String = ""
        Dim iIdDep As Short
        Dim scnpjAnt As String = ""
        Dim scpfTitAnt As String = ""
        Dim iCpoBenPLS As Short

        Dim oCP As New Stack(Of Integer)

        Dim bFaixaEtaria As Boolean

        Dim sCPFBenef As String = ""
        Dim sDtNascBen As Object = Nothing
        Dim sNomeDepend As String = ""
        Dim sCNPJ As String = ""
        Dim sNomeFor As String = ""

        ' Every runtime error jumps to TrataErro, which may retry the statement, continue after it
        ' or end the function with -1. This includes array indexes built from subgroup codes that
        ' fall out of range.
        On Error GoTo TrataErro

        ' Only a normal row can continue the current person; any other pPtGrv goes straight to the
        ' flush.
        If pPtGrv = 0 Then

            ' A null or blank CPF becomes the empty string, so two rows without a CPF compare as
            ' the same person.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                cpfAtu = ""
            Else
                cpfAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If

            ' The same person continues only when three things hold: the filial matches (or
            ' chkUnifCompr merges all filials), the retention code matches and the CPF matches.
            ' Any mismatch falls through to the flush below, which writes the previous person and
            ' then starts the new one from this row.
            If dsethea.Fields("fihNroFilial").Value = filialAnt Or chkUnifCompr.Value = 1 Then
                If dsethea.Fields("tppCodRetencao").Value = codRetAnt Then
                    If cpfAtu = cpfAnt Then

                        ' Adds this row's rows 4 to 7, columns 1 to 40 of vtCprRd into the
                        ' person's running totals; vtCprRd itself is cleared at the end of this
                        ' branch.
                        For iLinha = 4 To 7
                            For iColuna = 1 To 40
                                vtCprGlo(iLinha, iColuna) += vtCprRd(iLinha, iColuna)
                            Next
                        Next

                        ' INSS deductions are kept per payment month, the total in row 1 and the
                        ' partial in row 2. They are only resolved into vtCprGlo(4, 2) at flush
                        ' time, so rows sharing a month add into the same slot.
                        vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) += DedTotINSS
                        vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) += DedParcINSS

                        ' This extra reduction applies only when chkSubDD is checked, txeAnoRef
                        ' holds 2004, txCdRetIR is "0561" and the payment month is August to
                        ' December. It moves amounts out of vtCprGlo(4, 1) and into vtCprGlo(5,
                        ' 7), so the sum of the two cells is unchanged.
                        If chkSubDD.Value = 1 And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
                            If (Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12) Then

                                ' The RendSal reduction is capped at 100 per payment month. A
                                ' month different from mesAntSalDD starts a new cap, and later
                                ' rows in that month only take what is left. Example: RendSal 60
                                ' and then 70 in one month reduce by 60 and then 40, leaving
                                ' vRedAcSL at 100, so a third row reduces nothing.
                                If vtCprRd(4, 1) > 0 And RendSal > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSalDD Then
                                        ' With chkLimDed unchecked, RendSal is forced to 100, so
                                        ' the full 100 is taken whatever the real amount was.
                                        If chkLimDed.Value = 0 Then
                                            RendSal = 100
                                        End If
                                        If RendSal < 100 Then
                                            vRedSL = RendSal
                                            vRedAcSL = RendSal
                                        Else
                                            vRedSL = 100
                                            ' When RendSal is 100 or more, the accumulator starts
                                            ' at RendSal itself, which is already at or above 100,
                                            ' so the same month's later rows reduce nothing.
                                            vRedAcSL = RendSal
                                        End If
                                        vRendAntSL = RendSal
                                        vtCprGlo(4, 1) -= vRedSL
                                        vtCprGlo(5, 7) += vRedSL
                                        mesAntSalDD = Month(dsethea.Fields("fihDataPagto").Value)
                                    Else
                                        If vRedAcSL < 100 Then
                                            vRendAntSL += RendSal
                                            If vRendAntSL < 100 Then
                                                vRedSL = RendSal
                                                vRedAcSL += vRedSL
                                            Else
                                                ' The running sum has reached 100, so only the
                                                ' remainder up to 100 is taken and the accumulator
                                                ' is pinned at 100.
                                                vRedSL = 100 - vRedAcSL
                                                vRedAcSL = 100
                                            End If
                                            vtCprGlo(4, 1) -= vRedSL
                                            vtCprGlo(5, 7) += vRedSL
                                        End If
                                    End If
                                End If
                                ' This is the same month-capped reduction as for RendSal, driven
                                ' by RendFer with its own trackers mesAntFerDD, vRedAcFer and
                                ' vRendAntFer.
                                If vtCprRd(4, 1) > 0 And RendFer > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFerDD Then
                                        If chkLimDed.Value = 0 Then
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
                                        mesAntFerDD = Month(dsethea.Fields("fihDataPagto").Value)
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
                                ' The same reduction again for RendPL, with its own trackers
                                ' mesAntPLDD, vRedAcPL and vRendAntPL.
                                If vtCprRd(4, 1) > 0 And RendPL > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPLDD Then
                                        If chkLimDed.Value = 0 Then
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
                                        mesAntPLDD = Month(dsethea.Fields("fihDataPagto").Value)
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

                        ' vlTotDed enters vtCprGlo(4, 5) at most once per payment month for each
                        ' kind of income. mesAntSal, mesAntFer and mesAntPL each remember the last
                        ' month they counted, so further rows in that month do not add it again.
                        If vtCprRd(4, 1) > 0 And RendSal > 0 And vlTotDed <> 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                                vtCprGlo(4, 5) += vlTotDed
                                mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If vtCprRd(4, 1) > 0 And RendFer > 0 And vlTotDed <> 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                                vtCprGlo(4, 5) += vlTotDed
                                mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If vtCprRd(4, 1) > 0 And RendPL > 0 And vlTotDed <> 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                                vtCprGlo(4, 5) += vlTotDed
                                mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If

                        ' Rows with a positive vtCprRd(4, 1) but none of RendSal, RendFer or
                        ' RendPL use the separate mesAnt tracker for the same once-per-month rule.
                        If vtCprRd(4, 1) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                            If vlTotDed <> 0 Then
                                If Month(dsethea.Fields("fihDataPagto").Value) <> mesAnt Then
                                    vtCprGlo(4, 5) += vlTotDed
                                    mesAnt = Month(dsethea.Fields("fihDataPagto").Value)
                                End If
                            End If
                        End If

                        ' vlDepend and vlDependPL are overwritten, not summed. The last non-zero
                        ' value seen for the person is what the flush subtracts from the totals
                        ' and stores as DedDep.
                        If vtCprRd(6, 1) > 0 Then
                            If vlTotDed <> 0 Then
                                vlDepend = vlTotDed
                            End If
                        End If
                        If vtCprRd(7, 2) > 0 Then
                            If vlTotDedPL <> 0 Then
                                vlDependPL = vlTotDedPL
                            End If
                        End If

                        ' The Ded13S reduction is also capped at 100 but is taken once per person,
                        ' because mes13SalDD stays non-zero until a flush sees a different CPF.
                        ' Example: vtCprRd(6, 1) + Ded13S of 40 reduces by 40, and 250 reduces by
                        ' 100. With chkLimDed unchecked it reduces by 100 whatever the sum.
                        If chkSubDD.Value = 1 And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
                            If (Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12) Then
                                If mes13SalDD = 0 Then
                                    If (vtCprRd(6, 1) + Ded13S) > 0 Then
                                        If (vtCprRd(6, 1) + Ded13S) < 100 Then
                                            vRed13 = vtCprRd(6, 1) + Ded13S
                                        Else
                                            vRed13 = 100
                                        End If
                                        If chkLimDed.Value = 0 Then
                                            vRed13 = 100
                                        End If
                                        vtCprGlo(6, 1) -= vRed13
                                        vtCprGlo(5, 7) += vRed13
                                        mes13SalDD = Month(dsethea.Fields("fihDataPagto").Value)
                                    End If
                                End If
                            End If
                        End If

                        ' Clears the per-row values so the caller can fill them for the next row;
                        ' the running totals in vtCprGlo and vtDedINSS are kept.
                        For iLinha = 4 To 7
                            For iColuna = 1 To 40
                                vtCprRd(iLinha, iColuna) = 0
                            Next
                        Next
                        vlTotDed = 0
                        vlTotDedPL = 0
                        DedTotINSS = 0
                        DedParcINSS = 0
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                        Ded13S = 0
                        fGravaCprCol = 0
                        Exit Function
                    End If
                End If
            End If

        End If

        ' Resolves the monthly INSS slots: each month adds its total when that is zero or more,
        ' otherwise its partial. Example: a total of -50 with a partial of 30 adds 30, while a
        ' total of 80 adds 80 and ignores the partial.
        For iLinha = 1 To 12
            If vtDedINSS(1, iLinha) >= 0 Then
                vtCprGlo(4, 2) += vtDedINSS(1, iLinha)
            Else
                vtCprGlo(4, 2) += vtDedINSS(2, iLinha)
            End If
        Next

        ' Clears the monthly slots and the plain once-per-month trackers so the next person cannot
        ' inherit a month already counted.
        For iLinha = 1 To 12
            vtDedINSS(1, iLinha) = 0
            vtDedINSS(2, iLinha) = 0
        Next

        mesAnt = 0
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0

        ' The reduction trackers survive a filial or retention-code change for the same CPF. The
        ' 100 caps and the single Ded13S reduction therefore keep spanning all of that CPF's
        ' records.
        If cpfAtu <> cpfAnt Then
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0
        End If

        ' The dependent amounts captured while accumulating are taken out of the totals here. They
        ' are then stored separately as DedDep on subgroups 601 and 702.
        vtCprGlo(6, 1) -= vlDepend
        vtCprGlo(6, 3) -= vlDependPL
        vtCprGlo(7, 2) -= vlDependPL
        '03/09/2012
        If Not opAbrang(2).Value And opIndRet(1).Value And Not vtCprGlo(4, 6) > 0 Then
            ' Under this option combination nothing is written for the person unless vtCprGlo(4,
            ' 6) is positive; FimOK still reseeds from the current row.
            GoTo FimOK
        End If
        'fim 03/09/2012
        If cpfAnt = "" Then
            ' An empty cpfAnt means nothing has been accumulated yet (the very first row) or the
            ' person has no CPF; either way no records are written.
            GoTo FimOK
        End If

        ' Without a positive vtCprGlo(4, 1), columns 2 to 6 of row 4 are zeroed so their
        ' deductions are not written.
        If vtCprGlo(4, 1) <= 0 Then
            vtCprGlo(4, 2) = 0
            vtCprGlo(4, 3) = 0
            vtCprGlo(4, 4) = 0
            vtCprGlo(4, 5) = 0
            vtCprGlo(4, 6) = 0
        End If

        iCampo = 0
        iSubGrupo = 0

        ' Reads the subgroups of group vrCodGrupo in code order; they decide which vtCprGlo cells
        ' become records. Single quotes in P_EmpRubrica are doubled so the SQL literal stays one
        ' string.
        sSQL = "SELECT * FROM GRUPAMENTO WHERE gsgCodEmpresa ='" & Replace(P_EmpRubrica, "'", "''") & "'"
        sSQL = sSQL & " AND gsgCodGrupo = " & vrCodGrupo
        sSQL = sSQL & " ORDER BY gsgCodSubGrupo"

        dsetgsg = HSIS.BDConexao.Execute(sSQL)

        Do While Not dsetgsg.EOF

            'PALIATIVO EM 07/11/11
            If dsetgsg.Fields("gsgCodSubGrupo").Value > 400 And dsetgsg.Fields("gsgCodSubGrupo").Value < 800 Then
                ' Only codes from 401 to 799 whose grouping is not "999" map to cells; other rows
                ' are skipped but still advance the recordset.
                If Trim(dsetgsg.Fields("gsgCodGrupamento").Value) <> "999" Then

                    ' The three-digit code gives the cell: the hundreds digit is the row and the
                    ' last two digits are the column. Example: 605 formats as "605", giving row 6,
                    ' column 5, and 412 gives row 4, column 12. The string pieces convert
                    ' implicitly to Short.
                    iLinha = Strings.Left(VBLibrary.VB6Methods.Format6(dsetgsg.Fields("gsgCodSubGrupo").Value, "000"), 1)
                    iColuna = Strings.Right(VBLibrary.VB6Methods.Format6(dsetgsg.Fields("gsgCodSubGrupo").Value, "000"), 2)

                    ' Negative totals are written as zero.
                    If vtCprGlo(iLinha, iColuna) < 0 Then
                        vtCprGlo(iLinha, iColuna) = 0
                    End If

                    ' Grouping "000" rows are written only when their value is non-zero; every
                    ' other grouping is written even at zero.
                    If (Trim(dsetgsg.Fields("gsgCodGrupamento").Value) <> "000") Or (vtCprGlo(iLinha, iColuna) <> 0) Then

                        ' CodCampo is the row digit, and NroSeqSGrupo restarts at 1 for each new
                        ' row. This relies on the ORDER BY keeping each row's codes together.
                        ' Example: subgroups 401, 403 and 601 get sequence 1, 2 and 1.
                        If iLinha <> iCampo Then
                            iCampo = iLinha
                            iSubGrupo = 0
                        End If

                        vlValorAnt = 0
                        vlDedDepAnt = 0
                        ' Looks up a stored record with the same key. If one exists, its VALOR and
                        ' DedDep are kept and it is deleted before the new one is saved. The
                        ' stored figure is therefore merged into the new VALOR rather than
                        ' replaced.
                        With oCRndPago
                            .CodEmpresa = sCodEmp
                            .NroFilial = filialAnt
                            .CodRetencao = codRetAnt
                            .CPF = cpfAnt
                            .CodGrupo = vrCodGrupo
                            .CodSubGrupo = dsetgsg.Fields("gsgCodSubGrupo").Value
                            .MontaSet()
                            ' A Retorno of 0 from MontaSet means a matching record was found.
                            If .Retorno = 0 Then
                                vlValorAnt = CR77Lib.oLib.CR_fFormataValor(.VALOR)
                                vlDedDepAnt = CR77Lib.oLib.CR_fFormataValor(.DedDep)
                                .Exclui()
                                ' A non-zero Retorno from Exclui ends the whole flush with -1.
                                If .Retorno Then
                                    fGravaCprCol = -1
                                    Exit Function
                                End If
                            End If

                            .CodEmpresa = sCodEmp
                            .NroFilial = filialAnt
                            .CodRetencao = codRetAnt
                            .CPF = cpfAnt
                            .CodPessoa = codPesAnt
                            .NomeBenef = nomeAnt
                            .CodGrupo = vrCodGrupo
                            iSubGrupo += 1
                            .CodCampo = iCampo
                            .CodSubGrupo = dsetgsg.Fields("gsgCodSubGrupo").Value
                            'PALIATIVO EM 07/11 PARA QUE ENTRE ESTA NOVA DESCRIÇÃO PARA ATENDER A MUDANCA DO LEIAUTE DA DIRF NA LINHA 015 DO RV
                            If .CodSubGrupo = 702 Then
                                .NomeSubGrupo = "O total informado na linha 03 do Quadro 5 já inclui o valor total pago a título de PLR correspondente a R$"
                            Else
                                .NomeSubGrupo = dsetgsg.Fields("gsgDenomGrupamento").Value
                            End If
                            ' Example: a current total of 500 with a stored VALOR of 200 and
                            ' DedDep of 30 saves a VALOR of 730.
                            .VALOR = vtCprGlo(iLinha, iColuna) + vlValorAnt + vlDedDepAnt
                            .NroSeqSGrupo = iSubGrupo
                            ' Only 601 and 702 carry the dependent amounts subtracted earlier;
                            ' every other subgroup stores DedDep 0.
                            If .CodSubGrupo = 601 Then
                                .DedDep = vlDepend
                            ElseIf .CodSubGrupo = 702 Then
                                .DedDep = vlDependPL
                            Else
                                .DedDep = 0
                            End If
                            ' NroFilialCentral is chosen by the option buttons. opIdFilial(0) uses
                            ' the record's own filial and opIdFilial(1) uses the number chosen in
                            ' cbFilialC. Otherwise CR_fPesqPrFil is asked with 14, and a
                            ' non-numeric answer falls back to the record's own filial.
                            If opIdFilial(0).Value = True Then
                                .NroFilialCentral = filialAnt
                            ElseIf opIdFilial(1).Value = True Then
                                .NroFilialCentral = Val(cbFilialC.Text)
                            Else
                                oModObj.CR_CodEmpresa = sCodEmp
                                sNroFilialC = oModObj.CR_fPesqPrFil(filialAnt, 14)
                                If Not VBLibrary.VB6Methods.IsNumeric6(sNroFilialC) Then
                                    .NroFilialCentral = filialAnt
                                Else
                                    .NroFilialCentral = Val(sNroFilialC)
                                End If
                            End If
                            ' Any non-zero Retorno from Salva ends the flush with -1.
                            .Salva()
                            If .Retorno Then
                                fGravaCprCol = -1
                                Exit Function
                            End If
                        End With

                    End If

                End If
            End If

            dsetgsg.MoveNext()
            ' Lets pending window events run between subgroups.
            VBLibrary.VB6Methods.DoEvents6()
        Loop

        ' iSubGrupo is reused here as a per-dependent counter starting at 0.
        iSubGrupo = 0

        ' Dependent records are written only when vtCprGlo(4, 4) is non-zero, from the DEPENDENTE
        ' rows of codPesAnt flagged with depBenefPenJudic = 1.
        If vtCprGlo(4, 4) <> 0 Then
            iNroDep = 0

            sSQL = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
            sSQL = sSQL & " AND depBenefPenJudic = 1"

            dsetdep = HSIS.BDConexao.Execute(sSQL)

            ' Prefixing "0" turns a null count into "0" and a count such as 3 into "03", and both
            ' convert to the number. Only whether this count equals 1 matters below.
            iNroDep = 0 & dsetdep.Fields("c").Value

            sSQL = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
            sSQL = sSQL & " AND depBenefPenJudic = 1"

            sSQL = sSQL & " ORDER BY depNroDepend ASC"

            dsetdep = HSIS.BDConexao.Execute(sSQL)

            ' The loop runs once more than there are dependents. The first pass (iSubGrupo 0)
            ' writes a summary record with no name or CPF, code 1000 and values from vtCprGlo(4,
            ' 19) and (4, 20). It does not advance the recordset, so the first dependent is
            ' handled on the second pass.
            Do While Not dsetdep.EOF

                With oCRndPago
                    .CodEmpresa = sCodEmp
                    .NroFilial = filialAnt
                    .CodRetencao = codRetAnt
                    .CPF = cpfAnt
                    ' Group 999 keeps these dependent records apart from the subgroup records
                    ' written above.
                    .CodGrupo = 999
                    .CodSubGrupo = iSubGrupo
                    ' The lookup key uses the plain counter as subgroup code, and a record is only
                    ' written when MontaSet reports Retorno 1. Any other result skips the write,
                    ' but the loop still advances.
                    .MontaSet()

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
                            ' With a single flagged dependent, the summary columns 19 and 20 are
                            ' reused and the code is 1000 plus the counter, for example 1001.
                            If iNroDep = 1 Then
                                .VALOR = vtCprGlo(4, 19)
                                .DedDep = vtCprGlo(4, 20)
                                .CodSubGrupo = 1000 + iSubGrupo

                            Else
                                ' With several dependents, depIdDep1 picks a column pair: the
                                ' value comes from column 19 + 2 × id and the deduction from the
                                ' next column. Example: id 3 reads columns 25 and 26. A null id or
                                ' any id outside 1 to 10 writes zeros.
                                If IsDBNull(dsetdep.Fields("depIdDep1").Value) Then
                                    iIdDep = 0
                                Else
                                    iIdDep = dsetdep.Fields("depIdDep1").Value
                                End If
                                Select Case iIdDep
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
                            .NomeSubGrupo = dsetdep.Fields("depNomeDepend").Value
                            ' Prefixing "" turns a null dependent CPF into an empty string.
                            .CPFDepend = "" & dsetdep.Fields("depCPFNumeroDigito").Value
                        Else
                            .NomeSubGrupo = ""
                            .CPFDepend = ""
                            .VALOR = vtCprGlo(4, 19)
                            .DedDep = vtCprGlo(4, 20)
                            .CodSubGrupo = 1000 + iSubGrupo
                        End If

                        .NroSeqSGrupo = iSubGrupo
                        ' Uses the same NroFilialCentral choice as the subgroup records.
                        If opIdFilial(0).Value = True Then
                            .NroFilialCentral = filialAnt
                        ElseIf opIdFilial(1).Value = True Then
                            .NroFilialCentral = Val(cbFilialC.Text)
                        Else
                            oModObj.CR_CodEmpresa = sCodEmp
                            sNroFilialC = oModObj.CR_fPesqPrFil(filialAnt, 14)
                            If Not VBLibrary.VB6Methods.IsNumeric6(sNroFilialC) Then
                                .NroFilialCentral = filialAnt
                            Else
                                .NroFilialCentral = Val(sNroFilialC)
                            End If
                        End If

                        .Salva()
                        If .Retorno <> 0 Then
                            fGravaCprCol = -1
                            Exit Function
                        End If

                    End If
                End With


                ' Skipping MoveNext on the first pass keeps the first dependent for the second
                ' pass.
                If iSubGrupo > 0 Then
                    dsetdep.MoveNext()
                End If
                VBLibrary.VB6Methods.DoEvents6()

                iSubGrupo += 1
            Loop

        End If

        ' The provider beneficiary part runs only when chkIdPlanoPrivAssistSaude is checked.
        If chkIdPlanoPrivAssistSaude.Value = 0 Then
            GoTo FimOK
        End If

        ' Sums finValorMonetario and finVlrCoparticipacao per provider CNPJ, supplier, titular
        ' CPF, beneficiary CPF, birth date, person and dependent number. It takes rows whose
        ' titular CPF is cpfAnt and whose finDataPagto lies from dtInicio to DtFinal. It also
        ' requires the header type's retention code to be '0561' and the contract to start on or
        ' before DtFinal. Ordering by CNPJ first keeps each provider's rows together for the
        ' grouping loop.
        sSQL = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        sSQL = sSQL & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR, sum(finVlrCoparticipacao) AS VLRCO"

        sSQL = sSQL & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
        ' When HSIS.CustomID is "CST0004", RUBRICA is joined and only rubrics with rubTipo 'D' are
        ' summed.
        If HSIS.CustomID = "CST0004" Then
            sSQL = sSQL & " RUBRICA,"
        End If
        sSQL = sSQL & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, EMPRESA_DESCRITOR"

        sSQL = sSQL & " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        sSQL = sSQL & " AND fihTipoPessoa = tppCodTipoPessoa"
        sSQL = sSQL & " AND tppCodRetencao ='0561'"
        sSQL = sSQL & " AND fihCodPessoa = pfuCodPessoa"
        sSQL = sSQL & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        sSQL = sSQL & " AND fihCodPessoa = finCodPessoa"
        sSQL = sSQL & " AND fihDataCompet = finDataCompet"
        sSQL = sSQL & " AND fihTipoFolha = finTipoFolha"
        sSQL = sSQL & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
        sSQL = sSQL & " AND fihDtInicVigencia = finDtInicVigencia"
        sSQL = sSQL & " AND fihCaracFolha = finCaracFolha"
        sSQL = sSQL & " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        sSQL = sSQL & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        sSQL = sSQL & " AND fihCodEmpresa = dcrCodEmpresa"
        sSQL = sSQL & " AND finCodFornecedor = prsCodPrestador"
        sSQL = sSQL & " AND prsCodEmpresa = dcrCodEmpPrest"
        sSQL = sSQL & " AND finBenefCPFTitular = '" & Replace(cpfAnt, "'", "''") & "'"

        If HSIS.CustomID = "CST0004" Then
            sSQL = sSQL & " AND finCodigoRubrica = rubCodigoRubrica"
            sSQL = sSQL & " AND rubTipo = 'D'"
        End If

        sSQL = sSQL & " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        sSQL = sSQL & " finBenefDataNascimento, finCodPessoa, finNroDependente"

        sSQL = sSQL & " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        sSQL = sSQL & " finBenefDataNascimento, finCodPessoa, finNroDependente"

        dsetpsa = HSIS.BDConexao.Execute(sSQL)

        ' With no rows there is nothing to write, so it goes straight to reseeding.
        If dsetpsa.EOF Then
            GoTo FimOK
        End If

        ' The first row's provider sets the initial group key (scnpjAnt, scpfTitAnt) and the CNPJ
        ' and name copied into each beneficiary slot.
        sCNPJ = Trim("" & dsetpsa.Fields("prsCGCCompleto").Value) & ""

        ' The supplier name is looked up under sCodEmp unless P_EmpPrest is "000", in which case
        ' P_EmpPrest itself is passed.
        If P_EmpPrest <> "000" Then
            sNomeFor = oModObj.CR_fGetNomeFornecedor(sCodEmp, Trim("" & dsetpsa.Fields("finCodFornecedor").Value) & "")
        Else
            sNomeFor = oModObj.CR_fGetNomeFornecedor(P_EmpPrest, Trim("" & dsetpsa.Fields("finCodFornecedor").Value) & "")
        End If
        scnpjAnt = Trim("" & dsetpsa.Fields("prsCGCCompleto").Value)
        scpfTitAnt = Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value)

        ' vtRegBenef collects one provider group: slot 1 is the titular and slots from 2 are the
        ' other beneficiaries. The double ReDim leaves a fresh array with bounds 0 to 1.
        ReDim vtRegBenef(0)
        ReDim vtRegBenef(1)

        ' An iCpoBenPLS below 2 means no beneficiary slot is open yet in this group. iNroBenPLS is
        ' cleared here and afterwards only when the titular CPF changes.
        iCpoBenPLS = 0
        iNroBenPLS = 0

        ' Each row either joins the current group (same titular CPF and CNPJ) or closes it. A
        ' closing row is not consumed, so it is processed again as the first row of the new group.
        Do While Not dsetpsa.EOF
            '15/06/2016
            If Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value) = scpfTitAnt And scnpjAnt = Trim("" & dsetpsa.Fields("prsCGCCompleto").Value) Then
                ' A row whose beneficiary CPF equals the titular CPF adds to slot 1 and refreshes
                ' its details.
                If Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value) = Trim("" & dsetpsa.Fields("finBenefCPF").Value) Then
                    vtRegBenef(1).CPF = Trim("" & dsetpsa.Fields("finBenefCPF").Value) & ""
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsetpsa.Fields("finCodPessoa").Value)
                    ' Adds value plus coparticipation, each null read as 0 through the "0" prefix
                    ' and formatted by CR_fFormataValor. Repeated rows for the same titular
                    ' therefore sum.
                    vtRegBenef(1).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa.Fields("VLR").Value) + CDbl(0 & dsetpsa.Fields("VLRCO").Value))
                    vtRegBenef(1).DataNasc = "" & dsetpsa.Fields("finBenefDataNascimento").Value
                    vtRegBenef(1).RelDepend = ""
                    vtRegBenef(1).PrestadorCNPJ = sCNPJ
                    vtRegBenef(1).PrestadorNome = sNomeFor
                    vtRegBenef(1).Proc = 0
                Else
                    ' With a birth date, the beneficiary's age at DtFinal is computed into
                    ' iNroDep. DateDiff counts year changes, and one is subtracted when that
                    ' year's anniversary falls after DtFinal. Example: a DtFinal one day before
                    ' the 13th birthday gives 13 from DateDiff and then 12. A negative age becomes
                    ' 0.
                    If Not IsDBNull(dsetpsa.Fields("finBenefDataNascimento").Value) Then
                        iNroDep = VBLibrary.VB6VariantMethods.DateDiff6("yyyy", dsetpsa.Fields("finBenefDataNascimento").Value, DtFinal)
                        If VBLibrary.VB6Methods.Format6(VBLibrary.VB6VariantMethods.DateAdd6("yyyy", iNroDep, dsetpsa.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd") > VBLibrary.VB6Methods.Format6(DtFinal, "yyyy/mm/dd") Then
                            iNroDep -= 1
                        End If
                        If iNroDep < 0 Then
                            iNroDep = 0
                        End If

                        ' Under 18, the row always gets its own beneficiary slot, even without a
                        ' CPF.
                        If iNroDep < 18 Then
                            ' The first beneficiary of the group opens slot 2. Later ones reuse
                            ' the slot whose CPF, birth date and dependent name all match, or
                            ' append a new slot at the end.
                            If iCpoBenPLS < 2 Then
                                iCpoBenPLS = 2
                                ReDim Preserve vtRegBenef(iCpoBenPLS)
                            Else

                                bFaixaEtaria = False

                                For iLinha = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                    sCPFBenef = Trim("" & dsetpsa.Fields("finBenefCPF").Value) & ""
                                    sDtNascBen = "" & dsetpsa.Fields("finBenefDataNascimento").Value
                                    sNomeDepend = oModObj.CR_fGetNomeDependente(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)

                                    If sCPFBenef = vtRegBenef(iLinha).CPF And sDtNascBen = vtRegBenef(iLinha).DataNasc And sNomeDepend = vtRegBenef(iLinha).Nome Then
                                        iCpoBenPLS = iLinha
                                        bFaixaEtaria = True
                                        Exit For
                                    End If
                                Next
                                If bFaixaEtaria = False Then
                                    iCpoBenPLS = VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                    ReDim Preserve vtRegBenef(iCpoBenPLS)
                                End If

                            End If
                            ' The value accumulates into the chosen slot, while the other fields
                            ' are overwritten with this row's data. Slot 1 also takes the
                            ' titular's CPF and name, so it is filled even when no titular row
                            ' appears.
                            vtRegBenef(iCpoBenPLS).CPF = Trim("" & dsetpsa.Fields("finBenefCPF").Value) & ""
                            vtRegBenef(iCpoBenPLS).Nome = oModObj.CR_fGetNomeDependente(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)
                            vtRegBenef(iCpoBenPLS).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa.Fields("VLR").Value) + CDbl(0 & dsetpsa.Fields("VLRCO").Value))
                            vtRegBenef(iCpoBenPLS).DataNasc = "" & dsetpsa.Fields("finBenefDataNascimento").Value
                            vtRegBenef(iCpoBenPLS).RelDepend = oModObj.CR_f77RelDependDIRF(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)
                            vtRegBenef(iCpoBenPLS).PrestadorCNPJ = sCNPJ
                            vtRegBenef(iCpoBenPLS).PrestadorNome = sNomeFor
                            vtRegBenef(iCpoBenPLS).Proc = 0
                            vtRegBenef(1).CPF = Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value) & ""
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsetpsa.Fields("finCodPessoa").Value)
                        Else
                            ' At 18 or older, a beneficiary with a non-empty CPF gets a slot just
                            ' as a minor does. One without a CPF has its value added to the
                            ' titular's slot 1 instead.
                            If Not IsDBNull(Trim("" & dsetpsa.Fields("finBenefCPF").Value)) AndAlso Trim(Trim("" & dsetpsa.Fields("finBenefCPF").Value)) <> "" Then
                                If iCpoBenPLS < 2 Then
                                    iCpoBenPLS = 2
                                    ReDim Preserve vtRegBenef(iCpoBenPLS)
                                Else

                                    bFaixaEtaria = False

                                    For iLinha = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                        sCPFBenef = Trim("" & dsetpsa.Fields("finBenefCPF").Value) & ""
                                        sDtNascBen = "" & dsetpsa.Fields("finBenefDataNascimento").Value
                                        sNomeDepend = oModObj.CR_fGetNomeDependente(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)

                                        If sCPFBenef = vtRegBenef(iLinha).CPF And sDtNascBen = vtRegBenef(iLinha).DataNasc And sNomeDepend = vtRegBenef(iLinha).Nome Then
                                            iCpoBenPLS = iLinha
                                            bFaixaEtaria = True
                                            Exit For
                                        End If
                                    Next
                                    If bFaixaEtaria = False Then
                                        iCpoBenPLS = VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                        ReDim Preserve vtRegBenef(iCpoBenPLS)
                                    End If

                                End If
                                vtRegBenef(iCpoBenPLS).CPF = Trim("" & dsetpsa.Fields("finBenefCPF").Value) & ""
                                vtRegBenef(iCpoBenPLS).Nome = oModObj.CR_fGetNomeDependente(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)
                                vtRegBenef(iCpoBenPLS).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa.Fields("VLR").Value) + CDbl(0 & dsetpsa.Fields("VLRCO").Value))
                                vtRegBenef(iCpoBenPLS).DataNasc = "" & dsetpsa.Fields("finBenefDataNascimento").Value
                                vtRegBenef(iCpoBenPLS).RelDepend = oModObj.CR_f77RelDependDIRF(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)
                                vtRegBenef(iCpoBenPLS).PrestadorCNPJ = sCNPJ
                                vtRegBenef(iCpoBenPLS).PrestadorNome = sNomeFor
                                vtRegBenef(iCpoBenPLS).Proc = 0
                                vtRegBenef(1).CPF = Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value) & ""
                                vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsetpsa.Fields("finCodPessoa").Value)
                            Else
                                vtRegBenef(1).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa.Fields("VLR").Value) + CDbl(0 & dsetpsa.Fields("VLRCO").Value))
                                vtRegBenef(1).CPF = Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value) & ""
                                vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsetpsa.Fields("finCodPessoa").Value)

                            End If

                        End If
                    Else
                        ' Without a birth date, the same CPF rule decides between a slot of its
                        ' own and slot 1.
                        If Not IsDBNull(Trim("" & dsetpsa.Fields("finBenefCPF").Value)) AndAlso Trim(Trim("" & dsetpsa.Fields("finBenefCPF").Value)) <> "" Then
                            If iCpoBenPLS < 2 Then
                                iCpoBenPLS = 2
                                ReDim Preserve vtRegBenef(iCpoBenPLS)
                            Else

                                bFaixaEtaria = False

                                For iLinha = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                    sCPFBenef = Trim("" & dsetpsa.Fields("finBenefCPF").Value) & ""
                                    sDtNascBen = "" & dsetpsa.Fields("finBenefDataNascimento").Value
                                    sNomeDepend = oModObj.CR_fGetNomeDependente(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)

                                    If sCPFBenef = vtRegBenef(iLinha).CPF And sDtNascBen = vtRegBenef(iLinha).DataNasc And sNomeDepend = vtRegBenef(iLinha).Nome Then
                                        iCpoBenPLS = iLinha
                                        bFaixaEtaria = True
                                        Exit For
                                    End If
                                Next
                                If bFaixaEtaria = False Then
                                    iCpoBenPLS = VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                    ReDim Preserve vtRegBenef(iCpoBenPLS)
                                End If

                            End If
                            vtRegBenef(iCpoBenPLS).CPF = Trim("" & dsetpsa.Fields("finBenefCPF").Value) & ""
                            vtRegBenef(iCpoBenPLS).Nome = oModObj.CR_fGetNomeDependente(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)
                            vtRegBenef(iCpoBenPLS).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa.Fields("VLR").Value) + CDbl(0 & dsetpsa.Fields("VLRCO").Value))
                            vtRegBenef(iCpoBenPLS).DataNasc = "" & dsetpsa.Fields("finBenefDataNascimento").Value
                            vtRegBenef(iCpoBenPLS).RelDepend = oModObj.CR_f77RelDependDIRF(dsetpsa.Fields("finCodPessoa").Value, dsetpsa.Fields("finNroDependente").Value)
                            vtRegBenef(iCpoBenPLS).PrestadorCNPJ = sCNPJ
                            vtRegBenef(iCpoBenPLS).PrestadorNome = sNomeFor
                            vtRegBenef(iCpoBenPLS).Proc = 0
                            vtRegBenef(1).CPF = Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value) & ""
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsetpsa.Fields("finCodPessoa").Value)
                        Else
                            vtRegBenef(1).Valor += CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsetpsa.Fields("VLR").Value) + CDbl(0 & dsetpsa.Fields("VLRCO").Value))
                            vtRegBenef(1).CPF = Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value) & ""
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsetpsa.Fields("finCodPessoa").Value)

                        End If
                    End If
                End If
            Else
                'TITULAR NA CPFnfe
                If GeraRegBenefAssMed(iSubGrupo, sNroFilialC) = -1 Then
                    ' A -1 from GeraRegBenefAssMed, which writes the closed group, ends the flush
                    ' with -1.
                    fGravaCprCol = -1
                    Exit Function
                End If

                ' iNroBenPLS restarts only for a new titular; a new provider for the same titular
                ' keeps counting.
                If Not Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value) = scpfTitAnt Then iNroBenPLS = 0

                scpfTitAnt = Trim("" & dsetpsa.Fields("finBenefCPFTitular").Value)

                ' The provider CNPJ and supplier name are refreshed only when the CNPJ changes.
                If Trim("" & dsetpsa.Fields("prsCGCCompleto").Value) <> scnpjAnt Then
                    sCNPJ = Trim("" & dsetpsa.Fields("prsCGCCompleto").Value) & ""
                    If P_EmpPrest <> "000" Then
                        sNomeFor = oModObj.CR_fGetNomeFornecedor(sCodEmp, Trim("" & dsetpsa.Fields("finCodFornecedor").Value) & "")
                    Else
                        sNomeFor = oModObj.CR_fGetNomeFornecedor(P_EmpPrest, Trim("" & dsetpsa.Fields("finCodFornecedor").Value) & "")
                    End If
                    scnpjAnt = Trim("" & dsetpsa.Fields("prsCGCCompleto").Value)

                End If
                ' Empties and reopens the group; Continue Do skips MoveNext, so this same row
                ' starts the new group.
                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)

                iCpoBenPLS = 0
                Continue Do
            End If

            dsetpsa.MoveNext()
        Loop

        '18/02/2011
        If GeraRegBenefAssMed(iSubGrupo, sNroFilialC) = -1 Then
            ' The last group is never closed inside the loop, so it is written here.
            fGravaCprCol = -1
            Exit Function
        End If

' Reseeding point, reached after a completed flush or directly when the flush writes nothing.
FimOK:

        ' pPtGrv 1 is a final flush: dsethea is not read and the totals are left as they are.
        If pPtGrv = 1 Then
            fGravaCprCol = 0
            Exit Function
        End If

        ' The current row becomes the new person: its keys are stored as the *Ant values and
        ' cpfAtu is set equal to cpfAnt.
        filialAnt = dsethea.Fields("fihNroFilial").Value
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
            cpfAnt = ""
        Else
            cpfAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
        End If
        cpfAtu = cpfAnt

        ' Resets the totals and dependent amounts, then copies in this row the same way the
        ' accumulate branch does.
        For iLinha = 4 To 7
            For iColuna = 1 To 40
                vtCprGlo(iLinha, iColuna) = 0
            Next
        Next

        vlDepend = 0
        vlDependPL = 0

        For iLinha = 4 To 7
            For iColuna = 1 To 40
                vtCprGlo(iLinha, iColuna) += vtCprRd(iLinha, iColuna)
            Next
        Next


        ' From here on the accumulate steps repeat unchanged for the new person's first row, so
        ' any change to them has to be made in both places.
        vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) += DedTotINSS
        vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) += DedParcINSS

        ' Applies the same month-capped reduction; the mesAnt*DD trackers were cleared at the
        ' flush only if the CPF changed.
        If chkSubDD.Value = 1 And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
            If (Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12) Then

                If vtCprRd(4, 1) > 0 And RendSal > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSalDD Then
                        If chkLimDed.Value = 0 Then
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
                        mesAntSalDD = Month(dsethea.Fields("fihDataPagto").Value)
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
                If vtCprRd(4, 1) > 0 And RendFer > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFerDD Then
                        If chkLimDed.Value = 0 Then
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
                        mesAntFerDD = Month(dsethea.Fields("fihDataPagto").Value)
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
                If vtCprRd(4, 1) > 0 And RendPL > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPLDD Then
                        If chkLimDed.Value = 0 Then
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
                        mesAntPLDD = Month(dsethea.Fields("fihDataPagto").Value)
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


        ' A month counted for the previous person cannot block this one, because all four plain
        ' trackers were cleared at the flush.
        If vtCprRd(4, 1) > 0 And RendSal > 0 And vlTotDed <> 0 Then
            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                vtCprGlo(4, 5) += vlTotDed
                mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
            End If
        End If
        If vtCprRd(4, 1) > 0 And RendFer > 0 And vlTotDed <> 0 Then
            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                vtCprGlo(4, 5) += vlTotDed
                mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
            End If
        End If
        If vtCprRd(4, 1) > 0 And RendPL > 0 And vlTotDed <> 0 Then
            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                vtCprGlo(4, 5) += vlTotDed
                mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
            End If
        End If

        If vtCprRd(4, 1) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
            If vlTotDed <> 0 Then
                If Month(dsethea.Fields("fihDataPagto").Value) <> mesAnt Then
                    vtCprGlo(4, 5) += vlTotDed
                    mesAnt = Month(dsethea.Fields("fihDataPagto").Value)
                End If
            End If
        End If

        ' Captures the dependent amounts for the new person, which the next flush subtracts and
        ' stores as DedDep.
        If vtCprRd(6, 1) > 0 Then
            If vlTotDed <> 0 Then
                vlDepend = vlTotDed
            End If
        End If
        If vtCprRd(7, 2) > 0 Then
            If vlTotDedPL <> 0 Then
                vlDependPL = vlTotDedPL
            End If
        End If

        ' Applies the Ded13S reduction for the new person's first row, still limited to once per
        ' CPF.
        If chkSubDD.Value = 1 And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
            If (Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12) Then
                If mes13SalDD = 0 Then
                    If (vtCprRd(6, 1) + Ded13S) > 0 Then
                        If (vtCprRd(6, 1) + Ded13S) < 100 Then
                            vRed13 = vtCprRd(6, 1) + Ded13S
                        Else
                            vRed13 = 100
                        End If
                        If chkLimDed.Value = 0 Then
                            vRed13 = 100
                        End If
                        vtCprGlo(6, 1) -= vRed13
                        vtCprGlo(5, 7) += vRed13
                        mes13SalDD = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
            End If
        End If

        ' Clears the per-row values before returning success.
        For iLinha = 4 To 7
            For iColuna = 1 To 40
                vtCprRd(iLinha, iColuna) = 0
            Next
        Next
        vlTotDed = 0
        vlTotDedPL = 0
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0
        Ded13S = 0
        fGravaCprCol = 0
        Exit Function

' Error 9 is the subscript-out-of-range error. Its message points the user at the subgroup setup,
' whose codes become vtCprGlo indexes.
TrataErro:
        If Err.Number = 9 Then
            iErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), False, "Geração Comprovante Colaboradores - Revise os Subgrupos")
        Else
            iErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), False, "Geração Comprovante Colaboradores")
        End If

        ' CR_TrataErros decides what happens next: 4 retries the failing statement, 5 continues
        ' after it, and anything else ends the function with -1.
        Select Case iErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaCprCol = -1
        Resume Fim
        Resume
Fim:

    End Function

End Class
