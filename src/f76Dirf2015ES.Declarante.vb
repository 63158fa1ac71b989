' Builds the opening records of a pipe-delimited declaration file from this form's controls, loads
' a twelve-month table of per-dependent deduction values, and opens a picklist and a report
' screen. fGeraReg1 fills the shared RegDirf01 structure and writes three records through
' fGravaDirf, reusing RegDirf01Tx as the line buffer. fCargaDedDep reads dtInicio and DtFinal, so
' both must be set before it runs. Both functions pass errors to oErr.CR_TrataErros: a result of 4
' retries the failing statement, 5 skips it, and anything else returns -1.
Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2015ES
    Inherits VBLibrary.VB6Form

	''' <summary>
	''' Start of the period; a vigency that begins before it is applied from January.
	''' </summary>
	Private dtInicio As Object
	''' <summary>
	''' Upper bound: rows whose vigency starts after this date are left out of the query.
	''' </summary>
	Private DtFinal As Object
	
    ''' <summary>
    ''' Every index gets the connection, type and index, but only index 4 sets a title, fields and
    ''' SQL; other indexes reuse whatever PL1 already holds. The hourglass pointer is not reset
    ''' here.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		PL1.DBClasse = HSIS.BDClasse
		PL1.DBConexao = HSIS.BDConexao
		PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLstNormal
		PL1.Indice = Index
		Dim Index_2 As Short = Index
		
		If Index_2 = 4 Then
			PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLstNormal
			PL1.Titulo = "Grupos de Rubricas"
			PL1.Campo1 = "grpCodGrupo"
			PL1.Campo2 = "grpDenominacao"
			' Single quotes are doubled to keep P_EmpRubrica inside the SQL literal, e.g. O'K
			' becomes O''K.
			PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
			PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
		End If
		
		PL1.Ativa()
	End Sub
	
	Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		' The caller code 1 is set before the modeless Show so the report screen can read it.
		f76DirfEspImp.FormChamador = 1
		f76DirfEspImp.Show(0, Nothing)
		Me.Refresh()
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	''' <summary>
	''' Fills vtDedDep(1..12) with each month's value and returns 0 when every month is non-zero, or
	''' -1 after message 294 or an error; element 0 is unused.
	''' </summary>
	Private Function fCargaDedDep() As Object
		
		Dim pErro As Short
		Dim Sql As String
		Dim rsDedDep As ADODB.Recordset
		
		On Error GoTo L1
		
		' ReDim discards earlier contents, and zero is the marker for a month not yet filled.
		ReDim vtDedDep(12)
		Dim i As Short
		
		For i = 1 To 12
			vtDedDep(i) = 0
		Next i
		
		Sql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
		Sql = Sql & " AND rfxCodigoRubrica=051"
		Sql = Sql & " AND rfxDtInicioVigencia<=" & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		Sql = Sql & " AND rfxHabilitado='1'"
		' Newest vigency comes first, so it claims its months and older rows only fill months
		' still zero. With dtInicio 2015-01-01, a row from 2015-07 fills months 12 to 7, and a row
		' from 2014-03 then fills 6 to 1.
		Sql = Sql & " ORDER BY rfxDtInicioVigencia DESC"
		
		rsDedDep = HSIS.BDConexao.Execute(Sql, , 0)
		
		Dim iMesIni As Short
		Dim J As Short
		
		If Not rsDedDep.EOF Then
			
			Do While Not rsDedDep.EOF
				
				' The yyyy/mm/dd text form makes the string comparison follow date order.
				If Format6(rsDedDep.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
					iMesIni = 1
				Else
					' Only the month is used; the query has already excluded starts after DtFinal.
					iMesIni = Month(rsDedDep.Fields("rfxDtInicioVigencia").Value)
				End If
				
				For J = 12 To iMesIni Step -1
					If vtDedDep(J) = 0 Then
						' A row whose formatted value is 0 leaves the month open for an older row.
						vtDedDep(J) = oLib.CR_fFormataValor(rsDedDep.Fields("rfxValor").Value)
					End If
				Next J
				
				rsDedDep.MoveNext()
				DoEvents6()
			Loop 
		End If
		
		fCargaDedDep = 0
		
		For i = 1 To 12
			If vtDedDep(i) = 0 Then
				pErro = oErr.CR_Msg(294, 64, "Crítica")
				fCargaDedDep = -1
				Exit For
			End If
		Next i
		
L0: 
		' Reached from the normal path and through Resume L0, so the recordset is closed on both;
		' the Nothing check covers an error before it was opened.
		If Not rsDedDep Is Nothing Then
			rsDedDep.Close()
		End If
		rsDedDep = Nothing
		Exit Function
		
L1: 
		
		pErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Dedução por Dependente")
		Select Case pErro
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fCargaDedDep = -1
		Resume L0
		
	End Function
	
	''' <summary>
	''' Writes the Dirf header, the RESPO record, then DECPF or DECPJ, stopping with -1 as soon as
	''' fGravaDirf returns -1; returns 0 when all three are written.
	''' </summary>
	Private Function fGeraReg1() As Short
		
		Dim pErro As Short
		
		On Error GoTo L0
		
		RegDirf01.Dir01Cgc = filialCGCCompleto
		
        RegDirf01.Dir01AnoRet = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
		
		' When neither option is chosen, the value comes from vtSitEst for the current branch
		' number.
		If opSitEst(0).Value Then
			RegDirf01.Dir01SEI = "N"
		ElseIf opSitEst(1).Value Then 
			RegDirf01.Dir01SEI = "S"
		Else
			RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)
		End If
		
		If opSitDecl(0).Value Then
			RegDirf01.Dir01Decl = "1"
		Else
			RegDirf01.Dir01Decl = "2"
		End If
		
		' The company type is used when opTpProc(0) is chosen, the branch type otherwise; "1"
		' gives "2" and anything else "1", and "1" later selects DECPF.
		If opTpProc(0).Value Then
			If Trim(sTpEmpresa) = "1" Then
				RegDirf01.Dir01TpDecl = "2"
			Else
				RegDirf01.Dir01TpDecl = "1"
			End If
		Else
			If Trim(tipoFilial) = "1" Then
				RegDirf01.Dir01TpDecl = "2"
			Else
				RegDirf01.Dir01TpDecl = "1"
			End If
		End If
		
		' With no option among 0 to 4 and 8 chosen, the field keeps its previous value.
		If opNatDecl(0).Value Then
			RegDirf01.Dir01IdOrgaoFederal = "0"
		ElseIf opNatDecl(1).Value Then 
			RegDirf01.Dir01IdOrgaoFederal = "1"
		ElseIf opNatDecl(2).Value Then 
			RegDirf01.Dir01IdOrgaoFederal = "2"
		ElseIf opNatDecl(3).Value Then 
			RegDirf01.Dir01IdOrgaoFederal = "3"
		ElseIf opNatDecl(4).Value Then 
			RegDirf01.Dir01IdOrgaoFederal = "4"
		ElseIf opNatDecl(8).Value Then 
			RegDirf01.Dir01IdOrgaoFederal = "8"
		End If
		
        ' Year typed plus one, padded to four digits: 2015 gives "2016".
        RegDirf01.Dir01AnoRef = Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000")
		
		If chkIdSocioOstensivo.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			RegDirf01.Dir01IdSocioOst = "0"
		Else
			RegDirf01.Dir01IdSocioOst = "1"
		End If
		
		If opTpProc(0).Value = True Then
			RegDirf01.Dir01NomEmp = Strings.Left(HSIS.NomeEmpresa, 60)
		Else
			RegDirf01.Dir01NomEmp = Strings.Left(nomeFilial, 60)
		End If
		
		If opTpProc(0).Value = True Then
            RegDirf01.Dir01CpfRespEst = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst))
		ElseIf tipoFilial = "1" Then 
			RegDirf01.Dir01CpfRespEst = Format6(cpfRespCNPJ, "00000000000")
		Else
			RegDirf01.Dir01CpfRespEst = Space(11)
		End If
		
		' Option 0 blanks date and type, 1 sets only the date, 2 and 3 set type "1" or "2"; a
		' blank type later writes N in the event flag.
		If opSitDecl(0).Value = True Then
			RegDirf01.Dir01DataEvento = Space(8)
			RegDirf01.Dir01TipoEvento = Space(1)
		ElseIf opSitDecl(1).Value Then 
            RegDirf01.Dir01DataEvento = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento))
			RegDirf01.Dir01TipoEvento = Space(1)
		ElseIf opSitDecl(2).Value Then 
            RegDirf01.Dir01DataEvento = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento))
			RegDirf01.Dir01TipoEvento = "1"
		ElseIf opSitDecl(3).Value Then 
            RegDirf01.Dir01DataEvento = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento))
			RegDirf01.Dir01TipoEvento = "2"
		End If
		
        RegDirf01.Dir01NroRecibo = txNroRecibo.Text
		
        RegDirf01.Dir01CpfResp = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF))
		RegDirf01.Dir01NomeResp = Strings.Left(txNomeResp.Text, 60)
		RegDirf01.Dir01DDDResp = Strings.Left(dddTelefResp, 2)
		RegDirf01.Dir01TelefoneResp = Strings.Left(nroTelefResp, 9)
		RegDirf01.Dir01RamalResp = Strings.Left(txRamalResp.Text, 6)
		RegDirf01.Dir01FaxResp = Strings.Left(nrofaxResp, 9)
		RegDirf01.Dir01E_mailResp = Strings.Left(txEmailResp.Text, 50)
		
		' Receipt number is trimmed; the sixth field is a fixed literal.
		RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
		RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|L35QJS2|"
		pErro = fGravaDirf(RegDirf01Tx)
		If pErro = -1 Then
			fGeraReg1 = -1
			Exit Function
		End If
		
		RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
		RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)
		RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"
		pErro = fGravaDirf(RegDirf01Tx)
		If pErro = -1 Then
			fGeraReg1 = -1
			Exit Function
		End If
		
		If RegDirf01.Dir01TpDecl = "1" Then
			RegDirf01Tx = "DECPF|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|N"
			' A checkbox value of 1 means checked; the third field of DECPF is always N.
			If chkIdTitServNotasRegistros.Value = 1 Then
				RegDirf01Tx = RegDirf01Tx & "|S"
			Else
				RegDirf01Tx = RegDirf01Tx & "|N"
			End If
			If chkIdPlanoPrivAssistSaude.Value = 1 Then
				RegDirf01Tx = RegDirf01Tx & "|S"
			Else
				RegDirf01Tx = RegDirf01Tx & "|N"
			End If
			If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
				RegDirf01Tx = RegDirf01Tx & "|S"
			Else
				RegDirf01Tx = RegDirf01Tx & "|N"
			End If
			' Overwrites the text-box date with a year plus two-digit month and day, e.g. 5 March
			' 2015 becomes 20150305; an invalid date leaves the field empty.
			If IsDate6(txeDataEvento.FormattedText) Then
				RegDirf01.Dir01DataEvento = CStr((Year(txeDataEvento.FormattedText))) & Format6(Month(txeDataEvento.FormattedText), "0#") & Format6(Day(txeDataEvento.FormattedText), "0#")
				RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
			Else
				RegDirf01Tx = RegDirf01Tx & "|"
			End If
			' Only DECPF ends with the event type field.
			If Trim(RegDirf01.Dir01TipoEvento) = "" Then
				RegDirf01Tx = RegDirf01Tx & "|"
			Else
				RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
			End If
		Else
			
			RegDirf01Tx = "DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
			RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal
			RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst
			If chkIdSocioOstensivo.Value = 1 Then
				RegDirf01Tx = RegDirf01Tx & "|S"
			Else
				RegDirf01Tx = RegDirf01Tx & "|N"
			End If
			' Three fixed N flags sit between the partner flag and the health-plan flag.
			RegDirf01Tx = RegDirf01Tx & "|N"
			RegDirf01Tx = RegDirf01Tx & "|N"
			RegDirf01Tx = RegDirf01Tx & "|N"
			If chkIdPlanoPrivAssistSaude.Value = 1 Then
				RegDirf01Tx = RegDirf01Tx & "|S"
			Else
				RegDirf01Tx = RegDirf01Tx & "|N"
			End If
			If chkIdPagtosRefCopa.Value = 1 Then
				RegDirf01Tx = RegDirf01Tx & "|S"
			Else
				RegDirf01Tx = RegDirf01Tx & "|N"
			End If
			If chkIdPagtosRefOlimpiada.Value = 1 Then
				RegDirf01Tx = RegDirf01Tx & "|S"
			Else
				RegDirf01Tx = RegDirf01Tx & "|N"
			End If
			If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
				RegDirf01Tx = RegDirf01Tx & "|S"
			Else
				RegDirf01Tx = RegDirf01Tx & "|N"
			End If
			If IsDate6(txeDataEvento.FormattedText) Then
				RegDirf01.Dir01DataEvento = CStr((Year(txeDataEvento.FormattedText))) & Format6(Month(txeDataEvento.FormattedText), "0#") & Format6(Day(txeDataEvento.FormattedText), "0#")
				RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
			Else
				RegDirf01Tx = RegDirf01Tx & "|"
			End If
			
		End If
		
		' Closes whichever record was built with the final pipe.
		RegDirf01Tx = RegDirf01Tx & "|"
		pErro = fGravaDirf(RegDirf01Tx)
		If pErro = -1 Then
			fGeraReg1 = -1
			Exit Function
		End If
		
		fGeraReg1 = 0
		Exit Function
L0: 
		' Same handling as in fCargaDedDep, but there is no recordset to release here.
		pErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
		Select Case pErro
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraReg1 = -1
	End Function
	
	''' <summary>
	''' Trims the input and turns each listed punctuation mark into a space, keeping letters, digits
	''' and other characters; "A.B-C" gives "A B C" and empty input gives "".
	''' </summary>
	Public Function fElimEsp(ByRef ptexto As Object) As String
		
        Dim i As Short
		Dim TextoAux As String
		Dim Texto As String
		
		i = 1
		
		TextoAux = Trim(ptexto)
		
		Texto = ""
		
        Dim Letra As String
		
		' Mid returns "" once i passes the end, which ends the loop.
		While Mid(TextoAux, i, 1) <> ""
            Letra = Mid(TextoAux, i, 1)
			Select Case Letra
                Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*", "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
                    Texto = Texto & " "
                Case Else
                    Texto = Texto & Letra
			End Select
			i = i + 1
		End While 
		
		fElimEsp = Texto
		
	End Function
End Class
