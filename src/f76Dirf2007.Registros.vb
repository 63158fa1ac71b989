' Builds fixed-width DIRF file lines for the type-3 per-retention-code totals record and the
' all-"9" trailer, and writes them through one shared writer. Each builder fills a form-level text
' variable and then calls fGravaDirf with the record type, which prints that text to ArqMagto. The
' writer counts type-2 lines in vr_Tp2_Tot. fGeraReg3 puts that count into its record and then
' clears it, together with the vtDirf amount table, so a new group can start. fGravaOccor logs an
' invalid-CPF occurrence for the current dsethea row and sets lgOcorr. Every function returns 0 on
' success and -1 on failure, and errors go to CR_TrataErros, where result 4 retries the failing
' statement and 5 skips it.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods

Partial Friend Class f76Dirf2007
    Inherits VB6Form

    ''' <summary>
    ''' Writes one type-3 line from the amounts gathered in vtDirf and the type-2 count, then clears
    ''' both. It returns 0 on success, because a Short function that is never assigned returns 0. It
    ''' returns -1 when the write or the error handler fails.
    ''' </summary>
    Private Function fGeraReg3() As Short

        On Error GoTo L_ERR

        Dim lRc As Short
        Dim TpErro As Short
        Dim carga_1 As Short
        Dim carga_2 As Short

        ' The record is left out when opSitEst(2) is selected, or when opSitEst(3) is selected and
        ' the previous branch's vtSitEst entry is "E". In both cases control still falls through
        ' to the reset at TrataErrora.
        If opSitEst(2).Value Or (opSitEst(3).Value And vtSitEst(filial_ant) = "E") Then
        Else
            ' vrRegDisq and vrNrSeq advance only when a line is actually produced, so skipped
            ' groups leave no gaps in the sequence.
            vrRegDisq = vrRegDisq + 1

            vrNrSeq = vrNrSeq + 1
            RegDirf03.Dir03NumSeq.Value = Format6(vrNrSeq, "00000000")
            RegDirf03.Dir03Tipo.Value = "3"
            RegDirf03.Dir03Cgc.Value = Format6(cgcDecl, "00000000000000")
            RegDirf03.Dir03CodRet.Value = Format6(cdret_ant, "0000")
            ' Holds the number of type-2 lines written since the last reset, as counted by
            ' fGravaDirf.
            RegDirf03.Dir03TotReg02.Value = Format6(vr_Tp2_Tot, "00000000")
            RegDirf03.Dir03Fill02.Value = Space(67)
            ' Each amount becomes 15 digits with an implied two-place decimal. Taking the left 13
            ' and right 2 characters drops the single separator character whatever the locale
            ' uses. For example, 1234.5 formats as "0000000001234.50" and becomes
            ' "000000000123450".
            RegDirf03.Dir03Rend01.Value = VB.Left(Format6(vtDirf(1, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(1, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc01.Value = VB.Left(Format6(vtDirf(1, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(1, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF01.Value = VB.Left(Format6(vtDirf(1, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(1, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend02.Value = VB.Left(Format6(vtDirf(2, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(2, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc02.Value = VB.Left(Format6(vtDirf(2, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(2, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF02.Value = VB.Left(Format6(vtDirf(2, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(2, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend03.Value = VB.Left(Format6(vtDirf(3, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(3, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc03.Value = VB.Left(Format6(vtDirf(3, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(3, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF03.Value = VB.Left(Format6(vtDirf(3, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(3, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend04.Value = VB.Left(Format6(vtDirf(4, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(4, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc04.Value = VB.Left(Format6(vtDirf(4, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(4, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF04.Value = VB.Left(Format6(vtDirf(4, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(4, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend05.Value = VB.Left(Format6(vtDirf(5, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(5, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc05.Value = VB.Left(Format6(vtDirf(5, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(5, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF05.Value = VB.Left(Format6(vtDirf(5, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(5, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend06.Value = VB.Left(Format6(vtDirf(6, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(6, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc06.Value = VB.Left(Format6(vtDirf(6, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(6, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF06.Value = VB.Left(Format6(vtDirf(6, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(6, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend07.Value = VB.Left(Format6(vtDirf(7, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(7, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc07.Value = VB.Left(Format6(vtDirf(7, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(7, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF07.Value = VB.Left(Format6(vtDirf(7, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(7, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend08.Value = VB.Left(Format6(vtDirf(8, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(8, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc08.Value = VB.Left(Format6(vtDirf(8, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(8, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF08.Value = VB.Left(Format6(vtDirf(8, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(8, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend09.Value = VB.Left(Format6(vtDirf(9, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(9, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc09.Value = VB.Left(Format6(vtDirf(9, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(9, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF09.Value = VB.Left(Format6(vtDirf(9, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(9, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend10.Value = VB.Left(Format6(vtDirf(10, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(10, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc10.Value = VB.Left(Format6(vtDirf(10, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(10, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF10.Value = VB.Left(Format6(vtDirf(10, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(10, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend11.Value = VB.Left(Format6(vtDirf(11, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(11, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc11.Value = VB.Left(Format6(vtDirf(11, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(11, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF11.Value = VB.Left(Format6(vtDirf(11, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(11, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend12.Value = VB.Left(Format6(vtDirf(12, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(12, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc12.Value = VB.Left(Format6(vtDirf(12, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(12, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF12.Value = VB.Left(Format6(vtDirf(12, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(12, 3), "0000000000000.00"), 2)
            RegDirf03.Dir03Rend13.Value = VB.Left(Format6(vtDirf(13, 1), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(13, 1), "0000000000000.00"), 2)
            RegDirf03.Dir03Dedc13.Value = VB.Left(Format6(vtDirf(13, 2), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(13, 2), "0000000000000.00"), 2)
            RegDirf03.Dir03IRRF13.Value = VB.Left(Format6(vtDirf(13, 3), "0000000000000.00"), 13) & VB.Right(Format6(vtDirf(13, 3), "0000000000000.00"), 2)

            ' The widths add up to 8+1+14+4+8+67 for the header, 13 rows x 3 amounts x 15 = 585,
            ' then 42+1, giving 730. That matches the 730-character buffer in fGravaDirf and the
            ' trailer length.
            RegDirf03.Dir03Fill03.Value = Space(42)
            RegDirf03.Dir03Fill04.Value = "9"

            ' The concatenation order sets the file layout: month by month, income, then
            ' deduction, then withheld tax, for rows 1 to 13. Changing this order changes the
            ' column positions.
            RegDirf03Tx = RegDirf03.Dir03NumSeq.Value & RegDirf03.Dir03Tipo.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Cgc.Value & RegDirf03.Dir03CodRet.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03TotReg02.Value & RegDirf03.Dir03Fill02.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Rend01.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Dedc01.Value & RegDirf03.Dir03IRRF01.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Rend02.Value & RegDirf03.Dir03Dedc02.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03IRRF02.Value & RegDirf03.Dir03Rend03.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Dedc03.Value & RegDirf03.Dir03IRRF03.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Rend04.Value & RegDirf03.Dir03Dedc04.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03IRRF04.Value & RegDirf03.Dir03Rend05.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Dedc05.Value & RegDirf03.Dir03IRRF05.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Rend06.Value & RegDirf03.Dir03Dedc06.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03IRRF06.Value & RegDirf03.Dir03Rend07.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Dedc07.Value & RegDirf03.Dir03IRRF07.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Rend08.Value & RegDirf03.Dir03Dedc08.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03IRRF08.Value & RegDirf03.Dir03Rend09.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Dedc09.Value & RegDirf03.Dir03IRRF09.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Rend10.Value & RegDirf03.Dir03Dedc10.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03IRRF10.Value & RegDirf03.Dir03Rend11.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Dedc11.Value & RegDirf03.Dir03IRRF11.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Rend12.Value & RegDirf03.Dir03Dedc12.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03IRRF12.Value & RegDirf03.Dir03Rend13.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Dedc13.Value & RegDirf03.Dir03IRRF13.Value
            RegDirf03Tx = RegDirf03Tx & RegDirf03.Dir03Fill03.Value & RegDirf03.Dir03Fill04.Value


            ' If the write fails, the function returns before the reset below, so vr_Tp2_Tot and
            ' vtDirf keep their values.
            lRc = fGravaDirf(3)
            If lRc = -1 Then
                fGeraReg3 = -1
                Exit Function
            End If
        End If

' This point is reached both after a write and after a skipped record. The totals for the next
' retention-code group must start from zero in either case.
TrataErrora:
        vr_Tp2_Tot = 0
        ' The reset clears seven columns for each of the 13 rows, although only columns 1 to 3 are
        ' formatted above.
        For carga_1 = 1 To 13
            For carga_2 = 1 To 7
                vtDirf(carga_1, carga_2) = 0
            Next
        Next


        Exit Function
L_ERR:
        TpErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, , "Geração DIRF - Reg3 - " & cgcDecl)
        ' Result 4 re-runs the statement that failed, and 5 continues after it. Any other result
        ' falls through and returns -1.
        Select Case TpErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg3 = -1
    End Function
    ''' <summary>
    ''' Writes the closing line, which is 730 "9" characters. Like the other functions, it returns 0
    ''' on success and -1 on failure.
    ''' </summary>
    Private Function fGeraReg9() As Short

        On Error GoTo L_ERR

        Dim lRc As Short
        Dim TpErro As Short
        Dim vl_reg As Short

        RegDirf99.Dir99Fill01.Value = String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01.Value

        vl_reg = 9
        ' The value goes through a local variable because fGravaDirf takes its type ByRef.
        lRc = fGravaDirf(vl_reg)
        If lRc = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If

        Exit Function
L_ERR:
        TpErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, , "Geração DIRF - Reg9")
        Select Case TpErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg9 = -1
    End Function

    ''' <summary>
    ''' Prints the prebuilt text for record type 1, 2, 3 or 9 as one line of ArqMagto. Any other
    ''' type writes nothing and still returns 0. The caller must fill the matching RegDirf text
    ''' variable before the call.
    ''' </summary>
    Private Function fGravaDirf(ByRef pTpReg As Short) As Short

        Dim VrLinha As Short
        ' Every record passes through this 730-character fixed-length string before it is printed.
        Dim VrTexto As New VB6FixedString(730)
        Dim TpErro As Short

        On Error GoTo L_ERR

        Select Case pTpReg
            Case 1
                VrTexto.Value = RegDirf01Tx
                FilePrintLine6(ArqMagto, VrTexto.Value)
            Case 2
                VrTexto.Value = RegDirf02Tx
                FilePrintLine6(ArqMagto, VrTexto.Value)
                ' This running count of type-2 lines is what fGeraReg3 reports as TotReg02 and
                ' then resets to 0.
                vr_Tp2_Tot = vr_Tp2_Tot + 1
            Case 3
                VrTexto.Value = RegDirf03Tx
                FilePrintLine6(ArqMagto, VrTexto.Value)
            Case 9
                VrTexto.Value = RegDirf99Tx
                FilePrintLine6(ArqMagto, VrTexto.Value)
        End Select

        fGravaDirf = 0
L_FIM:
        Exit Function

L_ERR:
        ' This function reports Err.Description, while the other functions here pass
        ' ErrorToString.
        TpErro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, , "Gravação DIRF")
        Select Case TpErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaDirf = -1
        ' Resume L_FIM clears the active error and leaves the function with the -1 already set.
        Resume L_FIM
    End Function
    ''' <summary>
    ''' Records an invalid-CPF occurrence for the current dsethea row. When pTpOrg is 1, it reads
    ''' employee columns (fih, mte, pes). Any other value reads the external-beneficiary columns
    ''' (beh). lgOcorr is set to 1 whenever an occurrence exists afterwards, whether it is newly
    ''' saved or was already present.
    ''' </summary>
    Private Function fGravaOccor(ByRef pTpOrg As Short) As Short

        On Error GoTo L_ERR

        Dim lRc As Short
        Dim TpErro As Short

        With oDrfOcor
            ' Only the key fields are loaded first, so BuscaChave can look the occurrence up
            ' before anything else is filled in.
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

            ' If an occurrence with the same key is found, nothing is saved again, which prevents
            ' duplicates. The flag is still raised and the function returns 0.
            If .BuscaChave = True Then
                lgOcorr = 1
                fGravaOccor = 0
                Exit Function
            End If
            If pTpOrg = 1 Then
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
                ' External beneficiaries have no person type or grouping. behCodBenefExt therefore
                ' serves as the person code, the external registration number and the current
                ' registration number.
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
            ' When Retorno is not 0 after the save, the function returns -1 and leaves lgOcorr
            ' unchanged.
            .Salva(1)
            If .Retorno <> 0 Then
                fGravaOccor = -1
                Exit Function
            End If
        End With
        lgOcorr = 1

        fGravaOccor = 0
L_FIM:
        Exit Function

L_ERR:
        ' The handling is the same as in the other functions: 4 retries, 5 skips the statement,
        ' and anything else returns -1 through L_FIM.
        TpErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, , "Ocorrências DIRF")
        Select Case TpErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaOccor = -1
        Resume L_FIM
    End Function

End Class
