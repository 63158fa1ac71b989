' Builds the fixed-width 730-character lines of a DIRF file and writes them to the open file
' ArqMagto, and records invalid-CPF occurrences for the people being reported. fGeraReg3 closes a
' group with a type-3 line holding identifiers, the count of type-2 lines and 13 rows of amounts
' from vtDirf. fGeraReg9 writes the final line. Both send their text through fGravaDirf, which
' also counts type-2 lines in vr_Tp2_Tot, so type-2 lines must be written before the type-3 line
' that reports them. Every routine passes errors to CR77Lib.oErr.CR_TrataErros, where result 4
' retries the failing statement, 5 resumes after it, and anything else returns -1.
Option Strict Off
Option Explicit On
Imports VBLibrary

Partial Friend Class f76Dirf2007ES
    Inherits VB6Form
    
	
	''' <summary>
	''' Returns -1 on a write or unhandled error and 0 otherwise, since a Short result that is never
	''' assigned stays 0.
	''' </summary>
	Private Function fGeraReg3() As Short
		Dim Lin_Dirf As Short
		Dim Col_Dirf As Short
		On Error GoTo Trata_Erro
        ' The skip jumps to Trata_Fim, so vr_Tp2_Tot and vtDirf are still cleared for the next
        ' group, but no line is written and the counters are not advanced.
        If (opSitEst(2).Value Or (opSitEst(3).Value And (vtSitEst(filial_ant) = "E"))) Then GoTo Trata_Fim
		' Both counters advance only when a type-3 line is actually built, and vrNrSeq becomes
		' this line's sequence field.
		vrRegDisq = vrRegDisq + 1
		vrNrSeq = vrNrSeq + 1
		' Zero-padded to 8 digits, so a vrNrSeq of 42 gives "00000042".
		RegDirf03.Dir03NumSeq.Value = VB6Methods.Format6(vrNrSeq, "00000000", 0, 0)
        RegDirf03.Dir03Tipo.Value = "3"
        RegDirf03.Dir03Cgc.Value = VB6Methods.Format6(cgcDecl, "00000000000000", 0, 0)
        RegDirf03.Dir03CodRet.Value = VB6Methods.Format6(cdret_ant, "0000", 0, 0)
		' vr_Tp2_Tot holds the number of type-2 lines written through fGravaDirf since the last
		' reset at Trata_Fim.
		RegDirf03.Dir03TotReg02.Value = VB6Methods.Format6(vr_Tp2_Tot, "00000000", 0, 0)
		RegDirf03.Dir03Fill02.Value = Space(67)
		
		' Each amount is formatted with 13 integer digits and 2 decimals, and the separator
		' between them is dropped by joining the first 13 and last 2 characters. For example,
		' 1234.5 becomes "0000000001234.50" and then "000000000123450", which is 15 characters.
		RegDirf03.Dir03Rend01.Value = Strings.Left(VB6Methods.Format6(vtDirf(1, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(1, 1), "0000000000000.00", 0, 0), 2)
		RegDirf03.Dir03Dedc01.Value = Strings.Left(VB6Methods.Format6(vtDirf(1, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(1, 2), "0000000000000.00", 0, 0), 2)
		RegDirf03.Dir03IRRF01.Value = Strings.Left(VB6Methods.Format6(vtDirf(1, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(1, 3), "0000000000000.00", 0, 0), 2)
        
		' Rows 2 to 13 repeat the same 15-character conversion, with column 1 feeding Rend, column
		' 2 feeding Dedc and column 3 feeding IRRF.
		RegDirf03.Dir03Rend02.Value = Strings.Left(VB6Methods.Format6(vtDirf(2, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(2, 1), "0000000000000.00", 0, 0), 2)
		RegDirf03.Dir03Dedc02.Value = Strings.Left(VB6Methods.Format6(vtDirf(2, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(2, 2), "0000000000000.00", 0, 0), 2)
		RegDirf03.Dir03IRRF02.Value = Strings.Left(VB6Methods.Format6(vtDirf(2, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(2, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend03.Value = Strings.Left(VB6Methods.Format6(vtDirf(3, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(3, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc03.Value = Strings.Left(VB6Methods.Format6(vtDirf(3, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(3, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF03.Value = Strings.Left(VB6Methods.Format6(vtDirf(3, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(3, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend04.Value = Strings.Left(VB6Methods.Format6(vtDirf(4, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(4, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc04.Value = Strings.Left(VB6Methods.Format6(vtDirf(4, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(4, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF04.Value = Strings.Left(VB6Methods.Format6(vtDirf(4, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(4, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend05.Value = Strings.Left(VB6Methods.Format6(vtDirf(5, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(5, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc05.Value = Strings.Left(VB6Methods.Format6(vtDirf(5, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(5, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF05.Value = Strings.Left(VB6Methods.Format6(vtDirf(5, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(5, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend06.Value = Strings.Left(VB6Methods.Format6(vtDirf(6, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(6, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc06.Value = Strings.Left(VB6Methods.Format6(vtDirf(6, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(6, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF06.Value = Strings.Left(VB6Methods.Format6(vtDirf(6, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(6, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend07.Value = Strings.Left(VB6Methods.Format6(vtDirf(7, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(7, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc07.Value = Strings.Left(VB6Methods.Format6(vtDirf(7, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(7, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF07.Value = Strings.Left(VB6Methods.Format6(vtDirf(7, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(7, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend08.Value = Strings.Left(VB6Methods.Format6(vtDirf(8, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(8, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc08.Value = Strings.Left(VB6Methods.Format6(vtDirf(8, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(8, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF08.Value = Strings.Left(VB6Methods.Format6(vtDirf(8, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(8, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend09.Value = Strings.Left(VB6Methods.Format6(vtDirf(9, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(9, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc09.Value = Strings.Left(VB6Methods.Format6(vtDirf(9, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(9, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF09.Value = Strings.Left(VB6Methods.Format6(vtDirf(9, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(9, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend10.Value = Strings.Left(VB6Methods.Format6(vtDirf(10, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(10, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc10.Value = Strings.Left(VB6Methods.Format6(vtDirf(10, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(10, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF10.Value = Strings.Left(VB6Methods.Format6(vtDirf(10, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(10, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend11.Value = Strings.Left(VB6Methods.Format6(vtDirf(11, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(11, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc11.Value = Strings.Left(VB6Methods.Format6(vtDirf(11, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(11, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF11.Value = Strings.Left(VB6Methods.Format6(vtDirf(11, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(11, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend12.Value = Strings.Left(VB6Methods.Format6(vtDirf(12, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(12, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc12.Value = Strings.Left(VB6Methods.Format6(vtDirf(12, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(12, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF12.Value = Strings.Left(VB6Methods.Format6(vtDirf(12, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(12, 3), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Rend13.Value = Strings.Left(VB6Methods.Format6(vtDirf(13, 1), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(13, 1), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03Dedc13.Value = Strings.Left(VB6Methods.Format6(vtDirf(13, 2), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(13, 2), "0000000000000.00", 0, 0), 2)
        RegDirf03.Dir03IRRF13.Value = Strings.Left(VB6Methods.Format6(vtDirf(13, 3), "0000000000000.00", 0, 0), 13) & Strings.Right(VB6Methods.Format6(vtDirf(13, 3), "0000000000000.00", 0, 0), 2)
        
        ' These fillers complete the 730 length: 8+1+14+4+8+67 gives 102, 13 rows of 3 fields of
        ' 15 give 585, and 102+585+42+1 gives 730.
        RegDirf03.Dir03Fill03.Value = Space(42)
        RegDirf03.Dir03Fill04.Value = "9"
        ' The order of concatenation sets the field positions in the line: header fields, then
        ' Rend, Dedc and IRRF for each row 1 to 13, then the two fillers.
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
        ' A failed write returns before Trata_Fim, so vtDirf and vr_Tp2_Tot keep this group's
        ' values.
        If fGravaDirf(3) = -1 Then
            fGeraReg3 = -1
            Exit Function
        End If
        
' Reached after a successful write or the skip. The whole 13 by 20 vtDirf array is zeroed,
' although only columns 1 to 3 are read here.
Trata_Fim: 
		vr_Tp2_Tot = 0
		For Lin_Dirf = 1 To 13
			For Col_Dirf = 1 To 20
				vtDirf(Lin_Dirf, Col_Dirf) = 0
			Next Col_Dirf
		Next Lin_Dirf
		Exit Function
Trata_Erro: 
		' 4 re-executes the failing statement, and 5 continues after it. Any other result falls
		' through and returns -1.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg3 - " & cgcDecl)
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraReg3 = -1
	End Function
	
	Private Function fGeraReg9() As Short
		On Error GoTo Trata_Erro
        ' 730 "9" characters make this line the same width as the type-3 line and the fixed buffer
        ' in fGravaDirf.
        RegDirf99.Dir99Fill01.Value = VB6Methods.String6(730, "9")
        RegDirf99Tx = RegDirf99.Dir99Fill01.Value
        If fGravaDirf(9) = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If
        Exit Function
        
Trata_Erro: 
		With CR77Lib.oErr
			Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg9")
				Case 4
					Resume 
				Case 5
					Resume Next
			End Select
		End With
		fGeraReg9 = -1
	End Function
	
	''' <summary>
	''' Types 1, 2, 3 and 9 are written to ArqMagto. The function returns 0 unless an error reaches
	''' the handler.
	''' </summary>
	Private Function fGravaDirf(ByRef pTpReg As Short) As Short
		' The buffer holds one line of 730 characters, the width that fGeraReg3 and fGeraReg9
		' build.
		Dim Linha As New VB6FixedString(730)
		On Error GoTo Trata_Erro
		' A type other than 1, 2, 3 or 9 writes nothing but still returns 0.
		Select Case pTpReg
			Case 1
                Linha.Value = RegDirf01Tx
                VB6FileMethods.FilePrintLine6(ArqMagto, Linha.Value)
			Case 2
                Linha.Value = RegDirf02Tx
                VB6FileMethods.FilePrintLine6(ArqMagto, Linha.Value)
                ' Only type-2 writes are counted, and this count is what fGeraReg3 puts in its
                ' TotReg02 field.
                vr_Tp2_Tot = vr_Tp2_Tot + 1
			Case 3
                Linha.Value = RegDirf03Tx
                VB6FileMethods.FilePrintLine6(ArqMagto, Linha.Value)
			Case 9
                Linha.Value = RegDirf99Tx
                VB6FileMethods.FilePrintLine6(ArqMagto, Linha.Value)
		End Select
		fGravaDirf = 0
Trata_Fim: 
		Exit Function
Trata_Erro: 
		With CR77Lib.oErr
			Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF")
				Case 4
					Resume 
				Case 5
					Resume Next
			End Select
		End With
		' Set before Resume Trata_Fim so the caller sees -1 after the error state is cleared.
		fGravaDirf = -1
		Resume Trata_Fim
	End Function
	
	''' <summary>
	''' pTpOrg 1 takes the fih/mte/pes columns of the current dsethea row, and any other value takes
	''' the beh columns. Returns -1 when Salva reports failure or an error is not resumed, and 0
	''' otherwise.
	''' </summary>
	Private Function fGravaOccor(ByRef pTpOrg As Short) As Short
		Const strVazio As String = ""
		On Error GoTo Trata_Erro
		With oDrfOcor
            'niveis = Origem
            If pTpOrg = 1 Then
                ' These four values are set before BuscaChave because they are the only properties
                ' filled at the time of that call.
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
            ' When BuscaChave returns True, the destination fields and Salva are skipped, but
            ' lgOcorr is still set to 1.
            If .BuscaChave() Then
                lgOcorr = 1
                fGravaOccor = 0
                Exit Function
            End If
            'niveis = Destino
            If pTpOrg = 1 Then
                ' When pTpOrg is 1, the "Atu" properties come from mte/pes columns, which may
                ' differ from the fih values above.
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
                ' When pTpOrg is not 1, there is no person type or grouping. The beh code fills
                ' both matrix fields, and the beh company and branch are repeated as the "Atu"
                ' values.
                .CodTipoPessoa = strVazio
                .CodAgrupMatr = strVazio
                .NroMatrExterno = dsethea.Fields("behCodBenefExt").Value
                .NomeBenef = dsethea.Fields("behNomeBenef").Value
                .CodEmpresaAtu = dsethea.Fields("behCodEmpresa").Value
                .NroFilialAtu = dsethea.Fields("behNroFilial").Value
                .CodTipoPessoaAtu = strVazio
                .NroMatrExternoAtu = dsethea.Fields("behCodBenefExt").Value
                .Ocorrencia = "CPF Inválido - Benef.Externo"
            End If
            ' A True Retorno after Salva(1) is treated as failure, and in that case lgOcorr is
            ' left unchanged.
            Call .Salva(1)
            If .Retorno Then
                fGravaOccor = -1
                Exit Function
            End If
        End With
        ' lgOcorr becomes 1 whenever the function returns 0 without error, whether the key was
        ' found or a new occurrence was saved.
        lgOcorr = 1

		fGravaOccor = 0
Trata_Fim: 
		Exit Function
Trata_Erro: 
		With CR77Lib.oErr
			Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ocorrências DIRF")
				Case 4
					Resume 
				Case 5
					Resume Next
			End Select
		End With
		fGravaOccor = -1
		Resume Trata_Fim
	End Function
End Class
