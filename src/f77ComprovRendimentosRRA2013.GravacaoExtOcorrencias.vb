' Builds the income-statement records for one beneficiary at a time from the record currently open
' in dsethea, and logs invalid-CPF occurrences. fGravaCprExt is called once per source record.
' While filial, retention code and CPF stay the same, it adds the per-record grid vtCprRd into the
' running grid vtCprGlo. When that key changes, it writes vtCprGlo to the database through
' oCRndPago, one row per subgroup listed in GRUPAMENTO, and starts a new accumulation. Both
' methods share form-level state: the *Ant key fields, the two grids, the per-month markers and
' the deduction totals.
Imports CRLib80

Partial Class f77ComprovRendimentosRRA2013
  Inherits VBLibrary.VB6Form

  ''' <summary>
  ''' Returns 0 on success and -1 on a failed save or an unhandled error. pPtGrv = 0 means a normal
  ''' per-record call; any other value forces the write step, and 1 also stops before the next
  ''' record is loaded, so a last call with 1 flushes the final beneficiary.
  ''' </summary>
  Private Function fGravaCprExt(ByRef pPtGrv As Short) As Short

    Dim vPt As Short
    Dim vPtLin As Short
    Dim vPtCol As Short
    Dim sSelect As String = ""
    Dim vlValorAnt As Double
    Dim vlDedDepAnt As Double
    Dim vNomeFil As String = ""
    On Error GoTo TrataErro

    ' Only a normal call may merge into the running totals; a forced call always goes straight to
    ' the write step.
    If pPtGrv = 0 Then

      ' A null or blank CPF becomes "", so it compares equal to an empty cpfAnt.
      If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
        cpfAtu = ""
      Else
        cpfAtu = dsethea.Fields("behCPF").Value
      End If

      ' With chkUnifCompr checked, a change of filial alone does not start a new statement;
      ' retention code and CPF must still match.
      If dsethea.Fields("behNroFilial").Value = filialAnt OrElse chkUnifCompr.Value = 1 Then
        If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
          If cpfAtu = cpfAnt Then
            ' Rows 4 to 8 and columns 1 to 120 of both grids hold the statement fields, addressed
            ' the same way as subgroup codes (row = hundreds digit).
            For vPtLin = 4 To 8
              For vPtCol = 1 To 120
                vtCprGlo(vPtLin, vPtCol) = vtCprGlo(vPtLin, vPtCol) + vtCprRd(vPtLin, vPtCol)
              Next vPtCol
            Next vPtLin

            ' Moves part of the income into field (5,7) only for the 2004 reference year,
            ' retention 0561 and months 8 to 12. Each of salary, vacation and PL moves at most 100
            ' per month. For example, RendSal = 60 with chkLimDed checked moves 60; with it
            ' unchecked it moves 100.
            If chkSubDD.Value = 1 And CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
              If iMesBE >= 8 And iMesBE <= 12 Then
                If vtCprRd(4, 1) > 0 And RendSal > 0 Then
                  ' The mesAnt*DD markers hold the last month already reduced, so several records
                  ' in the same month reduce only once.
                  If Not iMesBE = mesAntSalDD Then
                    If RendSal < 100 AndAlso chkLimDed.Value = 1 Then
                      vRedExt = RendSal
                    Else
                      vRedExt = 100
                    End If
                    vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
                    vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
                    mesAntSalDD = iMesBE
                  End If
                End If

                If vtCprRd(4, 1) > 0 And RendFer > 0 Then
                  If Not iMesBE = mesAntFerDD Then
                    If RendFer < 100 AndAlso chkLimDed.Value = 1 Then
                      vRedExt = RendFer
                    Else
                      vRedExt = 100
                    End If
                    vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
                    vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
                    mesAntFerDD = iMesBE
                  End If
                End If

                If vtCprRd(4, 1) > 0 And RendPL > 0 Then
                  If Not iMesBE = mesAntPLDD Then
                    If RendPL < 100 AndAlso chkLimDed.Value = 1 Then
                      vRedExt = RendPL
                    Else
                      vRedExt = 100
                    End If
                    vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
                    vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
                    mesAntPLDD = iMesBE
                  End If
                End If
              End If
            End If

            ' The monthly deduction total goes into (4,5) once per month, guarded by mesAnt, even
            ' when a month has several records.
            If vtCprRd(4, 1) > 0 And vlTotDed <> 0 Then
              If Not iMesBE = mesAnt Then
                vtCprGlo(4, 5) = vtCprGlo(4, 5) + vlTotDed
                mesAnt = iMesBE
              End If
            End If
            ' Only the latest nonzero deduction totals are kept in vlDepend/vlDependPL; they are
            ' taken off the grid and stored as DedDep when the statement is written.
            If vtCprRd(6, 1) > 0 And vlTotDed <> 0 Then vlDepend = vlTotDed
            If vtCprRd(7, 2) > 0 And vlTotDedPL <> 0 Then vlDependPL = vlTotDedPL

            If chkSubDD.Value = 1 And CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
              If iMesBE >= 8 And iMesBE <= 12 Then
                ' The 13th-salary reduction happens once per beneficiary: mes13SalDD stays nonzero
                ' until the CPF changes.
                If mes13SalDD = 0 Then
                  If vtCprRd(6, 1) + Ded13S > 0 Then
                    If vtCprRd(6, 1) + Ded13S < 100 AndAlso chkLimDed.Value = 1 Then
                      vRedExt = vtCprRd(6, 1) + Ded13S
                    Else
                      vRedExt = 100
                    End If
                    vtCprGlo(6, 1) = vtCprGlo(6, 1) - vRedExt
                    vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
                    mes13SalDD = iMesBE
                  End If
                End If
              End If
            End If

            ' Per-record buffers are cleared so the next record's values are not added twice.
            For vPtLin = 4 To 8
              For vPtCol = 1 To 120
                vtCprRd(vPtLin, vPtCol) = 0
              Next vPtCol
            Next vPtLin
            vlTotDed = 0
            vlTotDedPL = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0
            Ded13S = 0
            fGravaCprExt = 0
            Exit Function
          End If
        End If
      End If
    End If
    ' From here the key has changed or the write was forced, so the monthly deduction guard
    ' restarts.
    mesAnt = 0

    ' The per-category markers reset only on a new CPF, so a filial or retention change for the
    ' same person keeps its monthly limits.
    If Not cpfAtu = cpfAnt Then
      mesAntSalDD = 0
      mesAntFerDD = 0
      mesAntPLDD = 0
      mes13SalDD = 0
    End If

    ' The dependent deductions are removed from the values written to subgroups 601, 703 and 702
    ' and saved in the DedDep column instead.
    vtCprGlo(6, 1) = vtCprGlo(6, 1) - vlDepend
    vtCprGlo(6, 3) = vtCprGlo(6, 3) - vlDependPL
    vtCprGlo(7, 2) = vtCprGlo(7, 2) - vlDependPL

    ' Nothing is written when the second coverage option is off, the first retention option is on
    ' and (4,6) is zero or negative.
    If Not opAbrang(2).Value AndAlso opIndRet(1).Value AndAlso vtCprGlo(4, 6) <= 0 Then
    Else
      ' An empty cpfAnt means nothing has been accumulated yet (the first record) or the
      ' beneficiary has no CPF, so no rows are written.
      If cpfAnt = "" Then GoTo FimGravaCpr

      ' With no positive value in (4,1), the related fields (4,2) to (4,6) are written as zero.
      If vtCprGlo(4, 1) <= 0 Then
        vtCprGlo(4, 2) = 0
        vtCprGlo(4, 3) = 0
        vtCprGlo(4, 4) = 0
        vtCprGlo(4, 5) = 0
        vtCprGlo(4, 6) = 0
      End If

      Dim vNrCp As Short = 0
      Dim vNrSg As Short = 0

      ' Quotes in the company code are doubled before being placed inside the SQL literal.
      sSelect = "SELECT * FROM GRUPAMENTO WHERE gsgCodEmpresa ='" & Replace(P_EmpRubrica, "'", "''") & "'"
      sSelect = sSelect & " AND gsgCodGrupo = " & vrCodGrupo
      sSelect = sSelect & " ORDER BY gsgCodSubGrupo"
      dsetgsg = HSIS.BDConexao.Execute(sSelect)

      While Not dsetgsg.EOF And Not dsetgsg.BOF
        ' Only subgroups 401 to 799 map onto the grid. The code is formatted to three digits and
        ' split: 601 gives "601", so row 6 and column 1; 702 gives row 7, column 2.
        If dsetgsg.Fields("gsgCodSubGrupo").Value > 400 And dsetgsg.Fields("gsgCodSubGrupo").Value < 800 Then
          If Not Trim(dsetgsg.Fields("gsgCodGrupamento").Value) = "999" Then
            vPtLin = Strings.Left(VBLibrary.VB6Methods.Format6(dsetgsg.Fields("gsgCodSubGrupo").Value, "000", 0, 0), 1)
            vPtCol = Strings.Right(VBLibrary.VB6Methods.Format6(dsetgsg.Fields("gsgCodSubGrupo").Value, "000", 0, 0), 2)

            ' Negative totals are stored as zero.
            If vtCprGlo(vPtLin, vPtCol) < 0 Then vtCprGlo(vPtLin, vPtCol) = 0

            ' Subgroups with grupamento "000" are written only when they have a value; the others
            ' are always written.
            If Not Trim(dsetgsg.Fields("gsgCodGrupamento").Value) = "000" Or Not vtCprGlo(vPtLin, vPtCol) = 0 Then
              ' vNrSg numbers the subgroups within one field (row) and restarts at 1 when the row
              ' changes, which depends on the ORDER BY.
              If vPtLin <> vNrCp Then
                vNrCp = vPtLin
                vNrSg = 0
              End If

              vlValorAnt = 0
              vlDedDepAnt = 0

              With oCRndPago
                .CodEmpresa = sCodEmp
                .NroFilial = filialAnt
                .CodRetencao = codRetAnt
                .CPF = cpfAnt
                .CodGrupo = vrCodGrupo
                .CodSubGrupo = dsetgsg.Fields("gsgCodSubGrupo").Value
                .MontaSet()

                ' If a row already exists for this key and subgroup, its amounts are kept and the
                ' row is deleted, so the new row carries the combined total.
                If .Retorno = 0 Then
                  vlValorAnt = oLib.CR_fFormataValor(.VALOR)
                  vlDedDepAnt = oLib.CR_fFormataValor(.DedDep)
                  .Exclui()
                End If

                .CodEmpresa = sCodEmp
                .NroFilial = filialAnt
                .CodRetencao = codRetAnt
                .CPF = cpfAnt
                .CodPessoa = codPesAnt
                .NomeBenef = nomeAnt
                .CodGrupo = vrCodGrupo
                vNrSg = vNrSg + 1
                .CodCampo = vNrCp
                .CodSubGrupo = dsetgsg.Fields("gsgCodSubGrupo").Value
                .NomeSubGrupo = dsetgsg.Fields("gsgDenomGrupamento").Value
                ' The old DedDep is added back into VALOR. For example, 500 accumulated now, old
                ' VALOR 300 and old DedDep 50 give 850.
                .VALOR = vtCprGlo(vPtLin, vPtCol) + vlValorAnt + vlDedDepAnt
                .NroSeqSGrupo = vNrSg
                ' Only subgroups 601 and 702 carry the dependent deduction; every other subgroup
                ' stores 0.
                If .CodSubGrupo = 601 Then
                  .DedDep = vlDepend
                ElseIf .CodSubGrupo = 702 Then
                  .DedDep = vlDependPL
                Else
                  .DedDep = 0
                End If

                ' The central filial is the current filial, the one chosen in cbFilialC, or one
                ' looked up through CR_fPesqPrFil. The lookup falls back to the current filial
                ' when its result is not numeric.
                If opIdFilial(0).Value Then
                  .NroFilialCentral = filialAnt
                ElseIf opIdFilial(1).Value Then
                  .NroFilialCentral = Val(cbFilialC.Text)
                Else
                  oModObj.CR_CodEmpresa = sCodEmp
                  vNomeFil = oModObj.CR_fPesqPrFil(filialAnt, 14)

                  If Not VBLibrary.VB6Methods.IsNumeric6(vNomeFil) Then
                    .NroFilialCentral = filialAnt
                  Else
                    .NroFilialCentral = Val(vNomeFil)
                  End If
                End If

                .Salva()
                ' Any nonzero Retorno counts as a failed save and stops the write at once with -1.
                If .Retorno Then
                  fGravaCprExt = -1
                  Exit Function
                End If
              End With
            End If
          End If
        End If

        dsetgsg.MoveNext()
        ' DoEvents keeps the form responsive while looping over the subgroups.
        VBLibrary.VB6Methods.DoEvents6()
      End While
    End If

FimGravaCpr:
    ' A forced final call ends here; the return value was never set, so it returns 0.
    If pPtGrv = 1 Then Exit Function

    ' The record that caused the break becomes the new current beneficiary.
    filialAnt = dsethea.Fields("behNroFilial").Value
    codRetAnt = dsethea.Fields("behCodRetencao").Value
    codPesAnt = dsethea.Fields("behCodBenefExt").Value
    nomeAnt = dsethea.Fields("behNomeBenef").Value

    If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
      cpfAnt = ""
    Else
      cpfAnt = dsethea.Fields("behCPF").Value
    End If
    cpfAtu = cpfAnt

    ' The running grid is zeroed and then seeded with the new record's values, so the new
    ' statement starts from this record alone.
    For vPtLin = 4 To 8
      For vPtCol = 1 To 120
        vtCprGlo(vPtLin, vPtCol) = 0
      Next vPtCol
    Next vPtLin
    vlDepend = 0
    vlDependPL = 0

    For vPtLin = 4 To 8
      For vPtCol = 1 To 120
        vtCprGlo(vPtLin, vPtCol) = vtCprGlo(vPtLin, vPtCol) + vtCprRd(vPtLin, vPtCol)
      Next vPtCol
    Next vPtLin

    ' The same 2004/0561 reductions and deduction handling as the merge branch, applied to the
    ' first record of the new key.
    If chkSubDD.Value = 1 And CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
      If iMesBE >= 8 And iMesBE <= 12 Then
        If vtCprRd(4, 1) > 0 And RendSal > 0 Then
          If Not iMesBE = mesAntSalDD Then
            If RendSal < 100 AndAlso chkLimDed.Value = 1 Then
              vRedExt = RendSal
            Else
              vRedExt = 100
            End If
            vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
            vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
            mesAntSalDD = iMesBE
          End If
        End If

        If vtCprRd(4, 1) > 0 And RendFer > 0 Then
          If Not iMesBE = mesAntFerDD Then
            If RendFer < 100 AndAlso chkLimDed.Value = 1 Then
              vRedExt = RendFer
            Else
              vRedExt = 100
            End If
            vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
            vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
            mesAntFerDD = iMesBE
          End If
        End If

        If vtCprRd(4, 1) > 0 And RendPL > 0 Then
          If Not iMesBE = mesAntPLDD Then
            If RendPL < 100 AndAlso chkLimDed.Value = 1 Then
              vRedExt = RendPL
            Else
              vRedExt = 100
            End If
            vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
            vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
            mesAntPLDD = iMesBE
          End If
        End If
      End If
    End If

    If vtCprRd(4, 1) > 0 And vlTotDed <> 0 Then
      If Not iMesBE = mesAnt Then
        vtCprGlo(4, 5) = vtCprGlo(4, 5) + vlTotDed
        mesAnt = iMesBE
      End If
    End If
    If vtCprRd(6, 1) > 0 And vlTotDed <> 0 Then vlDepend = vlTotDed
    If vtCprRd(7, 2) > 0 And vlTotDedPL <> 0 Then vlDependPL = vlTotDedPL

    If chkSubDD.Value = 1 And CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And txCdRetIR.Text = "0561" Then
      If iMesBE >= 8 And iMesBE <= 12 Then
        If mes13SalDD = 0 Then
          If vtCprRd(6, 1) + Ded13S > 0 Then
            If vtCprRd(6, 1) + Ded13S < 100 AndAlso chkLimDed.Value = 1 Then
              vRedExt = vtCprRd(6, 1) + Ded13S
            Else
              vRedExt = 100
            End If
            vtCprGlo(6, 1) = vtCprGlo(6, 1) - vRedExt
            vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
            mes13SalDD = iMesBE
          End If
        End If
      End If
    End If

    For vPtLin = 4 To 8
      For vPtCol = 1 To 120
        vtCprRd(vPtLin, vPtCol) = 0
      Next vPtCol
    Next vPtLin
    vlTotDed = 0
    vlTotDedPL = 0
    RendSal = 0
    RendFer = 0
    RendPL = 0
    Ded13S = 0
    fGravaCprExt = 0
SaiGravaCpr:
    Exit Function

TrataErro:
    ' Error 9 is the subscript-out-of-range error. Here it comes from a subgroup code whose row or
    ' column falls outside the grid, so the message asks for the subgroups to be checked.
    If Err.Number = 9 Then
      vPt = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Geração Comprovante Benef. Externos - Revise os Subgrupos")
    Else
      vPt = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Geração Comprovante Benef. Externos")
    End If
    ' A handler result of 4 retries the failing statement; 5 skips it. Any other value ends the
    ' method with -1.
    Select Case vPt
      Case 4
        Resume
      Case 5
        Resume Next
    End Select
    fGravaCprExt = -1
    Resume SaiGravaCpr

  End Function

  ''' <summary>
  ''' Records an invalid-CPF occurrence for the current dsethea record and sets lgOcorr. Returns 0
  ''' when recorded or already present, and -1 on a failed save or error.
  ''' </summary>
  Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

    On Error GoTo TrataErro

    With oCRndOcor
      If pTpOrg = 1 Then
        .CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
        .NroFilial = dsethea.Fields("fihNroFilial").Value
        .CodRetencao = dsethea.Fields("tppCodRetencao").Value
        .CodPessoa = dsethea.Fields("fihCodPessoa").Value
      Else
        .CodEmpresa = dsethea.Fields("behCodEmpresa").Value
        .NroFilial = dsethea.Fields("behNroFilial").Value
        .CodRetencao = dsethea.Fields("behCodRetencao").Value
        .CodPessoa = dsethea.Fields("behCodBenefExt").Value
      End If
      .MontaSet()
      ' A row found for this company, filial, retention and person means the occurrence was
      ' already logged, so no duplicate is saved.
      If .Retorno = 0 Then
        lgOcorr = 1
        fGravaOccor = 0
        Exit Function
      End If

      If pTpOrg = 1 Then
        .CodEmpresa = dsethea.Fields("fihCodEmpresa").Value
        .NroFilial = dsethea.Fields("fihNroFilial").Value
        .CodRetencao = dsethea.Fields("tppCodRetencao").Value
        .CodPessoa = dsethea.Fields("fihCodPessoa").Value
        .CodTipoPessoa = dsethea.Fields("fihTipoPessoa").Value
        .CodAgrupMatr = dsethea.Fields("fihCodAgrupMatr").Value
        .NroMatrExterno = dsethea.Fields("fihNroMatrExterno").Value
        .NomeBenef = dsethea.Fields("mteNomeExtenso").Value
        .CodEmpresaAtu = dsethea.Fields("MteCodEmpresa").Value
        .NroFilialAtu = dsethea.Fields("mteNroFilial").Value
        .CodTipoPessoaAtu = dsethea.Fields("pesTipoPessoa").Value
        .NroMatrExternoAtu = dsethea.Fields("mteNroMatrExterno").Value
        .Ocorrencia = "CPF Inválido - Colaborador"
      Else
        .CodEmpresa = dsethea.Fields("behCodEmpresa").Value
        .NroFilial = dsethea.Fields("behNroFilial").Value
        .CodRetencao = dsethea.Fields("behCodRetencao").Value
        .CodPessoa = dsethea.Fields("behCodBenefExt").Value
        ' External beneficiaries have no person type or matricula group, and their beneficiary
        ' code fills both matricula fields.
        .CodTipoPessoa = ""
        .CodAgrupMatr = ""
        .NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
        .NomeBenef = dsethea.Fields("behNomeBenef").Value
        .CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
        .NroFilialAtu = dsethea.Fields("behNroFilial").Value
        .CodTipoPessoaAtu = ""
        .NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value
        .Ocorrencia = "CPF Inválido - Benef.Externo"
      End If

      .Salva()
      If .Retorno Then
        fGravaOccor = -1
        Exit Function
      End If
    End With
    ' lgOcorr = 1 marks that at least one occurrence exists in this run.
    lgOcorr = 1
    fGravaOccor = 0
    Exit Function

SaiGravaOcor:
    Exit Function

TrataErro:
    ' On any error the handler is told, and the method returns -1 without retrying.
    oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Ocorrências Comprov. de Rendimentos")
    fGravaOccor = -1
    Resume SaiGravaOcor

  End Function

End Class
