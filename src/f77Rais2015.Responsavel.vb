' Builds the first record of a fixed-width RAIS output line from the form's controls and the
' current dsetrai row, and sets up the shared pick-list control PL1 for the form's lookup buttons.
' cmdPLst_Click points PL1 at the HSIS database, then sets its list type, title and source from
' the button index before opening it. fGeraReg0 advances the shared counters vrRegDisq and vrNrSeq
' and fills every Reg0 field as padded or accent-stripped text. It then joins the fields in a
' fixed order into Reg0Tx and passes the record to fGravaRAIS(0), returning 0 on success and -1 on
' failure.
Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VBRUN

Partial Class f77Rais2015
	Inherits VBLibrary.VB6Form
	
	Private Sub cmdPLst_Click(ByRef Index As Short)
		MousePointer = MousePointerConstants.vbHourglass
		
		PL1.DBClasse = HSIS.BDClasse
		PL1.DBConexao = HSIS.BDConexao
		
		' The table-list type is set before the Select, so an index other than 0, 1 or 4 still
		' opens with this type and keeps whatever title and source PL1 already held.
		PL1.Tipo = CRPLst80.crEnumTipoPickList.crpListaTB
		PL1.Indice = Index
		
		Select Case Index
			Case 0 'Raça/Cor
				
				PL1.Tipo = CRPLst80.crEnumTipoPickList.crpLista2Colunas
				PL1.Titulo = "Raça/Cor"
				PL1.Sql = "RACACOR"
				
			Case 1
				
				PL1.Tipo = CRPLst80.crEnumTipoPickList.crpLista2Colunas
				PL1.Titulo = "Estados"
				PL1.Sql = "ESTADO"
				
			Case 4
				
				PL1.Tipo = CRPLst80.crEnumTipoPickList.crpListaTB
				PL1.Titulo = "Grupos de Rubricas"
				PL1.Campo1 = "grpCodGrupo"
				PL1.Campo2 = "grpDenominacao"
				' Single quotes are doubled so that a quote inside P_EmpRubrica stays within the
				' SQL string literal.
				PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
				PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
				
		End Select
		
		PL1.Ativa()
	End Sub
	
	Private Function fGeraReg0() As Short
		Dim iResp As Short
		
		On Error GoTo TrataErro
		
		' Both counters are advanced before any field is filled, so they stay incremented even
		' when the call later ends in the error handler.
		vrRegDisq = vrRegDisq + 1
		vrNrSeq = vrNrSeq + 1
		
		' For example, vrNrSeq 7 becomes "000007".
		Reg0.Rais00NumSeq.Value = Format6(vrNrSeq, "000000")
		
		' When opTpProc(0) is selected, empTipoEmpresa "1" takes filCGCCompleto and any other
		' value takes filCEINumero. Otherwise filCGCCompleto is used only when it is non-null and
		' not blank, with filCEINumero as the fallback.
		If opTpProc(0).Value Then
			If dsetrai.Fields("empTipoEmpresa").Value = "1" Then 
				Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
			Else
				Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
			End If
			
		Else
			If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) Then
				If Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then 
					Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
				Else
					Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
				End If
			Else
				Reg0.Rais00Cgc.Value = Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
			End If
		End If
		
		Reg0.Rais00Prefixo.Value = "00"
		Reg0.Rais00Tipo.Value = "0"
		Reg0.Rais00IndResp.Value = "1"
		
		If opTpPess(0).Value Then
			Reg0.Rais00TpInscrResp.Value = "1"
			' Putting zeros in front and then keeping the right 14 characters pads short input:
			' "12345" becomes "00000000012345". Input longer than 14 characters is cut from the
			' left.
			Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), 14)
            
		ElseIf opTpPess(1).Value Then 
			Reg0.Rais00TpInscrResp.Value = "3"
			Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI), 14)
            
		Else
			Reg0.Rais00TpInscrResp.Value = "4"
			Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF), 14)
		End If
		
		Reg0.Rais00NomeResp.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
		Reg0.Rais00EndResp.Value = oLib.CR_fEliminaAcentos(txEndRua.Text, True)
		Reg0.Rais00EndNroResp.Value = Strings.Right("000000" & txEndNumero.Text, 6)
		Reg0.Rais00EndComplResp.Value = oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
		Reg0.Rais00BaiResp.Value = oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
		Reg0.Rais00CepResp.Value = Strings.Right("00000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeEndCep), 8)
		
		Reg0.Rais00CdMunResp.Value = Strings.Right("0000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCodMunIBGE), 7)
		Reg0.Rais00NmMun.Value = oLib.CR_fEliminaAcentos(txEndCidade.Text, True)
		Reg0.Rais00UFResp.Value = txEndEstado.Text
		
		' A DDD longer than two characters keeps its last two, so "011" becomes "11". A shorter
		' value passes through unpadded.
		If Len6(DDDTelefone) > 2 Then
			Reg0.Rais00DDDTelFax.Value = Strings.Right(DDDTelefone, 2)
		Else
			Reg0.Rais00DDDTelFax.Value = DDDTelefone
		End If
		Reg0.Rais00NroTelFax.Value = Strings.Right("000000000" & NroTelefone, 9)
		
		If opRaisRetif(0).Value Then
			Reg0.Rais00Retifica.Value = "2"
			Reg0.Rais00DtRetif.Value = String6(8, "0")
			Reg0.Rais00CreaRetif.Value = String6(12, "0")
		Else
			Reg0.Rais00Retifica.Value = "1"
			' The date is built as ddmmyyyy. Day 5 of month 3 gives "0503" followed by the
			' four-digit year.
			Reg0.Rais00DtRetif.Value = Format6(Day(txeDtRetif.Text), "00") & Format6(Month(txeDtRetif.Text), "00") & Format6(Year(txeDtRetif.Text), "0000")
			Reg0.Rais00CreaRetif.Value = Strings.Right("000000000000" & txCreaRetif.Text, 12)
		End If
		
		Reg0.Rais00DtGeracao.Value = Format6(Day(txeDtGeracao.Text), "00") & Format6(Month(txeDtGeracao.Text), "00") & Format6(Year(txeDtGeracao.Text), "0000")
		Reg0.Rais00EmailResp.Value = txEmailResp.Text
		Reg0.Rais00Responsavel.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
		Reg0.Rais00Fill01.Value = Space(24)
		
		Reg0.Rais00CpfRespEntrega.Value = Strings.Right("00000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), 11)
		Reg0.Rais00DtNascResp.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDtNascResp)
		Reg0.Rais00Fill02.Value = Space(159)
		
		Reg0.Rais00UltPos.Value = "1"
		
		' The order of concatenation sets each field's position in the output line. It differs
		' from the fill order, for example InscrResp comes before TpInscrResp and CreaRetif
		' follows CpfRespEntrega, so reordering these lines moves the fields in the file.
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
		' A -1 from the write call is passed straight back to the caller, and UltTipo is left
		' unchanged.
		If RsFun = - 1 Then
            Return -1
		End If
		
		' UltTipo is set to 0 only after the record has been written successfully.
		UltTipo = 0
		
		fGeraReg0 = 0
		
		Exit Function
        
TrataErro: 
		iResp = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Reg-0")
		
		' A return of 4 from CR_TrataErros retries the failing statement and 5 skips to the next
		' one. Any other value ends the function with -1.
		Select Case iResp
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		fGeraReg0 = - 1
		Exit Function
		
	End Function
End Class
