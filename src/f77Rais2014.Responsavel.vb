' Builds the fixed-width header record (type 0) of the RAIS output file from the responsible-party
' fields on this form and the current row of dsetrai, and opens lookup pick lists for some of
' those fields. cmdPLst_Click points PL1 at the login session's database, picks a table and title
' by button index and activates it. fGeraReg0 advances the shared counters vrRegDisq and vrNrSeq,
' fills every Reg0 field, joins them into Reg0Tx in a fixed order and passes the record to
' fGravaRAIS(0). It returns 0 on success, after setting UltTipo to 0, and -1 if writing fails or
' an error is not resumed.
Partial Friend Class f77Rais2014
	Inherits VBLibrary.VB6Form
	
	Private Sub cmdPLst_Click(ByRef Index As Short)
		
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
		PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
		' Indexes without a Case below keep only this type and Indice; PL1's title and SQL stay as
		' they were.
		PL1.Tipo = CRPLst80.crEnumTipoPickList.PL_Evento2
		PL1.Indice = Index
		
		Select Case Index
			Case 0
				PL1.Tipo = CRPLst80.crEnumTipoPickList.PL_Tradicional
				PL1.Titulo = "Raça/Cor"
				PL1.Sql = "RACACOR"
			Case 1
				PL1.Tipo = CRPLst80.crEnumTipoPickList.PL_Tradicional
				PL1.Titulo = "Estados"
				PL1.Sql = "ESTADO"
			Case 4
				PL1.Tipo = CRPLst80.crEnumTipoPickList.PL_Evento2
				PL1.Titulo = "Grupos de Rubricas"
				PL1.Campo1 = "grpCodGrupo"
				PL1.Campo2 = "grpDenominacao"
				' Restricts the groups to the company held in CR77Lib.P_EmpRubrica.
				PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & CR77Lib.P_EmpRubrica & "'"
				PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
		End Select
		
		PL1.Ativa()
		
	End Sub
	
	Private Function fGeraReg0() As Short
		
		On Error GoTo TrataErro
		
		' vrNrSeq becomes the record's six-digit sequence number, so 7 is written as "000007".
		vrRegDisq = vrRegDisq + 1
		
		vrNrSeq = vrNrSeq + 1
		Reg0.Rais00NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
		
		' When opTpProc(0) is set, the company type picks the number: type "1" uses filCGCCompleto
		' and any other uses filCEINumero. Otherwise a non-null, non-blank filCGCCompleto wins and
		' CEI is the fallback. Either way the number is zero-padded to 14 digits.
		If opTpProc(0).Value = True Then
			If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                Reg0.Rais00Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg0.Rais00Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
			End If
		Else
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
                Reg0.Rais00Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            Else
                Reg0.Rais00Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
            End If
		End If
		
		Reg0.Rais00Prefixo.Value = "00"
		Reg0.Rais00Tipo.Value = "0"
		Reg0.Rais00IndResp.Value = "1"
		
		' Inscription type is "1", "3" or "4" by option button. Right over a zero prefix left-pads
		' to 14 digits, so "12345" becomes "00000000012345"; longer input keeps only its rightmost
		' 14 characters.
		If opTpPess(0).Value = True Then
			Reg0.Rais00TpInscrResp.Value = "1"
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), 14)
        ElseIf opTpPess(1).Value = True Then 
			Reg0.Rais00TpInscrResp.Value = "3"
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI), 14)
        Else
			Reg0.Rais00TpInscrResp.Value = "4"
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF), 14)
		End If
		
		Reg0.Rais00NomeResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
		Reg0.Rais00EndResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndRua.Text, True)
		Reg0.Rais00EndNroResp.Value = Strings.Right("000000" & txEndNumero.Text, 6)
		Reg0.Rais00EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
		Reg0.Rais00BaiResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
        Reg0.Rais00CepResp.Value = Strings.Right("00000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeEndCep), 8)
        Reg0.Rais00CdMunResp.Value = Strings.Right("0000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCodMunIBGE), 7)
        Reg0.Rais00NmMun.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndCidade.Text, True)
        Reg0.Rais00UFResp.Value = txEndEstado.Text
        ' An area code longer than two characters keeps its last two, so "011" becomes "11";
        ' shorter values pass through unchanged.
        If VBLibrary.VB6Methods.Len6(DDDTelefone) > 2 Then
            Reg0.Rais00DDDTelFax.Value = Strings.Right(DDDTelefone, 2)
        Else
            Reg0.Rais00DDDTelFax.Value = DDDTelefone
        End If
        Reg0.Rais00NroTelFax.Value = Strings.Right("000000000" & NroTelefone, 9)

        ' Option 0 writes "2" with a zero-filled date (8) and CREA (12); otherwise "1" with the
        ' date from txeDtRetif as ddmmyyyy. Day 5, month 3 gives "0503" followed by the four-digit
        ' year. CDate raises an error on text that is not a date, which sends control to
        ' TrataErro.
        If opRaisRetif(0).Value = True Then
            Reg0.Rais00Retifica.Value = "2"
            Reg0.Rais00DtRetif.Value = VBLibrary.VB6Methods.String6(8, "0")
            Reg0.Rais00CreaRetif.Value = VBLibrary.VB6Methods.String6(12, "0")
        Else
            Reg0.Rais00Retifica.Value = "1"
            Reg0.Rais00DtRetif.Value = VBLibrary.VB6Methods.Format6(Day(CDate(txeDtRetif.Text)), "00", 0, 0) &
                                          VBLibrary.VB6Methods.Format6(Month(CDate(txeDtRetif.Text)), "00", 0, 0) &
                                          VBLibrary.VB6Methods.Format6(Year(CDate(txeDtRetif.Text)), "0000", 0, 0)
            Reg0.Rais00CreaRetif.Value = Strings.Right("000000000000" & txCreaRetif.Text, 12)
        End If

		' Same ddmmyyyy layout as the correction date.
		Reg0.Rais00DtGeracao.Value = VBLibrary.VB6Methods.Format6(Day(CDate(txeDtGeracao.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(CDate(txeDtGeracao.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(CDate(txeDtGeracao.Text)), "0000", 0, 0)
		
		Reg0.Rais00EmailResp.Value = txEmailResp.Text
		Reg0.Rais00Responsavel.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
		Reg0.Rais00Fill01.Value = Space(24)
		Reg0.Rais00CpfRespEntrega.Value = Strings.Right("00000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), 11)
		Reg0.Rais00DtNascResp.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDtNascResp)
		Reg0.Rais00Fill02.Value = Space(159)
		Reg0.Rais00UltPos.Value = "1"
		
		' This order sets the record layout, not the order of the assignments above. InscrResp
		' precedes TpInscrResp, and CreaRetif follows CpfRespEntrega. Changing this order shifts
		' every later field in the file.
		Reg0Tx = Reg0.Rais00NumSeq.Value & Reg0.Rais00Cgc.Value & Reg0.Rais00Prefixo.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00Tipo.Value & Reg0.Rais00IndResp.Value & Reg0.Rais00InscrResp.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00TpInscrResp.Value & Reg0.Rais00NomeResp.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00EndResp.Value & Reg0.Rais00EndNroResp.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00EndComplResp.Value & Reg0.Rais00BaiResp.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00CepResp.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00CdMunResp.Value & Reg0.Rais00NmMun.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00UFResp.Value & Reg0.Rais00DDDTelFax.Value & Reg0.Rais00NroTelFax.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00Retifica.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00DtRetif.Value & Reg0.Rais00DtGeracao.Value & Reg0.Rais00EmailResp.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00Responsavel.Value & Reg0.Rais00Fill01.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00CpfRespEntrega.Value & Reg0.Rais00CreaRetif.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00DtNascResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Fill02.Value & Reg0.Rais00UltPos.Value
		
		RsFun = fGravaRAIS(0)
		' A -1 from the write returns failure at once and leaves UltTipo unchanged.
		If RsFun = -1 Then
            fGeraReg0 = -1
            Exit Function
        End If
		
		' Reached only after a successful write. The function's result is still the default 0,
		' which callers see as success.
		UltTipo = 0
		
		Exit Function
TrataErro: 
		' Handler code 4 retries the failing statement and 5 continues after it. Any other code
		' falls through and returns -1.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-0")
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
        fGeraReg0 = -1
		
	End Function
End Class
