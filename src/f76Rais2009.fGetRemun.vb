' Builds, for the person on the current dsetrat record, per-month and per-subgroup payroll totals
' for the period from dtInicio to DtFinal, and keeps them in form-level arrays and totals. It
' first resets that shared state. It then reads the payroll headers joined with TIPOFOLHA and
' GPRS. For each header it sums that header's detail values by subgroup into vtRais, reclassifies
' them by folha type, adds them into vtRaisGlo and records the header's link (vínculo) data by
' month. After the loop it derives the 13th-salary, commission, director, prior-notice and overall
' totals from vtRaisGlo.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class f76Rais2009
	Inherits VBLibrary.VB6Form
	
	
	''' <summary>
	''' Results go to form-level variables; the return value is 0 when the work finishes or no
	''' header matches, and -1 when no unifying branch is found or the error handler gives up.
	''' </summary>
	Private Function fGetRemun() As Short
		
		' Any runtime error jumps to L4, where the error routine's answer decides whether to retry
		' the statement, skip it or fail.
		On Error GoTo L4
		
		Dim resp As Short
		
		Dim i, j, iMesAc As Short
		Dim vlr As Double
		Dim Ref As Double
        Dim achou As Boolean
        Dim vlrData As Object = Nothing
        Dim iNroMesesTrab As Short
		Dim codGRPS, codGRPSAux As Short
		Dim dDemi, mDemi, aDemi As Short
		Dim ds, dsRubrica As ADODB.Recordset
		'''===============Preenche valores=====
		
		For i = 1 To 12
			' Every accumulator is cleared on each call, so values from the previous person never
			' carry over.
			For j = 1 To 20
				vtRaisGlo(i, j) = 0
			Next j
			vtVinc(i) = 0
			' -1 marks a free slot in vtVincDifCod; the slot search after each header stops at the
			' first -1.
			vtVincDifCod(i) = -1
			vtVincDifInscr(i) = ""
			vtVincCodGRPS(i) = 0
			vtVincSind(i) = ""
			vtVincHor(i) = ""
			vtVincHorDia(i) = 0
			vtVincTpSal(i) = ""
		Next i
		' Starting at -1 makes the first header open link number 1 whenever its codGRPS is 0 or
		' any other value except -1.
		codGRPSAux = -1
		iNroVincDif = 0
		totAdt13 = 0
		tot13Sal = 0
		vlrDiretor = 0
		mesAdt13 = 0
		mes13Sal = 0
		totComis = 0
		AvisoPrevio = 0
		totGerColab = 0
		
        '''=========================================

        Sql = "SELECT * "
        Sql = Sql & " FROM FICHAFINANC_HEADER, TIPOFOLHA, GPRS"
        Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value

        ' Unchecked limits the query to this company and branch. Checked builds an OR of every
        ' tbEmp/tbFil pair whose tbFilUni equals the branch: two matches give " AND ((A AND B) OR
        ' (C AND D))", and the closing parenthesis is added when j > 0.
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " AND fihCodEmpresa = '" & sCodEmp & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Else
            j = 0
            For i = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
                    j = j + 1
                    If j = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & tbEmp(i) & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & tbEmp(i) & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    End If
                End If
            Next i
            ' With no matching pair the filter would be left open, so the function stops with -1;
            ' the message wording depends on whether ratOrigem is "H".
            If j = 0 Then
                If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                Else
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                End If
                fGetRemun = -1
                GoTo L3
            Else
                Sql = Sql & ")"
            End If
        End If
		Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
		Sql = Sql & " AND tflCodEmpresa = '000'"
		Sql = Sql & " AND fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
		Sql = Sql & " AND fihCodGRPS = grpCodGRPS"
		' Headers are sorted by company, branch and start date, so consecutive headers with the
		' same codGRPS share one link number below.
		Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
		Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"

		ds = HSIS.BDConexao.Execute(Sql, , 0)
		If ds.EOF Then
			fGetRemun = 0
			GoTo L3
		End If
		
		While Not ds.EOF
			' One row per subgroup of group vrCodGrupo, summing this header's detail values scaled
			' by grrFatorMultipl / grrFatorDivisao; when BDClasse is 4 the columns are cast to
			' double first.
			Sql = "SELECT grrCodSubGrupo,"
			If HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR,"
				Sql = Sql & " sum(Cast(finValorReferencia as double) * grrFatorMultipl / grrFatorDivisao) AS REF"
			Else
				Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
				Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
			End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql = Sql & " WHERE grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND finCodPessoa = " & ds.Fields("fihCodPessoa").Value
			Sql = Sql & " AND finDataCompet = " & ds.Fields("fihDataCompet").Value
			Sql = Sql & " AND finTipoFolha = '" & ds.Fields("fihTipoFolha").Value & "'"
			Sql = Sql & " AND finTipoFolhaSecund = '" & ds.Fields("fihTipoFolhaSecund").Value & "'"
			Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(ds.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
			Sql = Sql & " AND finCaracFolha = " & ds.Fields("fihCaracFolha").Value
			Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY grrCodSubGrupo"
			Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
			
			dsRubrica = HSIS.BDConexao.Execute(Sql, , 0)
			
			' vtRais is cleared for each header, so each header's values reach vtRaisGlo exactly
			' once.
			For i = 1 To 12
				For j = 1 To 20
					vtRais(i, j) = 0
				Next j
			Next i
			
			' '''===============Preenche valores=====
			iMesAc = Month(ds.Fields("fihDtInicVigencia").Value)
			While Not dsRubrica.EOF
				If IsDBNull(dsRubrica.Fields("VLR").Value) Then
					vlr = 0
				Else
					vlr = oLib.CR_fFormataValor(dsRubrica.Fields("VLR").Value)
				End If
				If IsDBNull(dsRubrica.Fields("REF").Value) Then
					Ref = 0
				Else
                    Ref = oLib.CR_fFormataValor(dsRubrica.Fields("REF").Value)
				End If
				
				' The month of the header's start date picks the row: a header starting on 15
				' March writes row 3.
				i = Month(ds.Fields("fihDtInicVigencia").Value)
				j = dsRubrica.Fields("grrCodSubGrupo").Value
				' For CST0027, subgroup 16 is zeroed when the header starts after the end of the
				' termination month. A termination on 10/05 becomes 31/05, a header starting 01/06
				' gives DateDiff 1 > 0, and VLR and REF become 0.
				If HSIS.CustomID = "CST0027" And j = 16 Then
					vlrData = "" & dsetrat.Fields("pffDtRescisao").Value
					If VBLibrary.VB6Methods.IsDate6(vlrData) Then
						dDemi = Day(dsetrat.Fields("pffDtRescisao").Value)
						mDemi = Month(dsetrat.Fields("pffDtRescisao").Value)
						aDemi = Year(dsetrat.Fields("pffDtRescisao").Value)
						dDemi = oLib.CR_fUltimoDiaMes(mDemi, aDemi)
						vlrData = VBLibrary.VB6Methods.Format6(CStr(dDemi) & "/" & VBLibrary.VB6Methods.Format6(mDemi, "0#", 0, 0) & "/" & CStr(aDemi), "dd/mm/yyyy", 0, 0)
                        ''''===============================================================
                        If VBLibrary.VB6VariantMethods.DateDiff6("d", vlrData, ds.Fields("fihDtInicVigencia").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                            vlr = 0
                            Ref = 0
                        End If
					End If
				End If
				
				' Subgroups 17 and above are dropped; subgroup 16 stores the reference sum, the
				' others store the monetary sum.
				If j < 17 Then
                    If j = 16 Or j = 19 Then
                        vtRais(i, j) = Ref
                    Else
                        vtRais(i, j) = vlr
                    End If
                End If
				dsRubrica.MoveNext()
			End While
			dsRubrica.Close()
			
			
			' '''Reclassificacao dos subgrupos para folha de 13o e adiantamento
			If ds.Fields("tflTipoFolha").Value = 4 Then
				For i = 1 To 12
					
					vtRais(i, 3) = vtRais(i, 3) + vtRais(i, 1)
					vtRais(i, 1) = 0
				Next i
			End If
			If (ds.Fields("tflTipoFolha").Value = 5) Or (ds.Fields("fihTipoFolhaSecund").Value = "0701") Then
				For i = 1 To 12
					
					vtRais(i, 2) = vtRais(i, 2) + vtRais(i, 1)
					vtRais(i, 1) = 0
				Next i
			End If
			
			
			
			' '''Zerar valores(s) menor(es) que zero (<0)
			For i = 1 To 12
				For j = 1 To 20
					' Negatives are clamped per header before accumulation, so a negative net in
					' one header never reduces another header's total.
					If vtRais(i, j) < 0 Then
						vtRais(i, j) = 0
					End If
					vtRaisGlo(i, j) = vtRaisGlo(i, j) + vtRais(i, j)
				Next j
			Next i
			
			
			' codGRPS 0 stands for the branch's own link. Only when option 0 is off,
			' grpTipoRecolhimento is 2 and the CEI differs from the branch CGC does the header's
			' fihCodGrps count.
			If opAgrupColab(0).Value Then
				codGRPS = 0
			Else
				If ds.Fields("grpTipoRecolhimento").Value <> 2 Then
					codGRPS = 0
				Else
                    If dsetrat.Fields("filCGCCompleto").Value = ds.Fields("grpCodCeiRecolhCei").Value Then
                        codGRPS = 0
                    Else
                        codGRPS = ds.Fields("fihCodGrps").Value
                    End If
				End If
			End If
			' The counter moves on each change between consecutive headers, so a return to an
			' earlier code gets a new number: codes 0, 5, 0 give links 1, 2, 3.
			If codGRPS <> codGRPSAux Then
				codGRPSAux = codGRPS
				iNroVincDif = iNroVincDif + 1
			End If
			' Month-indexed link data is overwritten by later headers of the same month, so the
			' last header of a month wins.
			vtVinc(iMesAc) = iNroVincDif
			'''============
			' Pesquisa codigo do vinculo codsind dif qdo.p/outro
			achou = False
			' j ends at the slot already holding this link number, or at the first free slot,
			' which is then claimed.
			For j = 1 To VBLibrary.VB6ArrayMethods.UBound6(vtVincDifCod, 1)
				If vtVincDifCod(j) = iNroVincDif Then
					achou = True
					Exit For
				Else
					If vtVincDifCod(j) = -1 Then
						Exit For
					End If
				End If
			Next j
			If Not achou Then
				vtVincDifCod(j) = iNroVincDif
				If codGRPS = 0 Then
					' The branch's own link gets fourteen zeros; other links get the CEI formatted
					' to twelve digits.
					vtVincDifInscr(j) = New String("0", 14)
				Else
                    vtVincDifInscr(j) = VBLibrary.VB6Methods.Format6(ds.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
                End If
			End If
			vtVincCodGRPS(j) = codGRPS
			vtVincSind(iMesAc) = ds.Fields("fihCodSindicato").Value
			vtVincHor(iMesAc) = ds.Fields("fihCodHorario").Value
            vtVincHorDia(iMesAc) = oLib.CR_fFormataValor(ds.Fields("fihHorasDia").Value)
            vtVincTpSal(iMesAc) = ds.Fields("fihTipoSalario").Value
            '''=================================
            ds.MoveNext()
		End While
		
		'''======Seleciona valores p/ as rubs. sem grupo
		For i = 1 To 12
			' mesAdt13 and mes13Sal keep the last month with a nonzero value, and vlrDiretor keeps
			' only the last nonzero month's subgroup 5 instead of a sum.
			If vtRaisGlo(i, 2) <> 0 Then
				mesAdt13 = i
				totAdt13 = totAdt13 + vtRaisGlo(i, 2)
			End If
			If vtRaisGlo(i, 3) <> 0 Then
				mes13Sal = i
				tot13Sal = tot13Sal + vtRaisGlo(i, 3)
			End If
			'''tot Comissoes
			totComis = totComis + vtRaisGlo(i, 4)
			'''Verbas vlr. diretor
			If vtRaisGlo(i, 5) <> 0 Then
				vlrDiretor = vtRaisGlo(i, 5)
			End If
			'''Aviso Previo
            AvisoPrevio = AvisoPrevio + vtRaisGlo(i, 6)
			
			'''Total de Ger. de Colaboradores
			For j = 1 To 16
				' totGerColab adds subgroups 1 to 16 for all twelve months.
				totGerColab = totGerColab + vtRaisGlo(i, j)
			Next j
		Next i
		
		'''Descobre quantidade de meses trabalhados
		If Not IsDBNull(dsetrat.Fields("pffRAISNroMeses").Value) Then
			If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
				iNroMesesTrab = dsetrat.Fields("pffRAISNroMeses").Value
			Else
				iNroMesesTrab = ultMes - primMes + 1
			End If
		Else
			iNroMesesTrab = ultMes - primMes + 1
		End If
		' A zero count is raised to 1 so the division below cannot be by zero.
		If iNroMesesTrab = 0 Then
			iNroMesesTrab = 1
		End If
        totComis = totComis / iNroMesesTrab
        totComis = oLib.CR_fTrunca(totComis, 2)
		
		fGetRemun = 0
		
' Common exit: releases both recordset references and clears the shared Sql string.
L3: 
		dsRubrica = Nothing
		ds = Nothing
		Sql = ""
		Exit Function
		
L4: 
		resp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Remuneração Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
		' Answer 4 retries the failing statement and 5 continues after it; any other answer
		' returns -1 through L3.
		Select Case resp
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGetRemun = -1
		Resume L3

		Resume
	End Function
End Class
