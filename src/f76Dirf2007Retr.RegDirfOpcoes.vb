' Merges one beneficiary's yearly withholding figures with any record already stored under the
' same key, and also enforces rules between option checkboxes on the form. fGravaRegDirf fills the
' key fields of oDrf and looks up the stored record. If it finds one, it copies that record's
' seven groups of 14 values into vtDirfAux and deletes it. It then writes a single new record
' whose values combine vtDirfGlo with vtDirfAux. Before the call, the form-level fields (sCodEmp,
' filialAnt, codRetAnt, identifAnt, codPesAnt, nomeAnt, matrExtAnt) and vtDirfGlo must already
' hold the current beneficiary's data.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VBRUN
Imports CR77Lib

Partial Friend Class f76Dirf2007Retr
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns True only after Salva completes. Any error goes to TrataErro, which reports it and
    ''' exits. The function result is then never assigned, so it stays at the Boolean default of
    ''' False. A pTpPess of 1 changes only the identification key: "123" is stored as "000123".
    ''' </summary>
    Public Function fGravaRegDirf(ByVal pTpPess As Short) As Boolean

        ' Errors raised inside oDrf's lookup, delete or save calls all land here. So a failure
        ' after Exclui has removed the old record still returns False without writing the merged
        ' record.
        On Error GoTo TrataErro

        Dim pasta As Short
        Dim sum14 As Double

        ' These key fields, with the identification chosen below, are what MontaSet uses to find
        ' the existing record.
        With oDrf
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = codRetAnt
            If pTpPess = 1 Then
                .Identificacao = "000" & identifAnt
            Else
                .Identificacao = identifAnt
            End If
            ' TotalSet is cleared before MontaSet opens the set. A Retorno of 0 is then taken as a
            ' stored record found for this key.
            .TotalSet = False
            .MontaSet()
            ' Each row index 1 to 14 matches a suffix 01 to 14 on oDrf's properties. Each column 1
            ' to 7 is one group: Rend, Ded, IR, DedDp, DedPrevOfic, DedPensaoAl, DedPrevPriv.
            ' vtDirfGlo uses the same layout, so the sums below pair matching cells.
            If .Retorno = 0 Then
                vtDirfAux(1, 1) = .Rend01
                vtDirfAux(2, 1) = .Rend02
                vtDirfAux(3, 1) = .Rend03
                vtDirfAux(4, 1) = .Rend04
                vtDirfAux(5, 1) = .Rend05
                vtDirfAux(6, 1) = .Rend06
                vtDirfAux(7, 1) = .Rend07
                vtDirfAux(8, 1) = .Rend08
                vtDirfAux(9, 1) = .Rend09
                vtDirfAux(10, 1) = .Rend10
                vtDirfAux(11, 1) = .Rend11
                vtDirfAux(12, 1) = .Rend12
                vtDirfAux(13, 1) = .Rend13
                vtDirfAux(14, 1) = .Rend14

                vtDirfAux(1, 2) = .Ded01
                vtDirfAux(2, 2) = .Ded02
                vtDirfAux(3, 2) = .Ded03
                vtDirfAux(4, 2) = .Ded04
                vtDirfAux(5, 2) = .Ded05
                vtDirfAux(6, 2) = .Ded06
                vtDirfAux(7, 2) = .Ded07
                vtDirfAux(8, 2) = .Ded08
                vtDirfAux(9, 2) = .Ded09
                vtDirfAux(10, 2) = .Ded10
                vtDirfAux(11, 2) = .Ded11
                vtDirfAux(12, 2) = .Ded12
                vtDirfAux(13, 2) = .Ded13
                vtDirfAux(14, 2) = .Ded14

                vtDirfAux(1, 3) = .IR01
                vtDirfAux(2, 3) = .IR02
                vtDirfAux(3, 3) = .IR03
                vtDirfAux(4, 3) = .IR04
                vtDirfAux(5, 3) = .IR05
                vtDirfAux(6, 3) = .IR06
                vtDirfAux(7, 3) = .IR07
                vtDirfAux(8, 3) = .IR08
                vtDirfAux(9, 3) = .IR09
                vtDirfAux(10, 3) = .IR10
                vtDirfAux(11, 3) = .IR11
                vtDirfAux(12, 3) = .IR12
                vtDirfAux(13, 3) = .IR13
                vtDirfAux(14, 3) = .IR14

                vtDirfAux(1, 4) = .DedDp01
                vtDirfAux(2, 4) = .DedDp02
                vtDirfAux(3, 4) = .DedDp03
                vtDirfAux(4, 4) = .DedDp04
                vtDirfAux(5, 4) = .DedDp05
                vtDirfAux(6, 4) = .DedDp06
                vtDirfAux(7, 4) = .DedDp07
                vtDirfAux(8, 4) = .DedDp08
                vtDirfAux(9, 4) = .DedDp09
                vtDirfAux(10, 4) = .DedDp10
                vtDirfAux(11, 4) = .DedDp11
                vtDirfAux(12, 4) = .DedDp12
                vtDirfAux(13, 4) = .DedDp13
                vtDirfAux(14, 4) = .DedDp14

                vtDirfAux(1, 5) = .DedPrevOfic01
                vtDirfAux(2, 5) = .DedPrevOfic02
                vtDirfAux(3, 5) = .DedPrevOfic03
                vtDirfAux(4, 5) = .DedPrevOfic04
                vtDirfAux(5, 5) = .DedPrevOfic05
                vtDirfAux(6, 5) = .DedPrevOfic06
                vtDirfAux(7, 5) = .DedPrevOfic07
                vtDirfAux(8, 5) = .DedPrevOfic08
                vtDirfAux(9, 5) = .DedPrevOfic09
                vtDirfAux(10, 5) = .DedPrevOfic10
                vtDirfAux(11, 5) = .DedPrevOfic11
                vtDirfAux(12, 5) = .DedPrevOfic12
                vtDirfAux(13, 5) = .DedPrevOfic13
                vtDirfAux(14, 5) = .DedPrevOfic14

                vtDirfAux(1, 6) = .DedPensaoAl01
                vtDirfAux(2, 6) = .DedPensaoAl02
                vtDirfAux(3, 6) = .DedPensaoAl03
                vtDirfAux(4, 6) = .DedPensaoAl04
                vtDirfAux(5, 6) = .DedPensaoAl05
                vtDirfAux(6, 6) = .DedPensaoAl06
                vtDirfAux(7, 6) = .DedPensaoAl07
                vtDirfAux(8, 6) = .DedPensaoAl08
                vtDirfAux(9, 6) = .DedPensaoAl09
                vtDirfAux(10, 6) = .DedPensaoAl10
                vtDirfAux(11, 6) = .DedPensaoAl11
                vtDirfAux(12, 6) = .DedPensaoAl12
                vtDirfAux(13, 6) = .DedPensaoAl13
                vtDirfAux(14, 6) = .DedPensaoAl14

                vtDirfAux(1, 7) = .DedPrevPriv01
                vtDirfAux(2, 7) = .DedPrevPriv02
                vtDirfAux(3, 7) = .DedPrevPriv03
                vtDirfAux(4, 7) = .DedPrevPriv04
                vtDirfAux(5, 7) = .DedPrevPriv05
                vtDirfAux(6, 7) = .DedPrevPriv06
                vtDirfAux(7, 7) = .DedPrevPriv07
                vtDirfAux(8, 7) = .DedPrevPriv08
                vtDirfAux(9, 7) = .DedPrevPriv09
                vtDirfAux(10, 7) = .DedPrevPriv10
                vtDirfAux(11, 7) = .DedPrevPriv11
                vtDirfAux(12, 7) = .DedPrevPriv12
                vtDirfAux(13, 7) = .DedPrevPriv13
                vtDirfAux(14, 7) = .DedPrevPriv14

                ' The set is closed before Exclui(1) deletes the stored record. The merged record
                ' written by Salva then replaces it instead of sitting beside it under the same
                ' key.
                .FechaSetDirf()
                .Exclui(1)
            End If
            ' The key is filled again and the descriptive fields are added for the record about to
            ' be saved. The identification must follow the same "000" rule as the lookup, or the
            ' new record would land under a different key from the one just deleted.
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = codRetAnt
            .TipoPessoa = pTpPess
            If pTpPess = 1 Then
                .Identificacao = "000" & identifAnt
            Else
                .Identificacao = identifAnt
            End If
            .CodPessoa = codPesAnt
            .NomeBenef = nomeAnt
            .NroMatrExterno = matrExtAnt

            ' Rend, Ded and IR accumulate. Each slot is the new amount plus the stored one, so a
            ' vtDirfGlo of 100 and a stored 250 give 350. Calling this twice with the same
            ' vtDirfGlo adds it twice.
            .Rend01 = vtDirfGlo(1, 1) + vtDirfAux(1, 1)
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

            ' DedDp slots 1 to 13 do not add up. A nonzero vtDirfGlo value replaces the stored
            ' one, and only a zero falls back to it. For example, 200 new and 150 stored gives
            ' 200, while 0 new and 150 stored gives 150.
            .DedDp01 = If(vtDirfGlo(1, 4) <> 0, vtDirfGlo(1, 4), vtDirfAux(1, 4))
            .DedDp02 = If(vtDirfGlo(2, 4) <> 0, vtDirfGlo(2, 4), vtDirfAux(2, 4))
            .DedDp03 = If(vtDirfGlo(3, 4) <> 0, vtDirfGlo(3, 4), vtDirfAux(3, 4))
            .DedDp04 = If(vtDirfGlo(4, 4) <> 0, vtDirfGlo(4, 4), vtDirfAux(4, 4))
            .DedDp05 = If(vtDirfGlo(5, 4) <> 0, vtDirfGlo(5, 4), vtDirfAux(5, 4))
            .DedDp06 = If(vtDirfGlo(6, 4) <> 0, vtDirfGlo(6, 4), vtDirfAux(6, 4))
            .DedDp07 = If(vtDirfGlo(7, 4) <> 0, vtDirfGlo(7, 4), vtDirfAux(7, 4))
            .DedDp08 = If(vtDirfGlo(8, 4) <> 0, vtDirfGlo(8, 4), vtDirfAux(8, 4))
            .DedDp09 = If(vtDirfGlo(9, 4) <> 0, vtDirfGlo(9, 4), vtDirfAux(9, 4))
            .DedDp10 = If(vtDirfGlo(10, 4) <> 0, vtDirfGlo(10, 4), vtDirfAux(10, 4))
            .DedDp11 = If(vtDirfGlo(11, 4) <> 0, vtDirfGlo(11, 4), vtDirfAux(11, 4))
            .DedDp12 = If(vtDirfGlo(12, 4) <> 0, vtDirfGlo(12, 4), vtDirfAux(12, 4))
            .DedDp13 = If(vtDirfGlo(13, 4) <> 0, vtDirfGlo(13, 4), vtDirfAux(13, 4))
            ' DedDp14 ignores row 14 of both arrays. It is rebuilt as the total of the thirteen
            ' values chosen above. If slot 1 resolves to 100, slot 2 to 50 and the rest to 0, then
            ' DedDp14 is 150.
            sum14 = 0
            For pasta = 1 To 13
                sum14 = sum14 + If(vtDirfGlo(pasta, 4) <> 0, vtDirfGlo(pasta, 4), vtDirfAux(pasta, 4))
            Next
            .DedDp14 = sum14

            ' DedPrevOfic, DedPensaoAl and DedPrevPriv go back to summing new and stored values.
            ' Their slot 14 is the sum of both arrays' row 14, not a total of slots 1 to 13.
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

            ' The result of BuscaChave is not used. The call still runs before Salva.
            If .BuscaChave() Then
            End If

            ' Salva(1) writes the record built above. Its failure is caught by TrataErro like
            ' every other step.
            Call .Salva(1)
        End With

        ' Reached only when no step above raised an error.
        fGravaRegDirf = True
        Exit Function

TrataErro:
        ' The message identifies the failing record by the branch and matriculation held in oDrf
        ' at the moment of the error. If the error came before those properties were set in this
        ' call, they still hold the previous beneficiary's values.
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & oDrf.NroFilial & " Matr.: " & oDrf.NroMatrExterno)
        Exit Function


    End Function

    ''' <summary>
    ''' The global option and the unified processing option cannot both be checked. Checking this
    ''' box while chkProcUnif is already checked shows message 561 and unchecks it again.
    ''' </summary>
    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = CheckBoxConstants.vbChecked Then
            If chkProcUnif.Value = CheckBoxConstants.vbChecked Then
                Call oErr.CR_Msg(561, 16, "Crítica")
                chkGlobal.Value = CheckBoxConstants.vbUnchecked
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of chkGlobal_Click. Checking unified processing while the global option is on shows
    ''' the same message 561 and undoes this click, so whichever box was checked first stays on.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = CheckBoxConstants.vbChecked Then
            If chkGlobal.Value = CheckBoxConstants.vbChecked Then
                Call oErr.CR_Msg(561, 16, "Crítica")
                chkProcUnif.Value = CheckBoxConstants.vbUnchecked
            End If
        End If
    End Sub

    ''' <summary>
    ''' chkLimDed is only meaningful while chkSubDD is checked. Unchecking chkSubDD also clears
    ''' chkLimDed before disabling it, so a disabled box never stays checked. Checking chkSubDD
    ''' again re-enables chkLimDed but leaves it unchecked.
    ''' </summary>
    Private Sub chkSubDD_Click() Handles chkSubDD.Click
        If chkSubDD.Value = CheckBoxConstants.vbUnchecked Then
            chkLimDed.Value = CheckBoxConstants.vbUnchecked
            chkLimDed.Enabled = False
        Else
            chkLimDed.Enabled = True
        End If
    End Sub

End Class
