Partial Friend Class f76Dirf2018RRA
	Inherits VBLibrary.VB6Form
    ''' <summary>
    ''' Rewrites the DIRF records of the current beneficiary (codPesAnt, filialAnt, identifAnt) in
    ''' four parts. These are the codRetAnt salary record, the 3562 PLR record, the 5952 EPP record,
    ''' and up to ten 1889 RRA entries. Any stored pension split per dependent is rewritten with
    ''' each part. Each stored record is read, deleted and saved again with the amounts in vtDirfGlo
    ''' combined with the stored ones. The function returns True also when a pension check stops it
    ''' early. It returns False only when a runtime error reaches L0.
    ''' </summary>
    Function fGravaRegDirf(ByVal pTpPess As Short) As Boolean
        ' Every runtime error from here on, including a failed query, a null value read into a
        ' typed property or a numeric overflow, jumps to L0, which reports it and returns False.
        ' Nothing is undone on the way. Every Exclui and Salva that already ran stays in effect,
        ' so a record deleted just before the error stays deleted.
        On Error GoTo L0

        ' i and j are the loop counters for the 14 rows, the 260 columns of vtDirfAux and the RRA
        ' slots 0 to 9. All of these bounds fit in a Short.
        Dim i As Short, j As Short
        ' dTotalPA14 is the running total behind DedDp14. It is used first for the salary record
        ' and again for the 3562 record, and it is set to zero before each use, so the two totals
        ' never mix.
        Dim dTotalPA14 As Double
        ' nNroDep is the number of pension beneficiaries found for codPesAnt. It is queried again
        ' in each pension section, so the salary, PLR and RRA parts each choose between the
        ' single-dependent path and the helper path on a fresh count. A count above 32767 does not
        ' fit in a Short, and that conversion error goes to L0.
        Dim nNroDep As Short
        ' nPensaoSalario collects the annual totals written for each dependent in a pension
        ' section, so they can be compared with the record's own total. Despite the name, it is
        ' also used for the PLR and RRA checks. It is set to zero before each dependent loop.
        Dim nPensaoSalario As Double
        ' poDrfDig carries the salary record, then the 3562 record, then the 5952 record. Any
        ' field a section does not assign keeps whatever the earlier steps left on the object.
        ' This is why the 3562 section clears the exempt-income fields one by one before saving.
        Dim poDrfDig As oDirf2011
        ' rs is reused for the count query and then for the dependent list in each pension
        ' section. It is closed before each reassignment and before each early return.
        Dim rs As ADODB.Recordset
        ' vReserv receives the results of BuscaChave and fGravaOccorDepPAlim. No step below
        ' branches on it.
        Dim vReserv As Short

        ' All reads, deletes and writes of the non-RRA records go through poDrfDig from here until
        ' it is set to Nothing after the EPP section.
        poDrfDig = oDrf
        '-----------------------------Informe de Rend.Pagos (pessoa fisica)
        With poDrfDig
            ' The lookup sets only company, branch, retention code and identification. TipoPessoa,
            ' CodPessoa and the name fields are filled in later, for the write.
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = codRetAnt
            .Identificacao = identifAnt
            ' Every MontaSet call in this function follows TotalSet = False. The lookup is then
            ' judged only by Retorno, where 0 means found.
            .TotalSet = False
            .MontaSet()
            ' Retorno 0 is treated as found. Only then are the stored values taken and the record
            ' deleted before it is written again.
            If .Retorno = 0 Then
                ' This call runs while the found record is still open, before FechaSetDirf and
                ' Exclui, because the sums below add vtDirfAux to vtDirfGlo as the stored part.
                ' When nothing is found the call is skipped, and vtDirfAux keeps whatever it held
                ' on entry to this function.
                sMoveOrigVetorAux()
                ' In each of the salary, 3562 and 5952 reads, FechaSetDirf runs before Exclui, so
                ' what MontaSet opened is closed before the delete.
                .FechaSetDirf()
                ' The delete comes now and the new write comes only after every field is set. If
                ' an error arrives in between, the beneficiary is left with no codRetAnt record,
                ' because L0 does not restore it.
                .Exclui(1)
            End If
            ' The key is set again after the delete. This way the write uses the same key as the
            ' lookup, whatever FechaSetDirf or Exclui left on the object.
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = codRetAnt
            ' pTpPess is written exactly as the caller passed it, and this function does not check
            ' it against any range.
            .TipoPessoa = pTpPess
            .Identificacao = identifAnt
            .CodPessoa = codPesAnt
            .NomeBenef = nomeAnt
            ' NroMatrExterno is also the field that the error message in L0 shows, read through
            ' oDrf.
            .NroMatrExterno = matrExtAnt
            ' Value 0 is the unchecked state of the check box.
            If chkExigSusp.Value = 0 Then
                ' Rows 1 to 13 are the periods and row 14 is their total. Each field is the new
                ' amount in vtDirfGlo plus whatever vtDirfAux holds for the same column.
                .Rend01 = vtDirfGlo(1, 1) + vtDirfAux(1, 1)
                ' For Rend, row 14 is not recomputed from rows 1 to 13. It is taken straight from
                ' row 14 of both arrays, so the annual total matches the months only when the
                ' arrays already keep that rule. Example: Glo rows 1 to 13 at 1,000.00, Glo row 14
                ' at 13,000.00 and all Aux zero give Rend14 = 13,000.00.
                .Rend02 = vtDirfGlo(2, 1) + vtDirfAux(2, 1)
                .Rend03 = vtDirfGlo(3, 1) + vtDirfAux(3, 1)
                .Rend04 = vtDirfGlo(4, 1) + vtDirfAux(4, 1)
                .Rend05 = vtDirfGlo(5, 1) + vtDirfAux(5, 1)
                .Rend06 = vtDirfGlo(6, 1) + vtDirfAux(6, 1)
                .Rend07 = vtDirfGlo(7, 1) + vtDirfAux(7, 1)
                .Rend08 = vtDirfGlo(8, 1) + vtDirfAux(8, 1)
                .Rend09 = vtDirfGlo(9, 1) + vtDirfAux(9, 1)
                .Rend10 = vtDirfGlo(10, 1) + vtDirfAux(10, 1)
                .Rend11 = vtDirfGlo(11, 1) + vtDirfAux(11, 1)
                .Rend12 = vtDirfGlo(12, 1) + vtDirfAux(12, 1)
                .Rend13 = vtDirfGlo(13, 1) + vtDirfAux(13, 1)
                .Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
            Else
                ' When chkExigSusp is checked (Value not 0), income is taken from vtDirfGlo column
                ' 11 instead of column 1. The vtDirfAux part still comes from column 1. The same
                ' switch applies to DedDp (column 14 instead of 4) and DedPensaoAl (column 16
                ' instead of 6).
                .Rend01 = vtDirfGlo(1, 11) + vtDirfAux(1, 1)
                ' In the checked case the stored monthly income still comes from Aux column 1, so
                ' the stored amount and the new amount from Glo column 11 are added, and Glo
                ' column 1 is not read at all. Example: Glo(3, 11) = 800.00 and Aux(3, 1) = 200.00
                ' give Rend03 = 1,000.00.
                .Rend02 = vtDirfGlo(2, 11) + vtDirfAux(2, 1)
                .Rend03 = vtDirfGlo(3, 11) + vtDirfAux(3, 1)
                .Rend04 = vtDirfGlo(4, 11) + vtDirfAux(4, 1)
                .Rend05 = vtDirfGlo(5, 11) + vtDirfAux(5, 1)
                .Rend06 = vtDirfGlo(6, 11) + vtDirfAux(6, 1)
                .Rend07 = vtDirfGlo(7, 11) + vtDirfAux(7, 1)
                .Rend08 = vtDirfGlo(8, 11) + vtDirfAux(8, 1)
                .Rend09 = vtDirfGlo(9, 11) + vtDirfAux(9, 1)
                .Rend10 = vtDirfGlo(10, 11) + vtDirfAux(10, 1)
                .Rend11 = vtDirfGlo(11, 11) + vtDirfAux(11, 1)
                .Rend12 = vtDirfGlo(12, 11) + vtDirfAux(12, 1)
                .Rend13 = vtDirfGlo(13, 11) + vtDirfAux(13, 1)
                .Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
            End If
            ' Deductions in column 2 and tax in column 3 are added the same way whatever
            ' chkExigSusp says. Only income, dependent deductions and alimony switch columns with
            ' the check box.
            .Ded01 = vtDirfGlo(1, 2) + vtDirfAux(1, 2)
            .Ded02 = vtDirfGlo(2, 2) + vtDirfAux(2, 2)
            .Ded03 = vtDirfGlo(3, 2) + vtDirfAux(3, 2)
            .Ded04 = vtDirfGlo(4, 2) + vtDirfAux(4, 2)
            .Ded05 = vtDirfGlo(5, 2) + vtDirfAux(5, 2)
            .Ded06 = vtDirfGlo(6, 2) + vtDirfAux(6, 2)
            .Ded07 = vtDirfGlo(7, 2) + vtDirfAux(7, 2)
            .Ded08 = vtDirfGlo(8, 2) + vtDirfAux(8, 2)
            .Ded09 = vtDirfGlo(9, 2) + vtDirfAux(9, 2)
            .Ded10 = vtDirfGlo(10, 2) + vtDirfAux(10, 2)
            .Ded11 = vtDirfGlo(11, 2) + vtDirfAux(11, 2)
            .Ded12 = vtDirfGlo(12, 2) + vtDirfAux(12, 2)
            .Ded13 = vtDirfGlo(13, 2) + vtDirfAux(13, 2)
            .Ded14 = vtDirfGlo(14, 2) + vtDirfAux(14, 2)
            ' As with Rend, IR14 is copied from row 14 of both arrays and not rebuilt from the
            ' monthly values.
            .IR01 = vtDirfGlo(1, 3) + vtDirfAux(1, 3)
            .IR02 = vtDirfGlo(2, 3) + vtDirfAux(2, 3)
            .IR03 = vtDirfGlo(3, 3) + vtDirfAux(3, 3)
            .IR04 = vtDirfGlo(4, 3) + vtDirfAux(4, 3)
            .IR05 = vtDirfGlo(5, 3) + vtDirfAux(5, 3)
            .IR06 = vtDirfGlo(6, 3) + vtDirfAux(6, 3)
            .IR07 = vtDirfGlo(7, 3) + vtDirfAux(7, 3)
            .IR08 = vtDirfGlo(8, 3) + vtDirfAux(8, 3)
            .IR09 = vtDirfGlo(9, 3) + vtDirfAux(9, 3)
            .IR10 = vtDirfGlo(10, 3) + vtDirfAux(10, 3)
            .IR11 = vtDirfGlo(11, 3) + vtDirfAux(11, 3)
            .IR12 = vtDirfGlo(12, 3) + vtDirfAux(12, 3)
            .IR13 = vtDirfGlo(13, 3) + vtDirfAux(13, 3)
            .IR14 = vtDirfGlo(14, 3) + vtDirfAux(14, 3)
            If chkExigSusp.Value = 0 Then
                ' The dependent deduction is not summed. IIf picks vtDirfGlo when it is nonzero
                ' and otherwise falls back to vtDirfAux, so one source wins per month. Example:
                ' Glo 189.59 and Aux 189.59 give 189.59, not 379.18. IIf evaluates both branches,
                ' which is harmless here because both are plain array reads.
                .DedDp01 = IIf(vtDirfGlo(1, 4), vtDirfGlo(1, 4), vtDirfAux(1, 4))
                ' IIf here takes a Double as its condition, so any nonzero value counts as true,
                ' including a negative one. Example: Glo -50.00 and Aux 189.59 give DedDp02 =
                ' -50.00. Only an exact zero in Glo lets the Aux value through.
                .DedDp02 = IIf(vtDirfGlo(2, 4), vtDirfGlo(2, 4), vtDirfAux(2, 4))
                .DedDp03 = IIf(vtDirfGlo(3, 4), vtDirfGlo(3, 4), vtDirfAux(3, 4))
                .DedDp04 = IIf(vtDirfGlo(4, 4), vtDirfGlo(4, 4), vtDirfAux(4, 4))
                .DedDp05 = IIf(vtDirfGlo(5, 4), vtDirfGlo(5, 4), vtDirfAux(5, 4))
                .DedDp06 = IIf(vtDirfGlo(6, 4), vtDirfGlo(6, 4), vtDirfAux(6, 4))
                .DedDp07 = IIf(vtDirfGlo(7, 4), vtDirfGlo(7, 4), vtDirfAux(7, 4))
                .DedDp08 = IIf(vtDirfGlo(8, 4), vtDirfGlo(8, 4), vtDirfAux(8, 4))
                .DedDp09 = IIf(vtDirfGlo(9, 4), vtDirfGlo(9, 4), vtDirfAux(9, 4))
                .DedDp10 = IIf(vtDirfGlo(10, 4), vtDirfGlo(10, 4), vtDirfAux(10, 4))
                .DedDp11 = IIf(vtDirfGlo(11, 4), vtDirfGlo(11, 4), vtDirfAux(11, 4))
                .DedDp12 = IIf(vtDirfGlo(12, 4), vtDirfGlo(12, 4), vtDirfAux(12, 4))
                .DedDp13 = IIf(vtDirfGlo(13, 4), vtDirfGlo(13, 4), vtDirfAux(13, 4))
                ' Row 14 of DedDp is rebuilt as the sum of the 13 chosen monthly values instead of
                ' Glo(14, 4) + Aux(14, 4). This keeps it consistent with the pick-one rule above.
                ' Example: months 1 to 13 at 189.59 each give 2,464.67.
                dTotalPA14 = 0
                For i = 1 To 13
                    dTotalPA14 = dTotalPA14 + IIf(vtDirfGlo(i, 4), vtDirfGlo(i, 4), vtDirfAux(i, 4))
                Next i
                ' Because the total is rebuilt here, DedDp14 matches DedDp01 through DedDp13 added
                ' together, even when vtDirfGlo(14, 4) says otherwise.
                .DedDp14 = dTotalPA14
            Else
                ' In the checked case the pick-one rule tests Glo column 14 but falls back to Aux
                ' column 4. Example: Glo(2, 14) = 0 and Aux(2, 4) = 189.59 give DedDp02 = 189.59,
                ' while Glo(2, 14) = 379.18 gives 379.18 whatever Aux holds.
                .DedDp01 = IIf(vtDirfGlo(1, 14), vtDirfGlo(1, 14), vtDirfAux(1, 4))
                .DedDp02 = IIf(vtDirfGlo(2, 14), vtDirfGlo(2, 14), vtDirfAux(2, 4))
                .DedDp03 = IIf(vtDirfGlo(3, 14), vtDirfGlo(3, 14), vtDirfAux(3, 4))
                .DedDp04 = IIf(vtDirfGlo(4, 14), vtDirfGlo(4, 14), vtDirfAux(4, 4))
                .DedDp05 = IIf(vtDirfGlo(5, 14), vtDirfGlo(5, 14), vtDirfAux(5, 4))
                .DedDp06 = IIf(vtDirfGlo(6, 14), vtDirfGlo(6, 14), vtDirfAux(6, 4))
                .DedDp07 = IIf(vtDirfGlo(7, 14), vtDirfGlo(7, 14), vtDirfAux(7, 4))
                .DedDp08 = IIf(vtDirfGlo(8, 14), vtDirfGlo(8, 14), vtDirfAux(8, 4))
                .DedDp09 = IIf(vtDirfGlo(9, 14), vtDirfGlo(9, 14), vtDirfAux(9, 4))
                .DedDp10 = IIf(vtDirfGlo(10, 14), vtDirfGlo(10, 14), vtDirfAux(10, 4))
                .DedDp11 = IIf(vtDirfGlo(11, 14), vtDirfGlo(11, 14), vtDirfAux(11, 4))
                .DedDp12 = IIf(vtDirfGlo(12, 14), vtDirfGlo(12, 14), vtDirfAux(12, 4))
                .DedDp13 = IIf(vtDirfGlo(13, 14), vtDirfGlo(13, 14), vtDirfAux(13, 4))
                dTotalPA14 = 0
                For i = 1 To 13
                    ' This loop repeats the choice made in the thirteen assignments above. If one
                    ' side changes, the other must change with it, or DedDp14 no longer equals the
                    ' sum of the saved months.
                    dTotalPA14 = dTotalPA14 + IIf(vtDirfGlo(i, 14), vtDirfGlo(i, 14), vtDirfAux(i, 4))
                Next i
                .DedDp14 = dTotalPA14
            End If
            ' Official pension deductions (column 5) and private pension deductions (column 7) are
            ' always stored plus new, in every row, with no check-box switch.
            .DedPrevOfic01 = vtDirfGlo(1, 5) + vtDirfAux(1, 5)
            .DedPrevOfic02 = vtDirfGlo(2, 5) + vtDirfAux(2, 5)
            .DedPrevOfic03 = vtDirfGlo(3, 5) + vtDirfAux(3, 5)
            .DedPrevOfic04 = vtDirfGlo(4, 5) + vtDirfAux(4, 5)
            .DedPrevOfic05 = vtDirfGlo(5, 5) + vtDirfAux(5, 5)
            .DedPrevOfic06 = vtDirfGlo(6, 5) + vtDirfAux(6, 5)
            .DedPrevOfic07 = vtDirfGlo(7, 5) + vtDirfAux(7, 5)
            .DedPrevOfic08 = vtDirfGlo(8, 5) + vtDirfAux(8, 5)
            .DedPrevOfic09 = vtDirfGlo(9, 5) + vtDirfAux(9, 5)
            .DedPrevOfic10 = vtDirfGlo(10, 5) + vtDirfAux(10, 5)
            .DedPrevOfic11 = vtDirfGlo(11, 5) + vtDirfAux(11, 5)
            .DedPrevOfic12 = vtDirfGlo(12, 5) + vtDirfAux(12, 5)
            .DedPrevOfic13 = vtDirfGlo(13, 5) + vtDirfAux(13, 5)
            .DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)
            If chkExigSusp.Value = 0 Then
                ' DedPensaoAl14 set here decides, right after the save, whether the salary pension
                ' section runs. It is also the target the per-dependent sums are checked against.
                ' Example: Glo(14, 6) = 1,200.00 and Aux(14, 6) = 300.00 give 1,500.00.
                .DedPensaoAl01 = vtDirfGlo(1, 6) + vtDirfAux(1, 6)
                .DedPensaoAl02 = vtDirfGlo(2, 6) + vtDirfAux(2, 6)
                .DedPensaoAl03 = vtDirfGlo(3, 6) + vtDirfAux(3, 6)
                .DedPensaoAl04 = vtDirfGlo(4, 6) + vtDirfAux(4, 6)
                .DedPensaoAl05 = vtDirfGlo(5, 6) + vtDirfAux(5, 6)
                .DedPensaoAl06 = vtDirfGlo(6, 6) + vtDirfAux(6, 6)
                .DedPensaoAl07 = vtDirfGlo(7, 6) + vtDirfAux(7, 6)
                .DedPensaoAl08 = vtDirfGlo(8, 6) + vtDirfAux(8, 6)
                .DedPensaoAl09 = vtDirfGlo(9, 6) + vtDirfAux(9, 6)
                .DedPensaoAl10 = vtDirfGlo(10, 6) + vtDirfAux(10, 6)
                .DedPensaoAl11 = vtDirfGlo(11, 6) + vtDirfAux(11, 6)
                .DedPensaoAl12 = vtDirfGlo(12, 6) + vtDirfAux(12, 6)
                .DedPensaoAl13 = vtDirfGlo(13, 6) + vtDirfAux(13, 6)
                .DedPensaoAl14 = vtDirfGlo(14, 6) + vtDirfAux(14, 6)
            Else
                ' In the checked case the new alimony comes from Glo column 16, while the stored
                ' part still comes from Aux column 6, the same split as for income.
                .DedPensaoAl01 = vtDirfGlo(1, 16) + vtDirfAux(1, 6)
                .DedPensaoAl02 = vtDirfGlo(2, 16) + vtDirfAux(2, 6)
                .DedPensaoAl03 = vtDirfGlo(3, 16) + vtDirfAux(3, 6)
                .DedPensaoAl04 = vtDirfGlo(4, 16) + vtDirfAux(4, 6)
                .DedPensaoAl05 = vtDirfGlo(5, 16) + vtDirfAux(5, 6)
                .DedPensaoAl06 = vtDirfGlo(6, 16) + vtDirfAux(6, 6)
                .DedPensaoAl07 = vtDirfGlo(7, 16) + vtDirfAux(7, 6)
                .DedPensaoAl08 = vtDirfGlo(8, 16) + vtDirfAux(8, 6)
                .DedPensaoAl09 = vtDirfGlo(9, 16) + vtDirfAux(9, 6)
                .DedPensaoAl10 = vtDirfGlo(10, 16) + vtDirfAux(10, 6)
                .DedPensaoAl11 = vtDirfGlo(11, 16) + vtDirfAux(11, 6)
                .DedPensaoAl12 = vtDirfGlo(12, 16) + vtDirfAux(12, 6)
                .DedPensaoAl13 = vtDirfGlo(13, 16) + vtDirfAux(13, 6)
                .DedPensaoAl14 = vtDirfGlo(14, 16) + vtDirfAux(14, 6)
            End If
            .DedPrevPriv01 = vtDirfGlo(1, 7) + vtDirfAux(1, 7)
            .DedPrevPriv02 = vtDirfGlo(2, 7) + vtDirfAux(2, 7)
            .DedPrevPriv03 = vtDirfGlo(3, 7) + vtDirfAux(3, 7)
            .DedPrevPriv04 = vtDirfGlo(4, 7) + vtDirfAux(4, 7)
            .DedPrevPriv05 = vtDirfGlo(5, 7) + vtDirfAux(5, 7)
            .DedPrevPriv06 = vtDirfGlo(6, 7) + vtDirfAux(6, 7)
            .DedPrevPriv07 = vtDirfGlo(7, 7) + vtDirfAux(7, 7)
            .DedPrevPriv08 = vtDirfGlo(8, 7) + vtDirfAux(8, 7)
            .DedPrevPriv09 = vtDirfGlo(9, 7) + vtDirfAux(9, 7)
            .DedPrevPriv10 = vtDirfGlo(10, 7) + vtDirfAux(10, 7)
            .DedPrevPriv11 = vtDirfGlo(11, 7) + vtDirfAux(11, 7)
            .DedPrevPriv12 = vtDirfGlo(12, 7) + vtDirfAux(12, 7)
            .DedPrevPriv13 = vtDirfGlo(13, 7) + vtDirfAux(13, 7)
            .DedPrevPriv14 = vtDirfGlo(14, 7) + vtDirfAux(14, 7)
            ' Columns 21 to 25 and 28 to 30 hold exempt and special incomes, added as stored plus
            ' new for all 14 rows. The 3562 section below writes every one of them as zero on its
            ' own record.
            .DiariasAjudaCusto01 = vtDirfGlo(1, 21) + vtDirfAux(1, 21)
            .DiariasAjudaCusto02 = vtDirfGlo(2, 21) + vtDirfAux(2, 21)
            .DiariasAjudaCusto03 = vtDirfGlo(3, 21) + vtDirfAux(3, 21)
            .DiariasAjudaCusto04 = vtDirfGlo(4, 21) + vtDirfAux(4, 21)
            .DiariasAjudaCusto05 = vtDirfGlo(5, 21) + vtDirfAux(5, 21)
            .DiariasAjudaCusto06 = vtDirfGlo(6, 21) + vtDirfAux(6, 21)
            .DiariasAjudaCusto07 = vtDirfGlo(7, 21) + vtDirfAux(7, 21)
            .DiariasAjudaCusto08 = vtDirfGlo(8, 21) + vtDirfAux(8, 21)
            .DiariasAjudaCusto09 = vtDirfGlo(9, 21) + vtDirfAux(9, 21)
            .DiariasAjudaCusto10 = vtDirfGlo(10, 21) + vtDirfAux(10, 21)
            .DiariasAjudaCusto11 = vtDirfGlo(11, 21) + vtDirfAux(11, 21)
            .DiariasAjudaCusto12 = vtDirfGlo(12, 21) + vtDirfAux(12, 21)
            .DiariasAjudaCusto13 = vtDirfGlo(13, 21) + vtDirfAux(13, 21)
            .DiariasAjudaCusto14 = vtDirfGlo(14, 21) + vtDirfAux(14, 21)
            .IndenRescContrTrab01 = vtDirfGlo(1, 22) + vtDirfAux(1, 22)
            .IndenRescContrTrab02 = vtDirfGlo(2, 22) + vtDirfAux(2, 22)
            .IndenRescContrTrab03 = vtDirfGlo(3, 22) + vtDirfAux(3, 22)
            .IndenRescContrTrab04 = vtDirfGlo(4, 22) + vtDirfAux(4, 22)
            .IndenRescContrTrab05 = vtDirfGlo(5, 22) + vtDirfAux(5, 22)
            .IndenRescContrTrab06 = vtDirfGlo(6, 22) + vtDirfAux(6, 22)
            .IndenRescContrTrab07 = vtDirfGlo(7, 22) + vtDirfAux(7, 22)
            .IndenRescContrTrab08 = vtDirfGlo(8, 22) + vtDirfAux(8, 22)
            .IndenRescContrTrab09 = vtDirfGlo(9, 22) + vtDirfAux(9, 22)
            .IndenRescContrTrab10 = vtDirfGlo(10, 22) + vtDirfAux(10, 22)
            .IndenRescContrTrab11 = vtDirfGlo(11, 22) + vtDirfAux(11, 22)
            .IndenRescContrTrab12 = vtDirfGlo(12, 22) + vtDirfAux(12, 22)
            .IndenRescContrTrab13 = vtDirfGlo(13, 22) + vtDirfAux(13, 22)
            .IndenRescContrTrab14 = vtDirfGlo(14, 22) + vtDirfAux(14, 22)
            .AbonoPecuniario01 = vtDirfGlo(1, 23) + vtDirfAux(1, 23)
            .AbonoPecuniario02 = vtDirfGlo(2, 23) + vtDirfAux(2, 23)
            .AbonoPecuniario03 = vtDirfGlo(3, 23) + vtDirfAux(3, 23)
            .AbonoPecuniario04 = vtDirfGlo(4, 23) + vtDirfAux(4, 23)
            .AbonoPecuniario05 = vtDirfGlo(5, 23) + vtDirfAux(5, 23)
            .AbonoPecuniario06 = vtDirfGlo(6, 23) + vtDirfAux(6, 23)
            .AbonoPecuniario07 = vtDirfGlo(7, 23) + vtDirfAux(7, 23)
            .AbonoPecuniario08 = vtDirfGlo(8, 23) + vtDirfAux(8, 23)
            .AbonoPecuniario09 = vtDirfGlo(9, 23) + vtDirfAux(9, 23)
            .AbonoPecuniario10 = vtDirfGlo(10, 23) + vtDirfAux(10, 23)
            .AbonoPecuniario11 = vtDirfGlo(11, 23) + vtDirfAux(11, 23)
            .AbonoPecuniario12 = vtDirfGlo(12, 23) + vtDirfAux(12, 23)
            .AbonoPecuniario13 = vtDirfGlo(13, 23) + vtDirfAux(13, 23)
            .AbonoPecuniario14 = vtDirfGlo(14, 23) + vtDirfAux(14, 23)
            .PensaoAposRefor01 = vtDirfGlo(1, 24) + vtDirfAux(1, 24)
            .PensaoAposRefor02 = vtDirfGlo(2, 24) + vtDirfAux(2, 24)
            .PensaoAposRefor03 = vtDirfGlo(3, 24) + vtDirfAux(3, 24)
            .PensaoAposRefor04 = vtDirfGlo(4, 24) + vtDirfAux(4, 24)
            .PensaoAposRefor05 = vtDirfGlo(5, 24) + vtDirfAux(5, 24)
            .PensaoAposRefor06 = vtDirfGlo(6, 24) + vtDirfAux(6, 24)
            .PensaoAposRefor07 = vtDirfGlo(7, 24) + vtDirfAux(7, 24)
            .PensaoAposRefor08 = vtDirfGlo(8, 24) + vtDirfAux(8, 24)
            .PensaoAposRefor09 = vtDirfGlo(9, 24) + vtDirfAux(9, 24)
            .PensaoAposRefor10 = vtDirfGlo(10, 24) + vtDirfAux(10, 24)
            .PensaoAposRefor11 = vtDirfGlo(11, 24) + vtDirfAux(11, 24)
            .PensaoAposRefor12 = vtDirfGlo(12, 24) + vtDirfAux(12, 24)
            .PensaoAposRefor13 = vtDirfGlo(13, 24) + vtDirfAux(13, 24)
            .PensaoAposRefor14 = vtDirfGlo(14, 24) + vtDirfAux(14, 24)
            .ParcIsentaAposent01 = vtDirfGlo(1, 25) + vtDirfAux(1, 25)
            .ParcIsentaAposent02 = vtDirfGlo(2, 25) + vtDirfAux(2, 25)
            .ParcIsentaAposent03 = vtDirfGlo(3, 25) + vtDirfAux(3, 25)
            .ParcIsentaAposent04 = vtDirfGlo(4, 25) + vtDirfAux(4, 25)
            .ParcIsentaAposent05 = vtDirfGlo(5, 25) + vtDirfAux(5, 25)
            .ParcIsentaAposent06 = vtDirfGlo(6, 25) + vtDirfAux(6, 25)
            .ParcIsentaAposent07 = vtDirfGlo(7, 25) + vtDirfAux(7, 25)
            .ParcIsentaAposent08 = vtDirfGlo(8, 25) + vtDirfAux(8, 25)
            .ParcIsentaAposent09 = vtDirfGlo(9, 25) + vtDirfAux(9, 25)
            .ParcIsentaAposent10 = vtDirfGlo(10, 25) + vtDirfAux(10, 25)
            .ParcIsentaAposent11 = vtDirfGlo(11, 25) + vtDirfAux(11, 25)
            .ParcIsentaAposent12 = vtDirfGlo(12, 25) + vtDirfAux(12, 25)
            .ParcIsentaAposent13 = vtDirfGlo(13, 25) + vtDirfAux(13, 25)
            .ParcIsentaAposent14 = vtDirfGlo(14, 25) + vtDirfAux(14, 25)
            ' These two fields take only row 14, the annual value, with no monthly breakdown.
            .LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
            ' Only row 14 is read for columns 26 and 27. No monthly row of either column is used
            ' anywhere in this function.
            .VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)
            ' sDenomOutrRend is written as it is, even when every OutrRendIsentos amount below is
            ' zero.
            .OutrRendIsentosDenom = sDenomOutrRend
            .OutrRendIsentos01 = vtDirfGlo(1, 28) + vtDirfAux(1, 28)
            .OutrRendIsentos02 = vtDirfGlo(2, 28) + vtDirfAux(2, 28)
            .OutrRendIsentos03 = vtDirfGlo(3, 28) + vtDirfAux(3, 28)
            .OutrRendIsentos04 = vtDirfGlo(4, 28) + vtDirfAux(4, 28)
            .OutrRendIsentos05 = vtDirfGlo(5, 28) + vtDirfAux(5, 28)
            .OutrRendIsentos06 = vtDirfGlo(6, 28) + vtDirfAux(6, 28)
            .OutrRendIsentos07 = vtDirfGlo(7, 28) + vtDirfAux(7, 28)
            .OutrRendIsentos08 = vtDirfGlo(8, 28) + vtDirfAux(8, 28)
            .OutrRendIsentos09 = vtDirfGlo(9, 28) + vtDirfAux(9, 28)
            .OutrRendIsentos10 = vtDirfGlo(10, 28) + vtDirfAux(10, 28)
            .OutrRendIsentos11 = vtDirfGlo(11, 28) + vtDirfAux(11, 28)
            .OutrRendIsentos12 = vtDirfGlo(12, 28) + vtDirfAux(12, 28)
            .OutrRendIsentos13 = vtDirfGlo(13, 28) + vtDirfAux(13, 28)
            .OutrRendIsentos14 = vtDirfGlo(14, 28) + vtDirfAux(14, 28)
            .MedicoResidente01 = vtDirfGlo(1, 29) + vtDirfAux(1, 29)
            .MedicoResidente02 = vtDirfGlo(2, 29) + vtDirfAux(2, 29)
            .MedicoResidente03 = vtDirfGlo(3, 29) + vtDirfAux(3, 29)
            .MedicoResidente04 = vtDirfGlo(4, 29) + vtDirfAux(4, 29)
            .MedicoResidente05 = vtDirfGlo(5, 29) + vtDirfAux(5, 29)
            .MedicoResidente06 = vtDirfGlo(6, 29) + vtDirfAux(6, 29)
            .MedicoResidente07 = vtDirfGlo(7, 29) + vtDirfAux(7, 29)
            .MedicoResidente08 = vtDirfGlo(8, 29) + vtDirfAux(8, 29)
            .MedicoResidente09 = vtDirfGlo(9, 29) + vtDirfAux(9, 29)
            .MedicoResidente10 = vtDirfGlo(10, 29) + vtDirfAux(10, 29)
            .MedicoResidente11 = vtDirfGlo(11, 29) + vtDirfAux(11, 29)
            .MedicoResidente12 = vtDirfGlo(12, 29) + vtDirfAux(12, 29)
            .MedicoResidente13 = vtDirfGlo(13, 29) + vtDirfAux(13, 29)
            .MedicoResidente14 = vtDirfGlo(14, 29) + vtDirfAux(14, 29)
            .VoluntarioFifa01 = vtDirfGlo(1, 30) + vtDirfAux(1, 30)
            .VoluntarioFifa02 = vtDirfGlo(2, 30) + vtDirfAux(2, 30)
            .VoluntarioFifa03 = vtDirfGlo(3, 30) + vtDirfAux(3, 30)
            .VoluntarioFifa04 = vtDirfGlo(4, 30) + vtDirfAux(4, 30)
            .VoluntarioFifa05 = vtDirfGlo(5, 30) + vtDirfAux(5, 30)
            .VoluntarioFifa06 = vtDirfGlo(6, 30) + vtDirfAux(6, 30)
            .VoluntarioFifa07 = vtDirfGlo(7, 30) + vtDirfAux(7, 30)
            .VoluntarioFifa08 = vtDirfGlo(8, 30) + vtDirfAux(8, 30)
            .VoluntarioFifa09 = vtDirfGlo(9, 30) + vtDirfAux(9, 30)
            .VoluntarioFifa10 = vtDirfGlo(10, 30) + vtDirfAux(10, 30)
            .VoluntarioFifa11 = vtDirfGlo(11, 30) + vtDirfAux(11, 30)
            .VoluntarioFifa12 = vtDirfGlo(12, 30) + vtDirfAux(12, 30)
            .VoluntarioFifa13 = vtDirfGlo(13, 30) + vtDirfAux(13, 30)
            .VoluntarioFifa14 = vtDirfGlo(14, 30) + vtDirfAux(14, 30)
            ' BuscaChave runs right before Salva for each write in this function, once all fields
            ' are set. Its result goes to vReserv and is not tested.
            vReserv = .BuscaChave()
            ' The pension section below reads DedPensaoAl01 to DedPensaoAl14 back from poDrfDig.
            ' Those fields must not be changed between this save and the dependent loop.
            .Salva(1)
        End With
        '----------------------------------Pensão Alimentícia (Sobre Salário)
        If poDrfDig.DedPensaoAl14 Then
            ' The section runs only when DedPensaoAl14 is nonzero, and a negative total also
            ' counts. When it is zero, no DEPENDENTE query runs and no type-1 detail is read or
            ' deleted, so any stored salary pension details for this beneficiary stay as they
            ' were.
            nNroDep = 0
            ' This count uses the same filter as the list query below, so nNroDep matches the
            ' number of rows the loop visits. nNroDep = 1 selects the single-dependent path, and
            ' anything greater selects the per-subgroup helpers.
            Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & CStr(codPesAnt)
            ' Both queries filter on the same person and on depBenefPenJudic = 1, so the count and
            ' the list cover the same set of dependents.
            Sql = Sql & " AND depBenefPenJudic = 1"
            ' The count comes back as one row with one column. The code below reads it by the name
            ' c in lowercase.
            rs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
            ' Concatenating "0" in front turns the count into text before it is assigned to a
            ' Short. Example: a count of 3 becomes "03", which is 3. A null count becomes "0",
            ' which is 0.
            nNroDep = 0 & rs.Fields("c").Value
            ' The count recordset is closed before rs is reused for the dependent list.
            rs.Close()
            Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & CStr(codPesAnt)
            Sql = Sql & " AND depBenefPenJudic = 1"
            ' Dependents are processed in depNroDepend order. If a later dependent fails the
            ' subgroup check, the ones before it have already been written.
            Sql = Sql + " ORDER BY depNroDepend ASC"
            ' The rows are visited in one forward pass with MoveNext until EOF. The count taken
            ' above is not compared again with the number of rows actually visited.
            rs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
            If rs.EOF Then
                vReserv = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
                ' Returning here skips the PLR (3562), EPP (5952) and RRA (1889) sections below,
                ' and also skips the clearing of vtDirfAux. The caller still gets True, so the
                ' problem is reported only through the occurrence that fGravaOccorDepPAlim
                ' records.
                rs.Close()
                Return True
            End If
            ' The sum starts at zero here so that only this section's dependents are compared with
            ' the salary total.
            nPensaoSalario = 0
            Do While Not rs.EOF
                ' A null depIdDep1 counts as no subgroup (0). iIdSubGrupo is not declared in this
                ' function, so it keeps the current dependent's value while the calls below run.
                If IsDBNull(rs.Fields("depIdDep1").Value) Then
                    iIdSubGrupo = 0
                Else
                    ' A non-null depIdDep1 is assigned as it is. A stored value of 0 in that
                    ' column therefore behaves like null in the check below.
                    iIdSubGrupo = rs.Fields("depIdDep1").Value
                End If
                ' With a single beneficiary the subgroup is not needed, because that dependent
                ' receives the whole pension. With two or more, every dependent must carry
                ' depIdDep1. The first one without it ends the whole function with True.
                ' Dependents handled in earlier iterations have already been deleted and
                ' rewritten, and they stay that way.
                If nNroDep > 1 And iIdSubGrupo = 0 Then
                    ' The message carries the dependent number, so the occurrence points to the
                    ' row that stopped the run.
                    vReserv = fGravaOccorDepPAlim("Há dependente para pensão sobre salário sem indicação de subgrupo. Nro. Dep.: " & rs.Fields("depNroDepend").Value)
                    rs.Close()
                    Return True
                End If
                'apaga detalhe da pessoa na RRA
                With oDrfDet
                    ' Across this function, TpDet is 1 in the salary section, 2 in the PLR section
                    ' and 3 in the RRA section. NrRRA is 0 for the first two, and NrOcr is the
                    ' dependent number, so each dependent has its own detail per type.
                    .CodEmpresa = sCodEmp
                    .NroFilial = filialAnt
                    .CodRetencao = codRetAnt
                    .Identificacao = identifAnt
                    .TpDet = 1
                    .NrRRA = 0
                    .NrOcr = rs.Fields("depNroDepend").Value
                    .TotalSet = False
                    .MontaSet()
                    ' When no detail exists yet for this dependent, nothing is kept or deleted,
                    ' and the insert below writes a fresh one.
                    If .Retorno = 0 Then
                        ' With a single beneficiary, the stored dependent amounts are kept in
                        ' vtDirfAux column 131 before the delete. With several, sMoveDepPaSalAux
                        ' handles them. Either way the values are read before Exclui removes the
                        ' record.
                        If nNroDep = 1 Then
                            ' Column 131 keeps the stored salary pension detail in the
                            ' single-beneficiary case. The insert below for that case takes its
                            ' amounts from poDrfDig, not from this column.
                            vtDirfAux(1, 131) = .RTPA01
                            vtDirfAux(2, 131) = .RTPA02
                            vtDirfAux(3, 131) = .RTPA03
                            vtDirfAux(4, 131) = .RTPA04
                            vtDirfAux(5, 131) = .RTPA05
                            vtDirfAux(6, 131) = .RTPA06
                            vtDirfAux(7, 131) = .RTPA07
                            vtDirfAux(8, 131) = .RTPA08
                            vtDirfAux(9, 131) = .RTPA09
                            vtDirfAux(10, 131) = .RTPA10
                            vtDirfAux(11, 131) = .RTPA11
                            vtDirfAux(12, 131) = .RTPA12
                            vtDirfAux(13, 131) = .RTPA13
                            vtDirfAux(14, 131) = .RTPA14
                        Else
                            ' sMoveDepPaSalAux runs while the found detail is still loaded on
                            ' oDrfDet, before Exclui removes it.
                            sMoveDepPaSalAux()
                        End If
                        ' The stored detail is deleted only after its amounts are kept, and the
                        ' insert below writes the new version under the same key.
                        .Exclui(1)
                    End If
                End With
                'insere dependente
                With oDrfDet
                    ' Every key and identity field is set again after the delete, so the insert
                    ' does not depend on what MontaSet or Exclui left on oDrfDet.
                    .CodEmpresa = sCodEmp
                    .NroFilial = filialAnt
                    .CodRetencao = codRetAnt
                    .TipoPessoa = pTpPess
                    .Identificacao = identifAnt
                    .TpDet = 1
                    .NrRRA = 0
                    .NrOcr = rs.Fields("depNroDepend").Value
                    .CodPessoa = codPesAnt
                    .NomeBenef = nomeAnt
                    .NroMatrExterno = matrExtAnt
                    ' Concatenating with "" turns a null column into an empty string instead of
                    ' passing DBNull to the property.
                    .DepCPF = "" & rs.Fields("depCPFNumeroDigito").Value
                    ' NomeBenef was set to nomeAnt a few lines above and is overwritten here. The
                    ' saved detail therefore carries the dependent's name, not the beneficiary's.
                    .NomeBenef = "" & rs.Fields("depNomeDepend").Value
                    ' The birth date is stored as text. A filled date column becomes its string
                    ' form, and a null one becomes an empty string.
                    .DepDtNascto = "" & rs.Fields("depDataNascDep").Value
                    ' The relationship is looked up for each row from that row's depCodPessoa and
                    ' depNroDepend.
                    .DepRelacao = CR77Lib.oModObj.CR_f77RelDependDIRF(rs.Fields("depCodPessoa").Value, rs.Fields("depNroDepend").Value)
                    ' A single beneficiary receives the full monthly pension of the salary record.
                    ' For several beneficiaries the amounts come from sMoveDepPaSalDef, and only
                    ' the resulting RTPA14 is accumulated for the check after the loop.
                    If nNroDep = 1 Then
                        ' Example: one dependent and DedPensaoAl14 = 1,500.00 give RTPA14 =
                        ' 1,500.00 and nPensaoSalario = 1,500.00. With exactly one row visited,
                        ' the check after the loop therefore matches.
                        .RTPA01 = poDrfDig.DedPensaoAl01
                        .RTPA02 = poDrfDig.DedPensaoAl02
                        .RTPA03 = poDrfDig.DedPensaoAl03
                        .RTPA04 = poDrfDig.DedPensaoAl04
                        .RTPA05 = poDrfDig.DedPensaoAl05
                        .RTPA06 = poDrfDig.DedPensaoAl06
                        .RTPA07 = poDrfDig.DedPensaoAl07
                        .RTPA08 = poDrfDig.DedPensaoAl08
                        .RTPA09 = poDrfDig.DedPensaoAl09
                        .RTPA10 = poDrfDig.DedPensaoAl10
                        .RTPA11 = poDrfDig.DedPensaoAl11
                        .RTPA12 = poDrfDig.DedPensaoAl12
                        .RTPA13 = poDrfDig.DedPensaoAl13
                        .RTPA14 = poDrfDig.DedPensaoAl14
                        nPensaoSalario = nPensaoSalario + poDrfDig.DedPensaoAl14
                    Else
                        ' With several beneficiaries the split for this dependent comes from
                        ' sMoveDepPaSalDef. Only the RTPA14 it leaves on oDrfDet enters the check.
                        sMoveDepPaSalDef()
                        nPensaoSalario = nPensaoSalario + oDrfDet.RTPA14
                    End If
                    vReserv = .BuscaChave()
                    .Salva(1)
                End With
                ' MoveNext comes after the save, so each row is written once. An error in the save
                ' stops the loop at L0 and leaves the earlier dependents written.
                rs.MoveNext()
            Loop
            ' The list is closed before the total check, so the occurrence call runs with no
            ' recordset open.
            rs.Close()
            ' The per-dependent annual totals must add up to DedPensaoAl14. The comparison is an
            ' exact Double equality, so a one-cent difference also counts. Example: a total of
            ' 1,500.00 against dependents of 800.00 and 600.00 (1,400.00) records an occurrence,
            ' but processing continues.
            If poDrfDig.DedPensaoAl14 <> nPensaoSalario Then
                ' The occurrence is recorded and the function moves on to the PLR section. The
                ' details already written are left as they are.
                vReserv = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia Salário por dependente não confere com o valor total assinalado")
            End If
        End If
        ' vtDirfAux is zeroed (14 rows by 260 columns) before each section. The PLR, EPP and RRA
        ' sections fill it from their own stored records, and leftovers from the previous section
        ' would otherwise be added in.
        For i = 1 To 14
            ' Zeroing all 14 by 260 cells clears the stored salary values, including column 131,
            ' before the 3562 read fills columns 31 to 37.
            For j = 1 To 260
                vtDirfAux(i, j) = 0
            Next j
        Next i
        '-----------------------------Informe de Rend.Pagos (pessoa fisica)
        With poDrfDig
            ' The PLR lookup uses the fixed retention code 3562 instead of codRetAnt, with the
            ' same company, branch and identification.
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = "3562"
            .Identificacao = identifAnt
            .TotalSet = False
            .MontaSet()
            If .Retorno = 0 Then
                ' The stored 3562 values go to columns 31 to 37 in the same order as the salary
                ' layout in columns 1 to 7: income 31, deductions 32, tax 33, dependents 34,
                ' official pension 35, alimony 36 and private pension 37.
                vtDirfAux(1, 31) = .Rend01
                vtDirfAux(2, 31) = .Rend02
                vtDirfAux(3, 31) = .Rend03
                vtDirfAux(4, 31) = .Rend04
                vtDirfAux(5, 31) = .Rend05
                vtDirfAux(6, 31) = .Rend06
                vtDirfAux(7, 31) = .Rend07
                vtDirfAux(8, 31) = .Rend08
                vtDirfAux(9, 31) = .Rend09
                vtDirfAux(10, 31) = .Rend10
                vtDirfAux(11, 31) = .Rend11
                vtDirfAux(12, 31) = .Rend12
                vtDirfAux(13, 31) = .Rend13
                vtDirfAux(14, 31) = .Rend14
                vtDirfAux(1, 32) = .Ded01
                vtDirfAux(2, 32) = .Ded02
                vtDirfAux(3, 32) = .Ded03
                vtDirfAux(4, 32) = .Ded04
                vtDirfAux(5, 32) = .Ded05
                vtDirfAux(6, 32) = .Ded06
                vtDirfAux(7, 32) = .Ded07
                vtDirfAux(8, 32) = .Ded08
                vtDirfAux(9, 32) = .Ded09
                vtDirfAux(10, 32) = .Ded10
                vtDirfAux(11, 32) = .Ded11
                vtDirfAux(12, 32) = .Ded12
                vtDirfAux(13, 32) = .Ded13
                vtDirfAux(14, 32) = .Ded14
                vtDirfAux(1, 33) = .IR01
                vtDirfAux(2, 33) = .IR02
                vtDirfAux(3, 33) = .IR03
                vtDirfAux(4, 33) = .IR04
                vtDirfAux(5, 33) = .IR05
                vtDirfAux(6, 33) = .IR06
                vtDirfAux(7, 33) = .IR07
                vtDirfAux(8, 33) = .IR08
                vtDirfAux(9, 33) = .IR09
                vtDirfAux(10, 33) = .IR10
                vtDirfAux(11, 33) = .IR11
                vtDirfAux(12, 33) = .IR12
                vtDirfAux(13, 33) = .IR13
                vtDirfAux(14, 33) = .IR14
                vtDirfAux(1, 34) = .DedDp01
                vtDirfAux(2, 34) = .DedDp02
                vtDirfAux(3, 34) = .DedDp03
                vtDirfAux(4, 34) = .DedDp04
                vtDirfAux(5, 34) = .DedDp05
                vtDirfAux(6, 34) = .DedDp06
                vtDirfAux(7, 34) = .DedDp07
                vtDirfAux(8, 34) = .DedDp08
                vtDirfAux(9, 34) = .DedDp09
                vtDirfAux(10, 34) = .DedDp10
                vtDirfAux(11, 34) = .DedDp11
                vtDirfAux(12, 34) = .DedDp12
                vtDirfAux(13, 34) = .DedDp13
                vtDirfAux(14, 34) = .DedDp14
                vtDirfAux(1, 35) = .DedPrevOfic01
                vtDirfAux(2, 35) = .DedPrevOfic02
                vtDirfAux(3, 35) = .DedPrevOfic03
                vtDirfAux(4, 35) = .DedPrevOfic04
                vtDirfAux(5, 35) = .DedPrevOfic05
                vtDirfAux(6, 35) = .DedPrevOfic06
                vtDirfAux(7, 35) = .DedPrevOfic07
                vtDirfAux(8, 35) = .DedPrevOfic08
                vtDirfAux(9, 35) = .DedPrevOfic09
                vtDirfAux(10, 35) = .DedPrevOfic10
                vtDirfAux(11, 35) = .DedPrevOfic11
                vtDirfAux(12, 35) = .DedPrevOfic12
                vtDirfAux(13, 35) = .DedPrevOfic13
                vtDirfAux(14, 35) = .DedPrevOfic14
                vtDirfAux(1, 36) = .DedPensaoAl01
                vtDirfAux(2, 36) = .DedPensaoAl02
                vtDirfAux(3, 36) = .DedPensaoAl03
                vtDirfAux(4, 36) = .DedPensaoAl04
                vtDirfAux(5, 36) = .DedPensaoAl05
                vtDirfAux(6, 36) = .DedPensaoAl06
                vtDirfAux(7, 36) = .DedPensaoAl07
                vtDirfAux(8, 36) = .DedPensaoAl08
                vtDirfAux(9, 36) = .DedPensaoAl09
                vtDirfAux(10, 36) = .DedPensaoAl10
                vtDirfAux(11, 36) = .DedPensaoAl11
                vtDirfAux(12, 36) = .DedPensaoAl12
                vtDirfAux(13, 36) = .DedPensaoAl13
                vtDirfAux(14, 36) = .DedPensaoAl14
                vtDirfAux(1, 37) = .DedPrevPriv01
                vtDirfAux(2, 37) = .DedPrevPriv02
                vtDirfAux(3, 37) = .DedPrevPriv03
                vtDirfAux(4, 37) = .DedPrevPriv04
                vtDirfAux(5, 37) = .DedPrevPriv05
                vtDirfAux(6, 37) = .DedPrevPriv06
                vtDirfAux(7, 37) = .DedPrevPriv07
                vtDirfAux(8, 37) = .DedPrevPriv08
                vtDirfAux(9, 37) = .DedPrevPriv09
                vtDirfAux(10, 37) = .DedPrevPriv10
                vtDirfAux(11, 37) = .DedPrevPriv11
                vtDirfAux(12, 37) = .DedPrevPriv12
                vtDirfAux(13, 37) = .DedPrevPriv13
                vtDirfAux(14, 37) = .DedPrevPriv14
                ' As in the salary section, the record is closed and deleted only after all seven
                ' groups have been copied.
                .FechaSetDirf()
                .Exclui(1)
            End If
            ' The 3562 record is written only when the annual total of column 31 (row 14, stored
            ' plus new) is above zero. When it is zero or negative, the stored record has already
            ' been deleted above and nothing replaces it.
            If vtDirfGlo(14, 31) + vtDirfAux(14, 31) > 0 Then
                ' TipoPessoa, CodPessoa, name and registration are set again because the object
                ' still holds values from the salary write and the 3562 lookup.
                .CodEmpresa = sCodEmp
                .NroFilial = filialAnt
                .CodRetencao = "3562"
                .TipoPessoa = pTpPess
                .Identificacao = identifAnt
                .CodPessoa = codPesAnt
                .NomeBenef = nomeAnt
                .NroMatrExterno = matrExtAnt
                ' Example: a stored Rend04 of 1,000.00 in Aux(4, 31) and a new 250.00 in Glo(4,
                ' 31) are saved as 1,250.00.
                .Rend01 = vtDirfGlo(1, 31) + vtDirfAux(1, 31)
                .Rend02 = vtDirfGlo(2, 31) + vtDirfAux(2, 31)
                .Rend03 = vtDirfGlo(3, 31) + vtDirfAux(3, 31)
                .Rend04 = vtDirfGlo(4, 31) + vtDirfAux(4, 31)
                .Rend05 = vtDirfGlo(5, 31) + vtDirfAux(5, 31)
                .Rend06 = vtDirfGlo(6, 31) + vtDirfAux(6, 31)
                .Rend07 = vtDirfGlo(7, 31) + vtDirfAux(7, 31)
                .Rend08 = vtDirfGlo(8, 31) + vtDirfAux(8, 31)
                .Rend09 = vtDirfGlo(9, 31) + vtDirfAux(9, 31)
                .Rend10 = vtDirfGlo(10, 31) + vtDirfAux(10, 31)
                .Rend11 = vtDirfGlo(11, 31) + vtDirfAux(11, 31)
                .Rend12 = vtDirfGlo(12, 31) + vtDirfAux(12, 31)
                .Rend13 = vtDirfGlo(13, 31) + vtDirfAux(13, 31)
                .Rend14 = vtDirfGlo(14, 31) + vtDirfAux(14, 31)
                .Ded01 = vtDirfGlo(1, 32) + vtDirfAux(1, 32)
                .Ded02 = vtDirfGlo(2, 32) + vtDirfAux(2, 32)
                .Ded03 = vtDirfGlo(3, 32) + vtDirfAux(3, 32)
                .Ded04 = vtDirfGlo(4, 32) + vtDirfAux(4, 32)
                .Ded05 = vtDirfGlo(5, 32) + vtDirfAux(5, 32)
                .Ded06 = vtDirfGlo(6, 32) + vtDirfAux(6, 32)
                .Ded07 = vtDirfGlo(7, 32) + vtDirfAux(7, 32)
                .Ded08 = vtDirfGlo(8, 32) + vtDirfAux(8, 32)
                .Ded09 = vtDirfGlo(9, 32) + vtDirfAux(9, 32)
                .Ded10 = vtDirfGlo(10, 32) + vtDirfAux(10, 32)
                .Ded11 = vtDirfGlo(11, 32) + vtDirfAux(11, 32)
                .Ded12 = vtDirfGlo(12, 32) + vtDirfAux(12, 32)
                .Ded13 = vtDirfGlo(13, 32) + vtDirfAux(13, 32)
                .Ded14 = vtDirfGlo(14, 32) + vtDirfAux(14, 32)
                .IR01 = vtDirfGlo(1, 33) + vtDirfAux(1, 33)
                .IR02 = vtDirfGlo(2, 33) + vtDirfAux(2, 33)
                .IR03 = vtDirfGlo(3, 33) + vtDirfAux(3, 33)
                .IR04 = vtDirfGlo(4, 33) + vtDirfAux(4, 33)
                .IR05 = vtDirfGlo(5, 33) + vtDirfAux(5, 33)
                .IR06 = vtDirfGlo(6, 33) + vtDirfAux(6, 33)
                .IR07 = vtDirfGlo(7, 33) + vtDirfAux(7, 33)
                .IR08 = vtDirfGlo(8, 33) + vtDirfAux(8, 33)
                .IR09 = vtDirfGlo(9, 33) + vtDirfAux(9, 33)
                .IR10 = vtDirfGlo(10, 33) + vtDirfAux(10, 33)
                .IR11 = vtDirfGlo(11, 33) + vtDirfAux(11, 33)
                .IR12 = vtDirfGlo(12, 33) + vtDirfAux(12, 33)
                .IR13 = vtDirfGlo(13, 33) + vtDirfAux(13, 33)
                .IR14 = vtDirfGlo(14, 33) + vtDirfAux(14, 33)
                ' Only the first month from 1 to 13 whose vtDirfGlo column 34 is positive keeps
                ' its value. Every later month of that column is set to zero in vtDirfGlo itself,
                ' so the caller's table is changed. Example: rows 3 and 7 both hold 189.59, so row
                ' 7 becomes 0, DedDp03 is 189.59, and DedDp07 falls back to vtDirfAux(7, 34).
                For i = 1 To 13
                    ' The search stops at the first positive month. Zero or negative months before
                    ' it are left as they are, and so is row 14.
                    If vtDirfGlo(i, 34) > 0 Then
                        For j = i + 1 To 13
                            vtDirfGlo(j, 34) = 0
                        Next j
                        Exit For
                    End If
                Next i
                ' After the clearing above, Glo column 34 has at most one positive month. Every
                ' other month falls back to the stored value in Aux column 34, unless Glo holds a
                ' nonzero value there, such as a negative one before the first positive month.
                .DedDp01 = IIf(vtDirfGlo(1, 34), vtDirfGlo(1, 34), vtDirfAux(1, 34))
                .DedDp02 = IIf(vtDirfGlo(2, 34), vtDirfGlo(2, 34), vtDirfAux(2, 34))
                .DedDp03 = IIf(vtDirfGlo(3, 34), vtDirfGlo(3, 34), vtDirfAux(3, 34))
                .DedDp04 = IIf(vtDirfGlo(4, 34), vtDirfGlo(4, 34), vtDirfAux(4, 34))
                .DedDp05 = IIf(vtDirfGlo(5, 34), vtDirfGlo(5, 34), vtDirfAux(5, 34))
                .DedDp06 = IIf(vtDirfGlo(6, 34), vtDirfGlo(6, 34), vtDirfAux(6, 34))
                .DedDp07 = IIf(vtDirfGlo(7, 34), vtDirfGlo(7, 34), vtDirfAux(7, 34))
                .DedDp08 = IIf(vtDirfGlo(8, 34), vtDirfGlo(8, 34), vtDirfAux(8, 34))
                .DedDp09 = IIf(vtDirfGlo(9, 34), vtDirfGlo(9, 34), vtDirfAux(9, 34))
                .DedDp10 = IIf(vtDirfGlo(10, 34), vtDirfGlo(10, 34), vtDirfAux(10, 34))
                .DedDp11 = IIf(vtDirfGlo(11, 34), vtDirfGlo(11, 34), vtDirfAux(11, 34))
                .DedDp12 = IIf(vtDirfGlo(12, 34), vtDirfGlo(12, 34), vtDirfAux(12, 34))
                .DedDp13 = IIf(vtDirfGlo(13, 34), vtDirfGlo(13, 34), vtDirfAux(13, 34))
                ' As in the salary record, DedDp14 is the sum of the thirteen chosen months.
                ' Example: Glo(3, 34) = 189.59, every other Glo month zero and Aux(8, 34) = 189.59
                ' give DedDp14 = 379.18.
                dTotalPA14 = 0
                For i = 1 To 13
                    dTotalPA14 = dTotalPA14 + IIf(vtDirfGlo(i, 34), vtDirfGlo(i, 34), vtDirfAux(i, 34))
                Next i
                .DedDp14 = dTotalPA14
                .DedPrevOfic01 = vtDirfGlo(1, 35) + vtDirfAux(1, 35)
                .DedPrevOfic02 = vtDirfGlo(2, 35) + vtDirfAux(2, 35)
                .DedPrevOfic03 = vtDirfGlo(3, 35) + vtDirfAux(3, 35)
                .DedPrevOfic04 = vtDirfGlo(4, 35) + vtDirfAux(4, 35)
                .DedPrevOfic05 = vtDirfGlo(5, 35) + vtDirfAux(5, 35)
                .DedPrevOfic06 = vtDirfGlo(6, 35) + vtDirfAux(6, 35)
                .DedPrevOfic07 = vtDirfGlo(7, 35) + vtDirfAux(7, 35)
                .DedPrevOfic08 = vtDirfGlo(8, 35) + vtDirfAux(8, 35)
                .DedPrevOfic09 = vtDirfGlo(9, 35) + vtDirfAux(9, 35)
                .DedPrevOfic10 = vtDirfGlo(10, 35) + vtDirfAux(10, 35)
                .DedPrevOfic11 = vtDirfGlo(11, 35) + vtDirfAux(11, 35)
                .DedPrevOfic12 = vtDirfGlo(12, 35) + vtDirfAux(12, 35)
                .DedPrevOfic13 = vtDirfGlo(13, 35) + vtDirfAux(13, 35)
                .DedPrevOfic14 = vtDirfGlo(14, 35) + vtDirfAux(14, 35)
                ' PLR alimony does not depend on chkExigSusp, because column 36 is always summed.
                ' DedPensaoAl14 set here decides whether the PLR pension section runs.
                .DedPensaoAl01 = vtDirfGlo(1, 36) + vtDirfAux(1, 36)
                .DedPensaoAl02 = vtDirfGlo(2, 36) + vtDirfAux(2, 36)
                .DedPensaoAl03 = vtDirfGlo(3, 36) + vtDirfAux(3, 36)
                .DedPensaoAl04 = vtDirfGlo(4, 36) + vtDirfAux(4, 36)
                .DedPensaoAl05 = vtDirfGlo(5, 36) + vtDirfAux(5, 36)
                .DedPensaoAl06 = vtDirfGlo(6, 36) + vtDirfAux(6, 36)
                .DedPensaoAl07 = vtDirfGlo(7, 36) + vtDirfAux(7, 36)
                .DedPensaoAl08 = vtDirfGlo(8, 36) + vtDirfAux(8, 36)
                .DedPensaoAl09 = vtDirfGlo(9, 36) + vtDirfAux(9, 36)
                .DedPensaoAl10 = vtDirfGlo(10, 36) + vtDirfAux(10, 36)
                .DedPensaoAl11 = vtDirfGlo(11, 36) + vtDirfAux(11, 36)
                .DedPensaoAl12 = vtDirfGlo(12, 36) + vtDirfAux(12, 36)
                .DedPensaoAl13 = vtDirfGlo(13, 36) + vtDirfAux(13, 36)
                .DedPensaoAl14 = vtDirfGlo(14, 36) + vtDirfAux(14, 36)
                .DedPrevPriv01 = vtDirfGlo(1, 37) + vtDirfAux(1, 37)
                .DedPrevPriv02 = vtDirfGlo(2, 37) + vtDirfAux(2, 37)
                .DedPrevPriv03 = vtDirfGlo(3, 37) + vtDirfAux(3, 37)
                .DedPrevPriv04 = vtDirfGlo(4, 37) + vtDirfAux(4, 37)
                .DedPrevPriv05 = vtDirfGlo(5, 37) + vtDirfAux(5, 37)
                .DedPrevPriv06 = vtDirfGlo(6, 37) + vtDirfAux(6, 37)
                .DedPrevPriv07 = vtDirfGlo(7, 37) + vtDirfAux(7, 37)
                .DedPrevPriv08 = vtDirfGlo(8, 37) + vtDirfAux(8, 37)
                .DedPrevPriv09 = vtDirfGlo(9, 37) + vtDirfAux(9, 37)
                .DedPrevPriv10 = vtDirfGlo(10, 37) + vtDirfAux(10, 37)
                .DedPrevPriv11 = vtDirfGlo(11, 37) + vtDirfAux(11, 37)
                .DedPrevPriv12 = vtDirfGlo(12, 37) + vtDirfAux(12, 37)
                .DedPrevPriv13 = vtDirfGlo(13, 37) + vtDirfAux(13, 37)
                .DedPrevPriv14 = vtDirfGlo(14, 37) + vtDirfAux(14, 37)
                ' The exempt-income fields were set on this same object for the codRetAnt record.
                ' Zeroing them keeps those amounts off the 3562 record.
                .DiariasAjudaCusto01 = 0
                .DiariasAjudaCusto02 = 0
                .DiariasAjudaCusto03 = 0
                .DiariasAjudaCusto04 = 0
                .DiariasAjudaCusto05 = 0
                .DiariasAjudaCusto06 = 0
                .DiariasAjudaCusto07 = 0
                .DiariasAjudaCusto08 = 0
                .DiariasAjudaCusto09 = 0
                .DiariasAjudaCusto10 = 0
                .DiariasAjudaCusto11 = 0
                .DiariasAjudaCusto12 = 0
                .DiariasAjudaCusto13 = 0
                .DiariasAjudaCusto14 = 0
                .IndenRescContrTrab01 = 0
                .IndenRescContrTrab02 = 0
                .IndenRescContrTrab03 = 0
                .IndenRescContrTrab04 = 0
                .IndenRescContrTrab05 = 0
                .IndenRescContrTrab06 = 0
                .IndenRescContrTrab07 = 0
                .IndenRescContrTrab08 = 0
                .IndenRescContrTrab09 = 0
                .IndenRescContrTrab10 = 0
                .IndenRescContrTrab11 = 0
                .IndenRescContrTrab12 = 0
                .IndenRescContrTrab13 = 0
                .IndenRescContrTrab14 = 0
                .AbonoPecuniario01 = 0
                .AbonoPecuniario02 = 0
                .AbonoPecuniario03 = 0
                .AbonoPecuniario04 = 0
                .AbonoPecuniario05 = 0
                .AbonoPecuniario06 = 0
                .AbonoPecuniario07 = 0
                .AbonoPecuniario08 = 0
                .AbonoPecuniario09 = 0
                .AbonoPecuniario10 = 0
                .AbonoPecuniario11 = 0
                .AbonoPecuniario12 = 0
                .AbonoPecuniario13 = 0
                .AbonoPecuniario14 = 0
                .PensaoAposRefor01 = 0
                .PensaoAposRefor02 = 0
                .PensaoAposRefor03 = 0
                .PensaoAposRefor04 = 0
                .PensaoAposRefor05 = 0
                .PensaoAposRefor06 = 0
                .PensaoAposRefor07 = 0
                .PensaoAposRefor08 = 0
                .PensaoAposRefor09 = 0
                .PensaoAposRefor10 = 0
                .PensaoAposRefor11 = 0
                .PensaoAposRefor12 = 0
                .PensaoAposRefor13 = 0
                .PensaoAposRefor14 = 0
                .ParcIsentaAposent01 = 0
                .ParcIsentaAposent02 = 0
                .ParcIsentaAposent03 = 0
                .ParcIsentaAposent04 = 0
                .ParcIsentaAposent05 = 0
                .ParcIsentaAposent06 = 0
                .ParcIsentaAposent07 = 0
                .ParcIsentaAposent08 = 0
                .ParcIsentaAposent09 = 0
                .ParcIsentaAposent10 = 0
                .ParcIsentaAposent11 = 0
                .ParcIsentaAposent12 = 0
                .ParcIsentaAposent13 = 0
                .ParcIsentaAposent14 = 0
                ' The annual-only fields and the denomination text are also cleared, for the same
                ' reason as the exempt-income fields above.
                .LucrosDividPagos1996 = 0
                .VlrPagTitualSocioEPP = 0
                .OutrRendIsentosDenom = ""
                .OutrRendIsentos01 = 0
                .OutrRendIsentos02 = 0
                .OutrRendIsentos03 = 0
                .OutrRendIsentos04 = 0
                .OutrRendIsentos05 = 0
                .OutrRendIsentos06 = 0
                .OutrRendIsentos07 = 0
                .OutrRendIsentos08 = 0
                .OutrRendIsentos09 = 0
                .OutrRendIsentos10 = 0
                .OutrRendIsentos11 = 0
                .OutrRendIsentos12 = 0
                .OutrRendIsentos13 = 0
                .OutrRendIsentos14 = 0
                .MedicoResidente01 = 0
                .MedicoResidente02 = 0
                .MedicoResidente03 = 0
                .MedicoResidente04 = 0
                .MedicoResidente05 = 0
                .MedicoResidente06 = 0
                .MedicoResidente07 = 0
                .MedicoResidente08 = 0
                .MedicoResidente09 = 0
                .MedicoResidente10 = 0
                .MedicoResidente11 = 0
                .MedicoResidente12 = 0
                .MedicoResidente13 = 0
                .MedicoResidente14 = 0
                .VoluntarioFifa01 = 0
                .VoluntarioFifa02 = 0
                .VoluntarioFifa03 = 0
                .VoluntarioFifa04 = 0
                .VoluntarioFifa05 = 0
                .VoluntarioFifa06 = 0
                .VoluntarioFifa07 = 0
                .VoluntarioFifa08 = 0
                .VoluntarioFifa09 = 0
                .VoluntarioFifa10 = 0
                .VoluntarioFifa11 = 0
                .VoluntarioFifa12 = 0
                .VoluntarioFifa13 = 0
                .VoluntarioFifa14 = 0
                ' The 3562 record is saved with every exempt field zero. The code below reads
                ' DedPensaoAl14 from this same object, which now holds the 3562 values.
                vReserv = .BuscaChave()
                .Salva(1)
                '----------------------------------Pensão Alimentícia (Sobre PLR)
                If .DedPensaoAl14 Then
                    ' The count and list queries of the salary section are repeated here. The set
                    ' of dependents is the same, but the amounts written now come from the 3562
                    ' record.
                    nNroDep = 0
                    Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & CStr(codPesAnt)
                    Sql = Sql & " AND depBenefPenJudic = 1"
                    rs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                    ' The count is converted to text and then to a Short, the same way as in the
                    ' salary section.
                    nNroDep = 0 & rs.Fields("c").Value
                    rs.Close()
                    Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & CStr(codPesAnt)
                    Sql = Sql & " AND depBenefPenJudic = 1"
                    Sql = Sql + " ORDER BY depNroDepend ASC"
                    rs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                    ' An early return here leaves the 5952 and 1889 records unprocessed for this
                    ' call.
                    If rs.EOF Then
                        vReserv = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
                        rs.Close()
                        Return True
                    End If
                    nPensaoSalario = 0
                    Do While Not rs.EOF
                        If IsDBNull(rs.Fields("depIdDep1").Value) Then
                            iIdSubGrupo = 0
                        Else
                            iIdSubGrupo = rs.Fields("depIdDep1").Value
                        End If
                        ' The PLR check works like the salary one. With two or more beneficiaries,
                        ' the first one without depIdDep1 ends the call with True, and earlier PLR
                        ' details stay rewritten.
                        If nNroDep > 1 And iIdSubGrupo = 0 Then
                            vReserv = fGravaOccorDepPAlim("Há dependente para pensão sobre PLR sem indicação de subgrupo. Nro. Dep.: " & rs.Fields("depNroDepend").Value)
                            rs.Close()
                            Return True
                        End If
                        'apaga detalhe da pessoa na RRA
                        With oDrfDet
                            ' TpDet 2 with code 3562 keeps the PLR pension details apart from the
                            ' type-1 salary details of the same dependent.
                            .CodEmpresa = sCodEmp
                            .NroFilial = filialAnt
                            .CodRetencao = "3562"
                            .Identificacao = identifAnt
                            .TpDet = 2
                            .NrRRA = 0
                            .NrOcr = rs.Fields("depNroDepend").Value
                            .TotalSet = False
                            .MontaSet()
                            If .Retorno = 0 Then
                                If nNroDep = 1 Then
                                    ' Column 133 keeps the stored PLR detail in the
                                    ' single-beneficiary case. As with column 131, the insert
                                    ' below takes its amounts from poDrfDig instead.
                                    vtDirfAux(1, 133) = .RTPA01
                                    vtDirfAux(2, 133) = .RTPA02
                                    vtDirfAux(3, 133) = .RTPA03
                                    vtDirfAux(4, 133) = .RTPA04
                                    vtDirfAux(5, 133) = .RTPA05
                                    vtDirfAux(6, 133) = .RTPA06
                                    vtDirfAux(7, 133) = .RTPA07
                                    vtDirfAux(8, 133) = .RTPA08
                                    vtDirfAux(9, 133) = .RTPA09
                                    vtDirfAux(10, 133) = .RTPA10
                                    vtDirfAux(11, 133) = .RTPA11
                                    vtDirfAux(12, 133) = .RTPA12
                                    vtDirfAux(13, 133) = .RTPA13
                                    vtDirfAux(14, 133) = .RTPA14
                                Else
                                    ' This is called before Exclui, like the salary helper, while
                                    ' the stored PLR detail is still loaded on oDrfDet.
                                    sMoveDepPaPLRAux()
                                End If
                                ' The stored PLR detail for this dependent is deleted here, and
                                ' the insert below writes it again under the same key.
                                .Exclui(1)
                            End If
                        End With
                        'insere dependente
                        With oDrfDet
                            .CodEmpresa = sCodEmp
                            .NroFilial = filialAnt
                            .CodRetencao = "3562"
                            .TipoPessoa = pTpPess
                            .Identificacao = identifAnt
                            .TpDet = 2
                            .NrRRA = 0
                            .NrOcr = rs.Fields("depNroDepend").Value
                            .CodPessoa = codPesAnt
                            .NomeBenef = nomeAnt
                            .NroMatrExterno = matrExtAnt
                            ' Null dependent fields become empty strings, as in the salary
                            ' section.
                            .DepCPF = "" & rs.Fields("depCPFNumeroDigito").Value
                            .NomeBenef = "" & rs.Fields("depNomeDepend").Value
                            .DepDtNascto = "" & rs.Fields("depDataNascDep").Value
                            .DepRelacao = CR77Lib.oModObj.CR_f77RelDependDIRF(rs.Fields("depCodPessoa").Value, rs.Fields("depNroDepend").Value)
                            If nNroDep = 1 Then
                                ' poDrfDig now holds the 3562 values set just above, so the single
                                ' dependent receives the PLR alimony, not the salary one. Example:
                                ' Glo(14, 36) = 400.00 and Aux(14, 36) = 100.00 give RTPA14 =
                                ' 500.00.
                                .RTPA01 = poDrfDig.DedPensaoAl01
                                .RTPA02 = poDrfDig.DedPensaoAl02
                                .RTPA03 = poDrfDig.DedPensaoAl03
                                .RTPA04 = poDrfDig.DedPensaoAl04
                                .RTPA05 = poDrfDig.DedPensaoAl05
                                .RTPA06 = poDrfDig.DedPensaoAl06
                                .RTPA07 = poDrfDig.DedPensaoAl07
                                .RTPA08 = poDrfDig.DedPensaoAl08
                                .RTPA09 = poDrfDig.DedPensaoAl09
                                .RTPA10 = poDrfDig.DedPensaoAl10
                                .RTPA11 = poDrfDig.DedPensaoAl11
                                .RTPA12 = poDrfDig.DedPensaoAl12
                                .RTPA13 = poDrfDig.DedPensaoAl13
                                .RTPA14 = poDrfDig.DedPensaoAl14
                                nPensaoSalario = nPensaoSalario + poDrfDig.DedPensaoAl14
                            Else
                                ' With several beneficiaries sMoveDepPaPLRDef sets the split, and
                                ' the RTPA14 it leaves on oDrfDet is added to the check sum.
                                sMoveDepPaPLRDef()
                                nPensaoSalario = nPensaoSalario + oDrfDet.RTPA14
                            End If
                            vReserv = .BuscaChave()
                            .Salva(1)
                        End With
                        rs.MoveNext()
                    Loop
                    rs.Close()
                    ' A mismatch is recorded, and the function continues to the EPP section.
                    If poDrfDig.DedPensaoAl14 <> nPensaoSalario Then
                        vReserv = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia PLR por dependente não confere com o valor total assinalado")
                    End If
                End If
            End If
        End With
        ' This clearing drops the 3562 values in columns 31 to 37 and column 133, so none of them
        ' reach the 5952 record.
        For i = 1 To 14
            For j = 1 To 260
                vtDirfAux(i, j) = 0
            Next j
        Next i
        '---------------------------------------------------Conta Titular EPP
        With poDrfDig
            ' The 5952 lookup follows the same key pattern, with a fixed retention code.
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = "5952"
            .Identificacao = identifAnt
            .TotalSet = False
            .MontaSet()
            ' The stored 5952 income goes to column 39 and its tax to column 40. Only those two
            ' columns feed the rewritten record.
            If .Retorno = 0 Then
                vtDirfAux(1, 39) = .Rend01
                vtDirfAux(2, 39) = .Rend02
                vtDirfAux(3, 39) = .Rend03
                vtDirfAux(4, 39) = .Rend04
                vtDirfAux(5, 39) = .Rend05
                vtDirfAux(6, 39) = .Rend06
                vtDirfAux(7, 39) = .Rend07
                vtDirfAux(8, 39) = .Rend08
                vtDirfAux(9, 39) = .Rend09
                vtDirfAux(10, 39) = .Rend10
                vtDirfAux(11, 39) = .Rend11
                vtDirfAux(12, 39) = .Rend12
                vtDirfAux(13, 39) = .Rend13
                vtDirfAux(14, 39) = .Rend14
                ' Columns 32 and 34 to 37 were already zero after the clearing above. The stored
                ' deductions of the 5952 record therefore never enter vtDirfAux.
                vtDirfAux(1, 32) = 0
                vtDirfAux(2, 32) = 0
                vtDirfAux(3, 32) = 0
                vtDirfAux(4, 32) = 0
                vtDirfAux(5, 32) = 0
                vtDirfAux(6, 32) = 0
                vtDirfAux(7, 32) = 0
                vtDirfAux(8, 32) = 0
                vtDirfAux(9, 32) = 0
                vtDirfAux(10, 32) = 0
                vtDirfAux(11, 32) = 0
                vtDirfAux(12, 32) = 0
                vtDirfAux(13, 32) = 0
                vtDirfAux(14, 32) = 0
                ' The stored tax goes to column 40, next to the stored income in column 39.
                vtDirfAux(1, 40) = .IR01
                vtDirfAux(2, 40) = .IR02
                vtDirfAux(3, 40) = .IR03
                vtDirfAux(4, 40) = .IR04
                vtDirfAux(5, 40) = .IR05
                vtDirfAux(6, 40) = .IR06
                vtDirfAux(7, 40) = .IR07
                vtDirfAux(8, 40) = .IR08
                vtDirfAux(9, 40) = .IR09
                vtDirfAux(10, 40) = .IR10
                vtDirfAux(11, 40) = .IR11
                vtDirfAux(12, 40) = .IR12
                vtDirfAux(13, 40) = .IR13
                vtDirfAux(14, 40) = .IR14
                vtDirfAux(1, 34) = 0
                vtDirfAux(2, 34) = 0
                vtDirfAux(3, 34) = 0
                vtDirfAux(4, 34) = 0
                vtDirfAux(5, 34) = 0
                vtDirfAux(6, 34) = 0
                vtDirfAux(7, 34) = 0
                vtDirfAux(8, 34) = 0
                vtDirfAux(9, 34) = 0
                vtDirfAux(10, 34) = 0
                vtDirfAux(11, 34) = 0
                vtDirfAux(12, 34) = 0
                vtDirfAux(13, 34) = 0
                vtDirfAux(14, 34) = 0
                vtDirfAux(1, 35) = 0
                vtDirfAux(2, 35) = 0
                vtDirfAux(3, 35) = 0
                vtDirfAux(4, 35) = 0
                vtDirfAux(5, 35) = 0
                vtDirfAux(6, 35) = 0
                vtDirfAux(7, 35) = 0
                vtDirfAux(8, 35) = 0
                vtDirfAux(9, 35) = 0
                vtDirfAux(10, 35) = 0
                vtDirfAux(11, 35) = 0
                vtDirfAux(12, 35) = 0
                vtDirfAux(13, 35) = 0
                vtDirfAux(14, 35) = 0
                vtDirfAux(1, 36) = 0
                vtDirfAux(2, 36) = 0
                vtDirfAux(3, 36) = 0
                vtDirfAux(4, 36) = 0
                vtDirfAux(5, 36) = 0
                vtDirfAux(6, 36) = 0
                vtDirfAux(7, 36) = 0
                vtDirfAux(8, 36) = 0
                vtDirfAux(9, 36) = 0
                vtDirfAux(10, 36) = 0
                vtDirfAux(11, 36) = 0
                vtDirfAux(12, 36) = 0
                vtDirfAux(13, 36) = 0
                vtDirfAux(14, 36) = 0
                vtDirfAux(1, 37) = 0
                vtDirfAux(2, 37) = 0
                vtDirfAux(3, 37) = 0
                vtDirfAux(4, 37) = 0
                vtDirfAux(5, 37) = 0
                vtDirfAux(6, 37) = 0
                vtDirfAux(7, 37) = 0
                vtDirfAux(8, 37) = 0
                vtDirfAux(9, 37) = 0
                vtDirfAux(10, 37) = 0
                vtDirfAux(11, 37) = 0
                vtDirfAux(12, 37) = 0
                vtDirfAux(13, 37) = 0
                vtDirfAux(14, 37) = 0
                ' The close and delete run only after columns 39 and 40 hold the stored values.
                .FechaSetDirf()
                .Exclui(1)
            End If
            ' As with 3562, the 5952 record is written only when the annual income in column 39 is
            ' above zero. Otherwise the stored one stays deleted.
            If vtDirfGlo(14, 39) + vtDirfAux(14, 39) > 0 Then
                ' The key and identity are set again for the write, as in the other sections.
                .CodEmpresa = sCodEmp
                .NroFilial = filialAnt
                .CodRetencao = "5952"
                .TipoPessoa = pTpPess
                .Identificacao = identifAnt
                .CodPessoa = codPesAnt
                .NomeBenef = nomeAnt
                .NroMatrExterno = matrExtAnt
                ' Example: a stored Rend14 of 3,000.00 and a new 0 in Glo(14, 39) still rewrite
                ' the record with 3,000.00, because the sum stays above zero.
                .Rend01 = vtDirfGlo(1, 39) + vtDirfAux(1, 39)
                .Rend02 = vtDirfGlo(2, 39) + vtDirfAux(2, 39)
                .Rend03 = vtDirfGlo(3, 39) + vtDirfAux(3, 39)
                .Rend04 = vtDirfGlo(4, 39) + vtDirfAux(4, 39)
                .Rend05 = vtDirfGlo(5, 39) + vtDirfAux(5, 39)
                .Rend06 = vtDirfGlo(6, 39) + vtDirfAux(6, 39)
                .Rend07 = vtDirfGlo(7, 39) + vtDirfAux(7, 39)
                .Rend08 = vtDirfGlo(8, 39) + vtDirfAux(8, 39)
                .Rend09 = vtDirfGlo(9, 39) + vtDirfAux(9, 39)
                .Rend10 = vtDirfGlo(10, 39) + vtDirfAux(10, 39)
                .Rend11 = vtDirfGlo(11, 39) + vtDirfAux(11, 39)
                .Rend12 = vtDirfGlo(12, 39) + vtDirfAux(12, 39)
                .Rend13 = vtDirfGlo(13, 39) + vtDirfAux(13, 39)
                .Rend14 = vtDirfGlo(14, 39) + vtDirfAux(14, 39)
                ' Deductions are always written as zero on the 5952 record, whatever was stored.
                .Ded01 = 0
                .Ded02 = 0
                .Ded03 = 0
                .Ded04 = 0
                .Ded05 = 0
                .Ded06 = 0
                .Ded07 = 0
                .Ded08 = 0
                .Ded09 = 0
                .Ded10 = 0
                .Ded11 = 0
                .Ded12 = 0
                .Ded13 = 0
                .Ded14 = 0
                ' Tax is stored plus new from column 40, in every row.
                .IR01 = vtDirfGlo(1, 40) + vtDirfAux(1, 40)
                .IR02 = vtDirfGlo(2, 40) + vtDirfAux(2, 40)
                .IR03 = vtDirfGlo(3, 40) + vtDirfAux(3, 40)
                .IR04 = vtDirfGlo(4, 40) + vtDirfAux(4, 40)
                .IR05 = vtDirfGlo(5, 40) + vtDirfAux(5, 40)
                .IR06 = vtDirfGlo(6, 40) + vtDirfAux(6, 40)
                .IR07 = vtDirfGlo(7, 40) + vtDirfAux(7, 40)
                .IR08 = vtDirfGlo(8, 40) + vtDirfAux(8, 40)
                .IR09 = vtDirfGlo(9, 40) + vtDirfAux(9, 40)
                .IR10 = vtDirfGlo(10, 40) + vtDirfAux(10, 40)
                .IR11 = vtDirfGlo(11, 40) + vtDirfAux(11, 40)
                .IR12 = vtDirfGlo(12, 40) + vtDirfAux(12, 40)
                .IR13 = vtDirfGlo(13, 40) + vtDirfAux(13, 40)
                .IR14 = vtDirfGlo(14, 40) + vtDirfAux(14, 40)
                ' When this call starts, DedDp, DedPrevOfic, DedPensaoAl, DedPrevPriv and the
                ' exempt and annual fields still hold whatever earlier steps left on this object.
                ' Rend, Ded and IR are the only amounts this function assigns for 5952.
                sAlimCamposSemValor5952()
                vReserv = .BuscaChave()
                ' After this save poDrfDig is no longer used to write anything.
                .Salva(1)
            End If
        End With
        ' poDrfDig is released here. The RRA part works through oDrfRRA and oDrfDet, and the error
        ' handler reads oDrf.
        poDrfDig = Nothing
        '----------------------------------------------Rendimentos Recebidos
        For i = 1 To 14
            ' This last clearing removes the 5952 values in columns 39 and 40 before the RRA read
            ' fills columns 50 to 119.
            For j = 1 To 260
                vtDirfAux(i, j) = 0
            Next j
        Next i
        ' Slots 0 to 9 of vtDirfRRAAux are emptied so the read loop below leaves a slot filled
        ' only when a stored 1889 entry has that NrRRA.
        For i = 0 To 9
            ' Only slots 0 to 9 are cleared, which matches the range the rewrite loop below walks.
            vtDirfRRAAux(i).CodRetencao = ""
            vtDirfRRAAux(i).DeclPagador = ""
            vtDirfRRAAux(i).IdTpAdv = ""
            vtDirfRRAAux(i).InscrAdv = ""
            vtDirfRRAAux(i).NomeAdv = ""
            vtDirfRRAAux(i).NroProcesso = ""
            vtDirfRRAAux(i).Natureza = ""
            vtDirfRRAAux(i).VrPgAdv = ""
        Next i
        ' Several stored 1889 records can share company, branch, code and identification and
        ' differ only by NrRRA. The read loop below walks them all with LeProximo.
        With oDrfRRA
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = "1889"
            .Identificacao = identifAnt
            .TotalSet = False
            .MontaSet()
            ' This walks every stored 1889 record for the key. Each record is copied into
            ' vtDirfRRAAux and vtDirfAux before Exclui deletes it, and LeProximo then moves on.
            ' All values must be read before the delete, because the rewrite loop below rebuilds
            ' these records only from the two arrays.
            Do While .Retorno = 0
                ' CodRetencao is taken as it is. DeclPagador, IdTpAdv and VrPgAdv are turned into
                ' text with CStr, so every slot field can later be tested against an empty string.
                vtDirfRRAAux(.NrRRA).CodRetencao = .CodRetencao
                vtDirfRRAAux(.NrRRA).DeclPagador = CStr(.DeclPagador)
                vtDirfRRAAux(.NrRRA).IdTpAdv = CStr(.IdTpAdv)
                vtDirfRRAAux(.NrRRA).InscrAdv = .InscrAdv
                vtDirfRRAAux(.NrRRA).NomeAdv = .NomeAdv
                vtDirfRRAAux(.NrRRA).NroProcesso = .NroProcesso
                vtDirfRRAAux(.NrRRA).Natureza = .Natureza
                vtDirfRRAAux(.NrRRA).VrPgAdv = CStr(.VrPgAdv)
                ' Each RRA entry owns one column in each block of ten: 50 months, 60 RTRT, 70
                ' RTPO, 80 RTPA, 90 RTIRF, 100 RIMOG and 110 DAJUD. Example: NrRRA 3 uses columns
                ' 53, 63, 73, 83, 93, 103 and 113. NrRRA must stay within 0 to 9. Entry 10 would
                ' use column 60 for its months, which is entry 0's RTRT column.
                vtDirfAux(1, 50 + .NrRRA) = .QTMESES01
                vtDirfAux(2, 50 + .NrRRA) = .QTMESES02
                vtDirfAux(3, 50 + .NrRRA) = .QTMESES03
                vtDirfAux(4, 50 + .NrRRA) = .QTMESES04
                vtDirfAux(5, 50 + .NrRRA) = .QTMESES05
                vtDirfAux(6, 50 + .NrRRA) = .QTMESES06
                vtDirfAux(7, 50 + .NrRRA) = .QTMESES07
                vtDirfAux(8, 50 + .NrRRA) = .QTMESES08
                vtDirfAux(9, 50 + .NrRRA) = .QTMESES09
                vtDirfAux(10, 50 + .NrRRA) = .QTMESES10
                vtDirfAux(11, 50 + .NrRRA) = .QTMESES11
                vtDirfAux(12, 50 + .NrRRA) = .QTMESES12
                vtDirfAux(13, 50 + .NrRRA) = .QTMESES13
                vtDirfAux(14, 50 + .NrRRA) = .QTMESES14
                vtDirfAux(1, 60 + .NrRRA) = .RTRT01
                vtDirfAux(2, 60 + .NrRRA) = .RTRT02
                vtDirfAux(3, 60 + .NrRRA) = .RTRT03
                vtDirfAux(4, 60 + .NrRRA) = .RTRT04
                vtDirfAux(5, 60 + .NrRRA) = .RTRT05
                vtDirfAux(6, 60 + .NrRRA) = .RTRT06
                vtDirfAux(7, 60 + .NrRRA) = .RTRT07
                vtDirfAux(8, 60 + .NrRRA) = .RTRT08
                vtDirfAux(9, 60 + .NrRRA) = .RTRT09
                vtDirfAux(10, 60 + .NrRRA) = .RTRT10
                vtDirfAux(11, 60 + .NrRRA) = .RTRT11
                vtDirfAux(12, 60 + .NrRRA) = .RTRT12
                vtDirfAux(13, 60 + .NrRRA) = .RTRT13
                vtDirfAux(14, 60 + .NrRRA) = .RTRT14
                vtDirfAux(1, 70 + .NrRRA) = .RTPO01
                vtDirfAux(2, 70 + .NrRRA) = .RTPO02
                vtDirfAux(3, 70 + .NrRRA) = .RTPO03
                vtDirfAux(4, 70 + .NrRRA) = .RTPO04
                vtDirfAux(5, 70 + .NrRRA) = .RTPO05
                vtDirfAux(6, 70 + .NrRRA) = .RTPO06
                vtDirfAux(7, 70 + .NrRRA) = .RTPO07
                vtDirfAux(8, 70 + .NrRRA) = .RTPO08
                vtDirfAux(9, 70 + .NrRRA) = .RTPO09
                vtDirfAux(10, 70 + .NrRRA) = .RTPO10
                vtDirfAux(11, 70 + .NrRRA) = .RTPO11
                vtDirfAux(12, 70 + .NrRRA) = .RTPO12
                vtDirfAux(13, 70 + .NrRRA) = .RTPO13
                vtDirfAux(14, 70 + .NrRRA) = .RTPO14
                vtDirfAux(1, 80 + .NrRRA) = .RTPA01
                vtDirfAux(2, 80 + .NrRRA) = .RTPA02
                vtDirfAux(3, 80 + .NrRRA) = .RTPA03
                vtDirfAux(4, 80 + .NrRRA) = .RTPA04
                vtDirfAux(5, 80 + .NrRRA) = .RTPA05
                vtDirfAux(6, 80 + .NrRRA) = .RTPA06
                vtDirfAux(7, 80 + .NrRRA) = .RTPA07
                vtDirfAux(8, 80 + .NrRRA) = .RTPA08
                vtDirfAux(9, 80 + .NrRRA) = .RTPA09
                vtDirfAux(10, 80 + .NrRRA) = .RTPA10
                vtDirfAux(11, 80 + .NrRRA) = .RTPA11
                vtDirfAux(12, 80 + .NrRRA) = .RTPA12
                vtDirfAux(13, 80 + .NrRRA) = .RTPA13
                vtDirfAux(14, 80 + .NrRRA) = .RTPA14
                vtDirfAux(1, 90 + .NrRRA) = .RTIRF01
                vtDirfAux(2, 90 + .NrRRA) = .RTIRF02
                vtDirfAux(3, 90 + .NrRRA) = .RTIRF03
                vtDirfAux(4, 90 + .NrRRA) = .RTIRF04
                vtDirfAux(5, 90 + .NrRRA) = .RTIRF05
                vtDirfAux(6, 90 + .NrRRA) = .RTIRF06
                vtDirfAux(7, 90 + .NrRRA) = .RTIRF07
                vtDirfAux(8, 90 + .NrRRA) = .RTIRF08
                vtDirfAux(9, 90 + .NrRRA) = .RTIRF09
                vtDirfAux(10, 90 + .NrRRA) = .RTIRF10
                vtDirfAux(11, 90 + .NrRRA) = .RTIRF11
                vtDirfAux(12, 90 + .NrRRA) = .RTIRF12
                vtDirfAux(13, 90 + .NrRRA) = .RTIRF13
                vtDirfAux(14, 90 + .NrRRA) = .RTIRF14
                vtDirfAux(1, 100 + .NrRRA) = .RIMOG01
                vtDirfAux(2, 100 + .NrRRA) = .RIMOG02
                vtDirfAux(3, 100 + .NrRRA) = .RIMOG03
                vtDirfAux(4, 100 + .NrRRA) = .RIMOG04
                vtDirfAux(5, 100 + .NrRRA) = .RIMOG05
                vtDirfAux(6, 100 + .NrRRA) = .RIMOG06
                vtDirfAux(7, 100 + .NrRRA) = .RIMOG07
                vtDirfAux(8, 100 + .NrRRA) = .RIMOG08
                vtDirfAux(9, 100 + .NrRRA) = .RIMOG09
                vtDirfAux(10, 100 + .NrRRA) = .RIMOG10
                vtDirfAux(11, 100 + .NrRRA) = .RIMOG11
                vtDirfAux(12, 100 + .NrRRA) = .RIMOG12
                vtDirfAux(13, 100 + .NrRRA) = .RIMOG13
                vtDirfAux(14, 100 + .NrRRA) = .RIMOG14
                vtDirfAux(1, 110 + .NrRRA) = .DAJUD01
                vtDirfAux(2, 110 + .NrRRA) = .DAJUD02
                vtDirfAux(3, 110 + .NrRRA) = .DAJUD03
                vtDirfAux(4, 110 + .NrRRA) = .DAJUD04
                vtDirfAux(5, 110 + .NrRRA) = .DAJUD05
                vtDirfAux(6, 110 + .NrRRA) = .DAJUD06
                vtDirfAux(7, 110 + .NrRRA) = .DAJUD07
                vtDirfAux(8, 110 + .NrRRA) = .DAJUD08
                vtDirfAux(9, 110 + .NrRRA) = .DAJUD09
                vtDirfAux(10, 110 + .NrRRA) = .DAJUD10
                vtDirfAux(11, 110 + .NrRRA) = .DAJUD11
                vtDirfAux(12, 110 + .NrRRA) = .DAJUD12
                vtDirfAux(13, 110 + .NrRRA) = .DAJUD13
                vtDirfAux(14, 110 + .NrRRA) = .DAJUD14
                ' The entry is deleted right after it is copied. If a later step fails, its values
                ' survive only in the two arrays, and L0 does not write them back.
                .Exclui(1)
                ' Exclui(1) deletes by company, branch, retention code and identification, so these
                ' are set for this beneficiary's 1889 details before the delete.
                oDrfDet.CodEmpresa = sCodEmp
                oDrfDet.NroFilial = filialAnt
                oDrfDet.CodRetencao = "1889"
                oDrfDet.Identificacao = identifAnt
                oDrfDet.TpDet = 3
                ' This runs once for each stored entry, with the same key values every time.
                oDrfDet.Exclui(1)
                ' LeProximo moves to the next stored entry and updates Retorno. When no 1889 entry
                ' exists, the loop body never runs, and the type-3 details are then not deleted in
                ' this function.
                .LeProximo()
            Loop
            ' Slots are handled in order from 0 to 9. The pension part of each slot finishes
            ' before the next slot is written.
            For i = 0 To 9
                ' Slot i is rewritten when either the incoming vtDirfRRA or the stored copy has a
                ' retention code. A slot that is empty in both stays absent, and any stored record
                ' for it was already deleted in the read loop.
                If vtDirfRRA(i).CodRetencao <> "" Or vtDirfRRAAux(i).CodRetencao <> "" Then
                    ' The key and identity are set again for each slot, because the previous slot
                    ' left its own values on oDrfRRA.
                    .CodEmpresa = sCodEmp
                    .NroFilial = filialAnt
                    .CodRetencao = "1889"
                    .TipoPessoa = pTpPess
                    .Identificacao = identifAnt
                    .CodPessoa = codPesAnt
                    .NomeBenef = nomeAnt
                    .NroMatrExterno = matrExtAnt
                    ' NrRRA must be set before the IIf lines below, because they index both arrays
                    ' through .NrRRA.
                    .NrRRA = i
                    ' The descriptive fields prefer the stored entry (vtDirfRRAAux) when it is not
                    ' empty and fall back to vtDirfRRA otherwise. Only CodRetencao is trimmed
                    ' before the test. The "1889" set above is overwritten by whichever code this
                    ' picks.
                    .CodRetencao = IIf(Trim(vtDirfRRAAux(.NrRRA).CodRetencao) <> "", vtDirfRRAAux(.NrRRA).CodRetencao, vtDirfRRA(.NrRRA).CodRetencao)
                    ' These fields are tested against an empty string without trimming, unlike
                    ' CodRetencao. Any non-empty stored text wins over the new value, even text
                    ' made only of spaces.
                    .DeclPagador = IIf(vtDirfRRAAux(.NrRRA).DeclPagador <> "", vtDirfRRAAux(.NrRRA).DeclPagador, vtDirfRRA(.NrRRA).DeclPagador)
                    .IdTpAdv = IIf(vtDirfRRAAux(.NrRRA).IdTpAdv <> "", vtDirfRRAAux(.NrRRA).IdTpAdv, vtDirfRRA(.NrRRA).IdTpAdv)
                    .InscrAdv = IIf(vtDirfRRAAux(.NrRRA).InscrAdv <> "", vtDirfRRAAux(.NrRRA).InscrAdv, vtDirfRRA(.NrRRA).InscrAdv)
                    .NomeAdv = IIf(vtDirfRRAAux(.NrRRA).NomeAdv <> "", vtDirfRRAAux(.NrRRA).NomeAdv, vtDirfRRA(.NrRRA).NomeAdv)
                    .NroProcesso = IIf(vtDirfRRAAux(.NrRRA).NroProcesso <> "", vtDirfRRAAux(.NrRRA).NroProcesso, vtDirfRRA(.NrRRA).NroProcesso)
                    .Natureza = IIf(vtDirfRRAAux(.NrRRA).Natureza <> "", vtDirfRRAAux(.NrRRA).Natureza, vtDirfRRA(.NrRRA).Natureza)
                    ' VrPgAdv is handled as text in both arrays, so the pick is made on the
                    ' string, not on its numeric value.
                    .VrPgAdv = IIf(vtDirfRRAAux(.NrRRA).VrPgAdv <> "", vtDirfRRAAux(.NrRRA).VrPgAdv, vtDirfRRA(.NrRRA).VrPgAdv)

                    ' Month counts are not summed. The stored value (vtDirfAux) is taken when it
                    ' is nonzero, otherwise the new one (vtDirfGlo). This is the opposite
                    ' precedence from the DedDp fields of the salary record, where vtDirfGlo wins.
                    .QTMESES01 = IIf(vtDirfAux(1, 50 + .NrRRA), vtDirfAux(1, 50 + .NrRRA), vtDirfGlo(1, 50 + .NrRRA))
                    ' Example: a stored QTMESES05 of 3 and a new 5 give 3. A stored 0 and a new 5
                    ' give 5.
                    .QTMESES02 = IIf(vtDirfAux(2, 50 + .NrRRA), vtDirfAux(2, 50 + .NrRRA), vtDirfGlo(2, 50 + .NrRRA))
                    .QTMESES03 = IIf(vtDirfAux(3, 50 + .NrRRA), vtDirfAux(3, 50 + .NrRRA), vtDirfGlo(3, 50 + .NrRRA))
                    .QTMESES04 = IIf(vtDirfAux(4, 50 + .NrRRA), vtDirfAux(4, 50 + .NrRRA), vtDirfGlo(4, 50 + .NrRRA))
                    .QTMESES05 = IIf(vtDirfAux(5, 50 + .NrRRA), vtDirfAux(5, 50 + .NrRRA), vtDirfGlo(5, 50 + .NrRRA))
                    .QTMESES06 = IIf(vtDirfAux(6, 50 + .NrRRA), vtDirfAux(6, 50 + .NrRRA), vtDirfGlo(6, 50 + .NrRRA))
                    .QTMESES07 = IIf(vtDirfAux(7, 50 + .NrRRA), vtDirfAux(7, 50 + .NrRRA), vtDirfGlo(7, 50 + .NrRRA))
                    .QTMESES08 = IIf(vtDirfAux(8, 50 + .NrRRA), vtDirfAux(8, 50 + .NrRRA), vtDirfGlo(8, 50 + .NrRRA))
                    .QTMESES09 = IIf(vtDirfAux(9, 50 + .NrRRA), vtDirfAux(9, 50 + .NrRRA), vtDirfGlo(9, 50 + .NrRRA))
                    .QTMESES10 = IIf(vtDirfAux(10, 50 + .NrRRA), vtDirfAux(10, 50 + .NrRRA), vtDirfGlo(10, 50 + .NrRRA))
                    .QTMESES11 = IIf(vtDirfAux(11, 50 + .NrRRA), vtDirfAux(11, 50 + .NrRRA), vtDirfGlo(11, 50 + .NrRRA))
                    .QTMESES12 = IIf(vtDirfAux(12, 50 + .NrRRA), vtDirfAux(12, 50 + .NrRRA), vtDirfGlo(12, 50 + .NrRRA))
                    .QTMESES13 = IIf(vtDirfAux(13, 50 + .NrRRA), vtDirfAux(13, 50 + .NrRRA), vtDirfGlo(13, 50 + .NrRRA))
                    .QTMESES14 = IIf(vtDirfAux(14, 50 + .NrRRA), vtDirfAux(14, 50 + .NrRRA), vtDirfGlo(14, 50 + .NrRRA))

                    ' Amounts are added, stored plus new. Example: a stored RTRT05 of 2,000.00
                    ' plus a new 500.00 is saved as 2,500.00.
                    .RTRT01 = vtDirfGlo(1, 60 + .NrRRA) + vtDirfAux(1, 60 + .NrRRA)
                    .RTRT02 = vtDirfGlo(2, 60 + .NrRRA) + vtDirfAux(2, 60 + .NrRRA)
                    .RTRT03 = vtDirfGlo(3, 60 + .NrRRA) + vtDirfAux(3, 60 + .NrRRA)
                    .RTRT04 = vtDirfGlo(4, 60 + .NrRRA) + vtDirfAux(4, 60 + .NrRRA)
                    .RTRT05 = vtDirfGlo(5, 60 + .NrRRA) + vtDirfAux(5, 60 + .NrRRA)
                    .RTRT06 = vtDirfGlo(6, 60 + .NrRRA) + vtDirfAux(6, 60 + .NrRRA)
                    .RTRT07 = vtDirfGlo(7, 60 + .NrRRA) + vtDirfAux(7, 60 + .NrRRA)
                    .RTRT08 = vtDirfGlo(8, 60 + .NrRRA) + vtDirfAux(8, 60 + .NrRRA)
                    .RTRT09 = vtDirfGlo(9, 60 + .NrRRA) + vtDirfAux(9, 60 + .NrRRA)
                    .RTRT10 = vtDirfGlo(10, 60 + .NrRRA) + vtDirfAux(10, 60 + .NrRRA)
                    .RTRT11 = vtDirfGlo(11, 60 + .NrRRA) + vtDirfAux(11, 60 + .NrRRA)
                    .RTRT12 = vtDirfGlo(12, 60 + .NrRRA) + vtDirfAux(12, 60 + .NrRRA)
                    .RTRT13 = vtDirfGlo(13, 60 + .NrRRA) + vtDirfAux(13, 60 + .NrRRA)
                    .RTRT14 = vtDirfGlo(14, 60 + .NrRRA) + vtDirfAux(14, 60 + .NrRRA)

                    ' RTPO in block 70 is summed as stored plus new, like RTRT.
                    .RTPO01 = vtDirfGlo(1, 70 + .NrRRA) + vtDirfAux(1, 70 + .NrRRA)
                    .RTPO02 = vtDirfGlo(2, 70 + .NrRRA) + vtDirfAux(2, 70 + .NrRRA)
                    .RTPO03 = vtDirfGlo(3, 70 + .NrRRA) + vtDirfAux(3, 70 + .NrRRA)
                    .RTPO04 = vtDirfGlo(4, 70 + .NrRRA) + vtDirfAux(4, 70 + .NrRRA)
                    .RTPO05 = vtDirfGlo(5, 70 + .NrRRA) + vtDirfAux(5, 70 + .NrRRA)
                    .RTPO06 = vtDirfGlo(6, 70 + .NrRRA) + vtDirfAux(6, 70 + .NrRRA)
                    .RTPO07 = vtDirfGlo(7, 70 + .NrRRA) + vtDirfAux(7, 70 + .NrRRA)
                    .RTPO08 = vtDirfGlo(8, 70 + .NrRRA) + vtDirfAux(8, 70 + .NrRRA)
                    .RTPO09 = vtDirfGlo(9, 70 + .NrRRA) + vtDirfAux(9, 70 + .NrRRA)
                    .RTPO10 = vtDirfGlo(10, 70 + .NrRRA) + vtDirfAux(10, 70 + .NrRRA)
                    .RTPO11 = vtDirfGlo(11, 70 + .NrRRA) + vtDirfAux(11, 70 + .NrRRA)
                    .RTPO12 = vtDirfGlo(12, 70 + .NrRRA) + vtDirfAux(12, 70 + .NrRRA)
                    .RTPO13 = vtDirfGlo(13, 70 + .NrRRA) + vtDirfAux(13, 70 + .NrRRA)
                    .RTPO14 = vtDirfGlo(14, 70 + .NrRRA) + vtDirfAux(14, 70 + .NrRRA)

                    ' RTPA14 built here is the entry's alimony total. It decides below whether
                    ' pension details are written for this slot, and it is what the dependents'
                    ' sums are checked against.
                    .RTPA01 = vtDirfGlo(1, 80 + .NrRRA) + vtDirfAux(1, 80 + .NrRRA)
                    .RTPA02 = vtDirfGlo(2, 80 + .NrRRA) + vtDirfAux(2, 80 + .NrRRA)
                    .RTPA03 = vtDirfGlo(3, 80 + .NrRRA) + vtDirfAux(3, 80 + .NrRRA)
                    .RTPA04 = vtDirfGlo(4, 80 + .NrRRA) + vtDirfAux(4, 80 + .NrRRA)
                    .RTPA05 = vtDirfGlo(5, 80 + .NrRRA) + vtDirfAux(5, 80 + .NrRRA)
                    .RTPA06 = vtDirfGlo(6, 80 + .NrRRA) + vtDirfAux(6, 80 + .NrRRA)
                    .RTPA07 = vtDirfGlo(7, 80 + .NrRRA) + vtDirfAux(7, 80 + .NrRRA)
                    .RTPA08 = vtDirfGlo(8, 80 + .NrRRA) + vtDirfAux(8, 80 + .NrRRA)
                    .RTPA09 = vtDirfGlo(9, 80 + .NrRRA) + vtDirfAux(9, 80 + .NrRRA)
                    .RTPA10 = vtDirfGlo(10, 80 + .NrRRA) + vtDirfAux(10, 80 + .NrRRA)
                    .RTPA11 = vtDirfGlo(11, 80 + .NrRRA) + vtDirfAux(11, 80 + .NrRRA)
                    .RTPA12 = vtDirfGlo(12, 80 + .NrRRA) + vtDirfAux(12, 80 + .NrRRA)
                    .RTPA13 = vtDirfGlo(13, 80 + .NrRRA) + vtDirfAux(13, 80 + .NrRRA)
                    .RTPA14 = vtDirfGlo(14, 80 + .NrRRA) + vtDirfAux(14, 80 + .NrRRA)

                    ' RTIRF in block 90 is summed the same way.
                    .RTIRF01 = vtDirfGlo(1, 90 + .NrRRA) + vtDirfAux(1, 90 + .NrRRA)
                    .RTIRF02 = vtDirfGlo(2, 90 + .NrRRA) + vtDirfAux(2, 90 + .NrRRA)
                    .RTIRF03 = vtDirfGlo(3, 90 + .NrRRA) + vtDirfAux(3, 90 + .NrRRA)
                    .RTIRF04 = vtDirfGlo(4, 90 + .NrRRA) + vtDirfAux(4, 90 + .NrRRA)
                    .RTIRF05 = vtDirfGlo(5, 90 + .NrRRA) + vtDirfAux(5, 90 + .NrRRA)
                    .RTIRF06 = vtDirfGlo(6, 90 + .NrRRA) + vtDirfAux(6, 90 + .NrRRA)
                    .RTIRF07 = vtDirfGlo(7, 90 + .NrRRA) + vtDirfAux(7, 90 + .NrRRA)
                    .RTIRF08 = vtDirfGlo(8, 90 + .NrRRA) + vtDirfAux(8, 90 + .NrRRA)
                    .RTIRF09 = vtDirfGlo(9, 90 + .NrRRA) + vtDirfAux(9, 90 + .NrRRA)
                    .RTIRF10 = vtDirfGlo(10, 90 + .NrRRA) + vtDirfAux(10, 90 + .NrRRA)
                    .RTIRF11 = vtDirfGlo(11, 90 + .NrRRA) + vtDirfAux(11, 90 + .NrRRA)
                    .RTIRF12 = vtDirfGlo(12, 90 + .NrRRA) + vtDirfAux(12, 90 + .NrRRA)
                    .RTIRF13 = vtDirfGlo(13, 90 + .NrRRA) + vtDirfAux(13, 90 + .NrRRA)
                    .RTIRF14 = vtDirfGlo(14, 90 + .NrRRA) + vtDirfAux(14, 90 + .NrRRA)

                    ' RIMOG in block 100 and DAJUD in block 110 follow the same stored-plus-new
                    ' rule.
                    .RIMOG01 = vtDirfGlo(1, 100 + .NrRRA) + vtDirfAux(1, 100 + .NrRRA)
                    .RIMOG02 = vtDirfGlo(2, 100 + .NrRRA) + vtDirfAux(2, 100 + .NrRRA)
                    .RIMOG03 = vtDirfGlo(3, 100 + .NrRRA) + vtDirfAux(3, 100 + .NrRRA)
                    .RIMOG04 = vtDirfGlo(4, 100 + .NrRRA) + vtDirfAux(4, 100 + .NrRRA)
                    .RIMOG05 = vtDirfGlo(5, 100 + .NrRRA) + vtDirfAux(5, 100 + .NrRRA)
                    .RIMOG06 = vtDirfGlo(6, 100 + .NrRRA) + vtDirfAux(6, 100 + .NrRRA)
                    .RIMOG07 = vtDirfGlo(7, 100 + .NrRRA) + vtDirfAux(7, 100 + .NrRRA)
                    .RIMOG08 = vtDirfGlo(8, 100 + .NrRRA) + vtDirfAux(8, 100 + .NrRRA)
                    .RIMOG09 = vtDirfGlo(9, 100 + .NrRRA) + vtDirfAux(9, 100 + .NrRRA)
                    .RIMOG10 = vtDirfGlo(10, 100 + .NrRRA) + vtDirfAux(10, 100 + .NrRRA)
                    .RIMOG11 = vtDirfGlo(11, 100 + .NrRRA) + vtDirfAux(11, 100 + .NrRRA)
                    .RIMOG12 = vtDirfGlo(12, 100 + .NrRRA) + vtDirfAux(12, 100 + .NrRRA)
                    .RIMOG13 = vtDirfGlo(13, 100 + .NrRRA) + vtDirfAux(13, 100 + .NrRRA)
                    .RIMOG14 = vtDirfGlo(14, 100 + .NrRRA) + vtDirfAux(14, 100 + .NrRRA)

                    .DAJUD01 = vtDirfGlo(1, 110 + .NrRRA) + vtDirfAux(1, 110 + .NrRRA)
                    .DAJUD02 = vtDirfGlo(2, 110 + .NrRRA) + vtDirfAux(2, 110 + .NrRRA)
                    .DAJUD03 = vtDirfGlo(3, 110 + .NrRRA) + vtDirfAux(3, 110 + .NrRRA)
                    .DAJUD04 = vtDirfGlo(4, 110 + .NrRRA) + vtDirfAux(4, 110 + .NrRRA)
                    .DAJUD05 = vtDirfGlo(5, 110 + .NrRRA) + vtDirfAux(5, 110 + .NrRRA)
                    .DAJUD06 = vtDirfGlo(6, 110 + .NrRRA) + vtDirfAux(6, 110 + .NrRRA)
                    .DAJUD07 = vtDirfGlo(7, 110 + .NrRRA) + vtDirfAux(7, 110 + .NrRRA)
                    .DAJUD08 = vtDirfGlo(8, 110 + .NrRRA) + vtDirfAux(8, 110 + .NrRRA)
                    .DAJUD09 = vtDirfGlo(9, 110 + .NrRRA) + vtDirfAux(9, 110 + .NrRRA)
                    .DAJUD10 = vtDirfGlo(10, 110 + .NrRRA) + vtDirfAux(10, 110 + .NrRRA)
                    .DAJUD11 = vtDirfGlo(11, 110 + .NrRRA) + vtDirfAux(11, 110 + .NrRRA)
                    .DAJUD12 = vtDirfGlo(12, 110 + .NrRRA) + vtDirfAux(12, 110 + .NrRRA)
                    .DAJUD13 = vtDirfGlo(13, 110 + .NrRRA) + vtDirfAux(13, 110 + .NrRRA)
                    .DAJUD14 = vtDirfGlo(14, 110 + .NrRRA) + vtDirfAux(14, 110 + .NrRRA)
                    ' The entry is saved before any pension detail for it, so an early return
                    ' below still leaves this slot written.
                    vReserv = .BuscaChave()
                    .Salva(1)

                    '----------------------------------Pensão Alimentícia (RRA)
                    If .RTPA14 Then
                        ' The count and list are queried again for each slot with alimony, and
                        ' they return the same dependents each time.
                        nNroDep = 0
                        Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & CStr(codPesAnt)
                        Sql = Sql & " AND depBenefPenJudic = 1"
                        rs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                        ' The count is converted the same way as in the salary section.
                        nNroDep = 0 & rs.Fields("c").Value
                        rs.Close()
                        Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & CStr(codPesAnt)
                        Sql = Sql & " AND depBenefPenJudic = 1"
                        Sql = Sql + " ORDER BY depNroDepend ASC"
                        rs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                        ' The stored RRA entries were all deleted in the read loop, so the slots
                        ' after this one are still written when no dependent is found here.
                        If rs.EOF Then
                            ' Unlike the salary and PLR sections, a missing dependent here does
                            ' not end the call. rs is closed and Continue For moves on to the next
                            ' slot.
                            vReserv = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
                            rs.Close()
                            Continue For
                        End If
                        ' The sum restarts for each slot, so each entry is checked against its own
                        ' dependents only.
                        nPensaoSalario = 0
                        Do While Not rs.EOF
                            If IsDBNull(rs.Fields("depIdDep1").Value) Then
                                iIdSubGrupo = 0
                            Else
                                iIdSubGrupo = rs.Fields("depIdDep1").Value
                            End If
                            ' The same subgroup rule applies as in the salary and PLR sections.
                            If nNroDep > 1 And iIdSubGrupo = 0 Then
                                vReserv = fGravaOccorDepPAlim("Há dependente para pensão sobre RRA sem indicação de subgrupo. Nro. Dep.: " & rs.Fields("depNroDepend").Value)
                                ' Returning here also skips the RRA slots after the current one.
                                rs.Close()
                                Return True
                            End If
                            'insere dependente
                            With oDrfDet
                                ' There is no lookup or delete before this insert. The type-3
                                ' details were removed in the read loop, so each dependent is
                                ' simply written.
                                .CodEmpresa = sCodEmp
                                .NroFilial = filialAnt
                                .CodRetencao = "1889"
                                .TipoPessoa = pTpPess
                                .Identificacao = identifAnt
                                .TpDet = 3
                                ' NrRRA ties each type-3 detail to its RRA entry. The same
                                ' dependent therefore gets one detail per entry that has pension.
                                .NrRRA = oDrfRRA.NrRRA
                                ' NrOcr is the dependent number, so each entry holds one detail
                                ' per dependent.
                                .NrOcr = rs.Fields("depNroDepend").Value
                                .CodPessoa = codPesAnt
                                .NomeBenef = nomeAnt
                                .NroMatrExterno = matrExtAnt
                                .DepCPF = "" & rs.Fields("depCPFNumeroDigito").Value
                                .NomeBenef = "" & rs.Fields("depNomeDepend").Value
                                .DepDtNascto = "" & rs.Fields("depDataNascDep").Value
                                .DepRelacao = CR77Lib.oModObj.CR_f77RelDependDIRF(rs.Fields("depCodPessoa").Value, rs.Fields("depNroDepend").Value)
                                If nNroDep = 1 Then
                                    ' With one beneficiary the detail copies the entry's own RTPA
                                    ' values. Example: an entry RTPA14 of 2,000.00 gives a detail
                                    ' RTPA14 of 2,000.00, and the check then matches.
                                    .RTPA01 = oDrfRRA.RTPA01
                                    .RTPA02 = oDrfRRA.RTPA02
                                    .RTPA03 = oDrfRRA.RTPA03
                                    .RTPA04 = oDrfRRA.RTPA04
                                    .RTPA05 = oDrfRRA.RTPA05
                                    .RTPA06 = oDrfRRA.RTPA06
                                    .RTPA07 = oDrfRRA.RTPA07
                                    .RTPA08 = oDrfRRA.RTPA08
                                    .RTPA09 = oDrfRRA.RTPA09
                                    .RTPA10 = oDrfRRA.RTPA10
                                    .RTPA11 = oDrfRRA.RTPA11
                                    .RTPA12 = oDrfRRA.RTPA12
                                    .RTPA13 = oDrfRRA.RTPA13
                                    .RTPA14 = oDrfRRA.RTPA14
                                    nPensaoSalario = nPensaoSalario + oDrfRRA.RTPA14
                                Else
                                    ' sMoveDepPaRRADef sets the split when there are several
                                    ' beneficiaries. The RTPA14 it leaves on oDrfDet feeds the
                                    ' check.
                                    sMoveDepPaRRADef()
                                    nPensaoSalario = nPensaoSalario + oDrfDet.RTPA14
                                End If
                                vReserv = .BuscaChave()
                                ' Each detail is saved inside the dependent loop, before MoveNext.
                                .Salva(1)
                            End With
                            rs.MoveNext()
                        Loop
                        ' The list is closed before the total check, as in the other sections.
                        rs.Close()
                        ' This is inside With oDrfRRA, so the entry's RTPA14 is compared with the
                        ' sum of its dependents. A mismatch adds an occurrence that carries the
                        ' RRA number and does not stop the loop.
                        If .RTPA14 <> nPensaoSalario Then
                            ' The RRA number in the message lets the occurrence be matched to its
                            ' entry.
                            vReserv = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia RRA por dependente não confere com o valor total assinalado RRA Nro.: " & CStr(oDrfRRA.NrRRA))
                        End If
                    End If
                End If
            Next i
        End With
        ' This is reached after all ten slots. Every occurrence recorded along the way still ends
        ' with True here.
        Return True
' Any runtime error in this function lands here. Records saved before the error are not rolled
' back, so a failed call can leave some sections rewritten and others not.
L0:
        ' NROLINHAERRO is set from Erl() before the error is passed on to CR_TrataErros.
        NROLINHAERRO = Erl()
        ' The message reads oDrf and not poDrfDig, because poDrfDig is Nothing once the EPP
        ' section has finished.
        CR77Lib.oErr.CR_TrataErros(Err().Number, Err().Description, 0, "Gravação do Reg. da DIRF - Filial: " & CStr(oDrf.NroFilial) & " Matr.: " & oDrf.NroMatrExterno)
        ' False is the only result that marks a failed write. Early stops for pension problems
        ' return True.
        Return False

    End Function

End Class
