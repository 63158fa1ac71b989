' The code sets up a pick-list control for one of several lookup sources, and it builds the type-0
' header record of the RAIS output from the responsible-party fields and the current dsetrai row.
' cmdPLst_Click gives PL1 the connection, type, title and SQL for the clicked button and then
' activates it. fGeraReg0 increments the shared counters vrRegDisq and vrNrSeq, fills the Reg0
' fields, joins them in a fixed order into Reg0Tx and passes the record to fGravaRAIS(0). Errors
' go to oErr.CR_TrataErros, which chooses whether to retry, skip the line or return -1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Rais2009
	Inherits VBLibrary.VB6Form
	
	Private Sub cmdPLst_Click(ByRef Index As Short)
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		
		PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
		PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
		
		' Tipo defaults to 0, so an index other than 0, 1 or 4 reaches Ativa with only the
		' connection, type and index set.
		PL1.Tipo = 0
		PL1.Indice = Index
		
		Select Case Index
			Case 0 ' Combo Raça/Cor na aba EmpAdmissão.
				PL1.Tipo = 1
				PL1.Titulo = "Raça/Cor"
				PL1.Sql = "RACACOR"
			Case 1 ' Cliques no botão de pickList
				PL1.Tipo = 1
				PL1.Titulo = "Estados"
				PL1.Sql = "ESTADO"
			Case 4 ' Cliques no botão de pickList
				PL1.Tipo = 0
				PL1.Titulo = "Grupos de Rubricas"
				PL1.Campo1 = "grpCodGrupo"
				PL1.Campo2 = "grpDenominacao"
				' Each single quote in the company code is doubled so it stays inside the SQL
				' literal, e.g. O'X becomes O''X.
				PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
				PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
		End Select
		
		PL1.Ativa()
		
	End Sub
	Private Function fGeraReg0() As Short
		On Error GoTo Erro

        ' Both counters belong to the form and are shared with other record generators; vrNrSeq
        ' becomes the six-digit sequence at the start of the record, e.g. 41 gives "000041".
        vrRegDisq += 1
		vrNrSeq += 1

        Reg0.Rais00NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "000000", 0, 0)

        ' With the first processing option, an empType of "1" uses filCGCCompleto and any other
        ' type uses filCEINumero. With any other option, filCGCCompleto is used when it is
        ' non-null and non-blank, and filCEINumero otherwise; both are padded to 14 digits.
        If opTpProc.Item(0).Value Then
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

        ' The inscription type code is 1, 3 or 4, depending on the chosen person option. The
        ' number is zero-padded and the rightmost 14 characters are kept, so "123" gains eleven
        ' leading zeros and longer input loses its leading characters.
        If opTpPess.Item(0).Value Then 'pessoa juridica
            Reg0.Rais00TpInscrResp.Value = "1"
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), 14)
        ElseIf opTpPess.Item(1).Value Then 'pessoa CEI
            Reg0.Rais00TpInscrResp.Value = "3"
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI), 14)
        Else 'pessoa fisica
            Reg0.Rais00TpInscrResp.Value = "4"
            Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF), 14)
        End If

        Reg0.Rais00NomeResp.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
		Reg0.Rais00EndResp.Value = oLib.CR_fEliminaAcentos(txEndRua.Text, True)
        Reg0.Rais00EndNroResp.Value = VB.Right("000000" & txEndNumero.Text, 6)
		Reg0.Rais00EndComplResp.Value = oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
		
		Reg0.Rais00BaiResp.Value = oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
        Reg0.Rais00CepResp.Value = VB.Right("00000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeEndCep), 8)
		
		Reg0.Rais00CdMunResp.Value = VB.Right("0000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCodMunIBGE), 7)
		Reg0.Rais00NmMun.Value = oLib.CR_fEliminaAcentos(txEndCidade.Text, True)
		Reg0.Rais00UFResp.Value = txEndEstado.Text
		
		' When DDDTelefone is longer than two characters, only its last two are kept, e.g. "011"
		' becomes "11"; shorter values pass unchanged.
		If VBLibrary.VB6Methods.Len6(DDDTelefone) > 2 Then
            Reg0.Rais00DDDTelFax.Value = VB.Right(DDDTelefone, 2)
        Else
            Reg0.Rais00DDDTelFax.Value = DDDTelefone
        End If
		
		Reg0.Rais00NroTelFax.Value = NroTelefone
		
		' A normal relation zero-fills the rectification date (8 chars) and number (12). A
		' rectifying one formats txeDtRetif as DDMMYYYY, so 5 March 2010 gives "05032010"; text
		' that CDate cannot convert raises an error, which goes to the handler.
		If opRaisRetif.Item(0).Value Then ' @ Relação Normal
			Reg0.Rais00Retifica.Value = "2"
			Reg0.Rais00DtRetif.Value = VBLibrary.VB6Methods.String6(8, "0")
			Reg0.Rais00CreaRetif.Value = VBLibrary.VB6Methods.String6(12, "0")
		Else ' @ Relação Retificadora
			Reg0.Rais00Retifica.Value = "1"
            Reg0.Rais00DtRetif.Value = VBLibrary.VB6Methods.Format6(Day(CDate(txeDtRetif.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(CDate(txeDtRetif.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(CDate(txeDtRetif.Text)), "0000", 0, 0)
            Reg0.Rais00CreaRetif.Value = VB.Right("000000000000" & txCreaRetif.Text, 12)
		End If
		
        Reg0.Rais00DtGeracao.Value = VBLibrary.VB6Methods.Format6(Day(CDate(txeDtGeracao.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(CDate(txeDtGeracao.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(CDate(txeDtGeracao.Text)), "0000", 0, 0)
		
		Reg0.Rais00EmailResp.Value = txEmailResp.Text
		Reg0.Rais00Responsavel.Value = oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
		Reg0.Rais00Fill01.Value = Space(20)
		Reg0.Rais00TamReg.Value = "0550"
        Reg0.Rais00CpfRespEntrega.Value = VB.Right("00000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), 11)
        Reg0.Rais00DtNascResp.Value = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeDtNascResp))
		Reg0.Rais00Fill02.Value = Space(158)
        Reg0.Rais00UltPos.Value = "1"
		
		' The concatenation order sets the record layout, and it differs from the assignment
		' order: InscrResp comes before TpInscrResp, and CreaRetif comes after CpfRespEntrega.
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
		Reg0Tx = Reg0Tx & Reg0.Rais00TamReg.Value & Reg0.Rais00CpfRespEntrega.Value & Reg0.Rais00CreaRetif.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00DtNascResp.Value
		Reg0Tx = Reg0Tx & Reg0.Rais00Fill02.Value & Reg0.Rais00UltPos.Value
		
		' A result of -1 from fGravaRAIS is returned as -1; any other result sets UltTipo to 0 and
		' returns 0.
		RsFun = fGravaRAIS(0)
		
		If RsFun = -1 Then
			fGeraReg0 = -1
		Else
			UltTipo = 0
			fGeraReg0 = 0
		End If
		
		Exit Function
Erro: 
		' Handler result 4 retries the failing line and 5 resumes after it; any other result
		' returns -1. Counters already incremented stay incremented.
		Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-0")
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		fGeraReg0 = -1
		
	End Function
End Class
