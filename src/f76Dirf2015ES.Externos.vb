' Groups external-payee records into one set of annual DIRF totals per payee and writes each set.
' fGrvDirfExt is called with each record of dsethea after the caller has filled vtDirf with that
' record's values. While the branch, retention code and CPF or CGC stay the same, it folds vtDirf
' into vtDirfGlo. On a change it cleans and totals the held payee, tests it against the configured
' minimums and passes it to fGravaRegDirf. The held keys live in form fields between calls and are
' re-seeded from the record that caused the break. Form_Load and Form_Activate set up connections,
' options and the CPF mask, and the toolbar handler closes the form.
Option Strict Off
Option Explicit On
Partial Friend Class f76Dirf2015ES
	Inherits VBLibrary.VB6Form
    'vetor auxiliar - para zerar informacoes dependentes
	'vetor completo - valores de um dirf do colaborador
	'vetor global - valores global - totaliza dirf valores para um mesmo CPF, se houver
	
	'para quebra de pagamento
	''' <summary>
	''' Keys of the held payee. A change in branch, retention code or CPF/CGC in the current record
	''' triggers the write.
	''' </summary>
    'variável define o tipo de beneficiário
	
	
	'máscara para CPF (global) - caso seja utilizado

	Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short

		' Called per record with pPtGrv 0 to merge or break, or with pPtGrv 1 to write the held
		' payee without comparing keys. pTpPess 1 reads the identifier from behCPF and any other
		' value reads it from behCGC. Rows 1 to 13 of the matrices are accumulated and row 14 is
		' built as their total; only columns 1-7 and 21-40 move from vtDirf to vtDirfGlo. Returns
		' -1 when fGravaRegDirf fails or the error handler gives up, otherwise 0.
		Dim lPos As Short
		Dim lPosSair As Short
		Dim lPosCol As Short
		Dim Erro_Descr As String
		Dim ErrCode As Short
		
		' Any runtime error, including CDbl on a non-numeric text box, jumps to Grava_Erro.
		On Error GoTo Grava_Erro
		
		'Para subsidiar recuperação de gravações
		'pPtGrv = 0 gravação por pessoa
		'pPtGrv = 1 gravação por filial
		
		
		'************************************
		'quebra por pagamento, benefs não gravar todos os registros
		'se não mudar nada
		
		If pPtGrv = 0 Then
			'quebras por pagamento
			If opRegRec(0).Value Then 
				'regime de competencia
				filialAtu = dsethea.Fields("behNroFilial").Value
			Else 
				'regime de caixa
				filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
			End If
            'para pessoa interna e externa
            If pTpPess = 1 Then
                ' A null or all-blank CPF/CGC becomes an empty identifier, so blank records with
                ' the same branch and code merge with each other, and an empty held identifier
                ' later suppresses the write.
                If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("behCPF").Value
                End If
            Else
                If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("behCGC").Value
                End If
            End If
            'Examina se ocorreu quebra por beneficiário e só grava se ocorreu quebra ou se está liberado para
            'gravar todos os registros
			If filialAtu = filialAnt Then 
                ' All three keys must match the held ones for the record to be merged; any single
                ' difference falls through to the break path below.
                If (dsethea.Fields("behCodRetencao").Value = codRetAnt) Then
                    If identifAtu = identifAnt Then
                        ' Merge path: each row's columns 1-7 and 21-40 are added into the held
                        ' totals, and then the record's columns are zeroed so the next call starts
                        ' clean. Columns 8-20 are neither added nor cleared.
                        For lPos = 1 To 13
                            'Passamos a somar de 1 a 7 e na seqüência já a partir da coluna 21.
                            'As colunas 4 e 34 têm uma lógica especial abaixo.
                            ' ver obs tarefa 3862
                            For lPosCol = 1 To 7
                                vtDirfGlo(lPos, lPosCol) = vtDirfGlo(lPos, lPosCol) + vtDirf(lPos, lPosCol)
                            Next
                            For lPosCol = 21 To 30
                                vtDirfGlo(lPos, lPosCol) = vtDirfGlo(lPos, lPosCol) + vtDirf(lPos, lPosCol)
                            Next
                            For lPosCol = 31 To 40
                                vtDirfGlo(lPos, lPosCol) = vtDirfGlo(lPos, lPosCol) + vtDirf(lPos, lPosCol)
                            Next

                            ' Column 4 is replaced rather than summed when the record carries a
                            ' positive value. Held 100 plus record 30 becomes 130 in the loop
                            ' above, then is overwritten with 30. A record value of 0 leaves 100,
                            ' and a negative value stays subtracted through the earlier addition.
                            If vtDirf(lPos, 4) > 0 Then
                                vtDirfGlo(lPos, 4) = vtDirf(lPos, 4)
                            End If
                            vtDirf(lPos, 4) = 0
                            ' Column 34 gets the same replacement, but only when column 31 of the
                            ' record is also positive; otherwise the summed value stands.
                            If vtDirf(lPos, 31) > 0 And vtDirf(lPos, 34) > 0 Then
                                vtDirfGlo(lPos, 34) = vtDirf(lPos, 34)
                            End If
                            vtDirf(lPos, 34) = 0
                            'limpa itens de rendimentos
                            vtDirf(lPos, 1) = 0
                            vtDirf(lPos, 2) = 0
                            vtDirf(lPos, 3) = 0
                            vtDirf(lPos, 4) = 0
                            vtDirf(lPos, 5) = 0
                            vtDirf(lPos, 6) = 0
                            vtDirf(lPos, 7) = 0
                            vtDirf(lPos, 21) = 0
                            vtDirf(lPos, 22) = 0
                            vtDirf(lPos, 23) = 0
                            vtDirf(lPos, 24) = 0
                            vtDirf(lPos, 25) = 0
                            vtDirf(lPos, 26) = 0
                            vtDirf(lPos, 27) = 0

                            vtDirf(lPos, 28) = 0
                            vtDirf(lPos, 29) = 0
                            vtDirf(lPos, 30) = 0
                            vtDirf(lPos, 31) = 0
                            vtDirf(lPos, 32) = 0
                            vtDirf(lPos, 33) = 0
                            vtDirf(lPos, 34) = 0
                            vtDirf(lPos, 35) = 0
                            vtDirf(lPos, 36) = 0
                            vtDirf(lPos, 37) = 0
                            vtDirf(lPos, 38) = 0
                            vtDirf(lPos, 39) = 0
                            vtDirf(lPos, 40) = 0
                        Next lPos
                        ' Nothing is written on a merge: the function returns 0 and leaves the
                        ' held keys as they were.
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                        fGrvDirfExt = 0
                        Exit Function
                    End If
                End If
            End If
        End If
        ' Reached on a key change or when pPtGrv is 1. From here the held payee is finalised from
        ' vtDirfGlo, while vtDirf still holds the record that triggered the break.
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        'Tarefa 48841 Não zera base de calculo dos campos abonos em caso de pagamento a maior
        ' para itens de rendimentos
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
            ' For CustomID CST0041 or CST0057, each listed column is clamped to zero on its own,
            ' so a negative column 1 does not clear the other income columns. Columns 11, 14 and
            ' 16 are included here; columns 8-10, 12, 13, 15 and 17-20 are not touched.
            For lPos = 1 To 13
                If (vtDirfGlo(lPos, 1) < 0) Then
                    vtDirfGlo(lPos, 1) = 0
                End If
                If (vtDirfGlo(lPos, 2) < 0) Then
                    vtDirfGlo(lPos, 2) = 0
                End If
                If (vtDirfGlo(lPos, 3) < 0) Then
                    vtDirfGlo(lPos, 3) = 0
                End If
                If (vtDirfGlo(lPos, 4) < 0) Then
                    vtDirfGlo(lPos, 4) = 0
                End If
                If (vtDirfGlo(lPos, 5) < 0) Then
                    vtDirfGlo(lPos, 5) = 0
                End If
                If (vtDirfGlo(lPos, 6) < 0) Then
                    vtDirfGlo(lPos, 6) = 0
                End If
                If (vtDirfGlo(lPos, 7) < 0) Then
                    vtDirfGlo(lPos, 7) = 0
                End If
                If (vtDirfGlo(lPos, 11) < 0) Then
                    vtDirfGlo(lPos, 11) = 0
                End If
                If (vtDirfGlo(lPos, 14) < 0) Then
                    vtDirfGlo(lPos, 14) = 0
                End If
                If (vtDirfGlo(lPos, 16) < 0) Then
                    vtDirfGlo(lPos, 16) = 0
                End If
                If (vtDirfGlo(lPos, 21) < 0) Then
                    vtDirfGlo(lPos, 21) = 0
                End If
                If (vtDirfGlo(lPos, 22) < 0) Then
                    vtDirfGlo(lPos, 22) = 0
                End If
                If (vtDirfGlo(lPos, 23) < 0) Then
                    vtDirfGlo(lPos, 23) = 0
                End If
                If (vtDirfGlo(lPos, 24) < 0) Then
                    vtDirfGlo(lPos, 24) = 0
                End If
                If (vtDirfGlo(lPos, 25) < 0) Then
                    vtDirfGlo(lPos, 25) = 0
                End If
                If (vtDirfGlo(lPos, 26) < 0) Then
                    vtDirfGlo(lPos, 26) = 0
                End If
                If (vtDirfGlo(lPos, 27) < 0) Then
                    vtDirfGlo(lPos, 27) = 0
                End If
                If (vtDirfGlo(lPos, 28) < 0) Then
                    vtDirfGlo(lPos, 28) = 0
                End If
                If (vtDirfGlo(lPos, 29) < 0) Then
                    vtDirfGlo(lPos, 29) = 0
                End If
                If (vtDirfGlo(lPos, 30) < 0) Then
                    vtDirfGlo(lPos, 30) = 0
                End If
                If (vtDirfGlo(lPos, 31) < 0) Then
                    vtDirfGlo(lPos, 31) = 0
                End If
                If (vtDirfGlo(lPos, 32) < 0) Then
                    vtDirfGlo(lPos, 32) = 0
                End If
                If (vtDirfGlo(lPos, 33) < 0) Then
                    vtDirfGlo(lPos, 33) = 0
                End If
                If (vtDirfGlo(lPos, 34) < 0) Then
                    vtDirfGlo(lPos, 34) = 0
                End If
                If (vtDirfGlo(lPos, 35) < 0) Then
                    vtDirfGlo(lPos, 35) = 0
                End If
                If (vtDirfGlo(lPos, 36) < 0) Then
                    vtDirfGlo(lPos, 36) = 0
                End If
                If (vtDirfGlo(lPos, 37) < 0) Then
                    vtDirfGlo(lPos, 37) = 0
                End If
                If (vtDirfGlo(lPos, 38) < 0) Then
                    vtDirfGlo(lPos, 38) = 0
                End If
                If (vtDirfGlo(lPos, 39) < 0) Then
                    vtDirfGlo(lPos, 39) = 0
                End If
                If (vtDirfGlo(lPos, 40) < 0) Then
                    vtDirfGlo(lPos, 40) = 0
                End If
            Next lPos
        Else
            ' Otherwise a non-positive column 1 wipes all of columns 1-7 in that row, even
            ' positive ones, and only then can a non-positive column 11 wipe columns 11, 14 and
            ' 16. Example: column 1 = -50 and column 2 = 20 give 0 and 0 here, but 0 and 20 in the
            ' branch above. With column 1 positive, negative values in columns 2-7, 11, 14 or 16
            ' are kept.
            For lPos = 1 To 13
                ' para itens de rendimentos
                'PR7292 - verificação se a coluna de Salario líquido zerou para zerar os rendimentos
                If (vtDirfGlo(lPos, 1) <= 0) Then
                    'limpa itens de rendimentos
                    vtDirfGlo(lPos, 1) = 0
                    vtDirfGlo(lPos, 2) = 0
                    vtDirfGlo(lPos, 3) = 0
                    vtDirfGlo(lPos, 4) = 0
                    vtDirfGlo(lPos, 5) = 0
                    vtDirfGlo(lPos, 6) = 0
                    vtDirfGlo(lPos, 7) = 0
                    'PR7292 - verificação se a coluna de Décimo terceiro zerou para zerar as retenções
                    If (vtDirfGlo(lPos, 11) <= 0) Then
                        'limpa itens de retenção IR
                        vtDirfGlo(lPos, 11) = 0
                        vtDirfGlo(lPos, 14) = 0
                        vtDirfGlo(lPos, 16) = 0
                    End If
                End If
                ' Columns 21-40 are clamped one by one in both branches.
                If (vtDirfGlo(lPos, 21) < 0) Then
                    vtDirfGlo(lPos, 21) = 0
                End If
                If (vtDirfGlo(lPos, 22) < 0) Then
                    vtDirfGlo(lPos, 22) = 0
                End If
                If (vtDirfGlo(lPos, 23) < 0) Then
                    vtDirfGlo(lPos, 23) = 0
                End If
                If (vtDirfGlo(lPos, 24) < 0) Then
                    vtDirfGlo(lPos, 24) = 0
                End If
                If (vtDirfGlo(lPos, 25) < 0) Then
                    vtDirfGlo(lPos, 25) = 0
                End If
                If (vtDirfGlo(lPos, 26) < 0) Then
                    vtDirfGlo(lPos, 26) = 0
                End If
                If (vtDirfGlo(lPos, 27) < 0) Then
                    vtDirfGlo(lPos, 27) = 0
                End If
                If (vtDirfGlo(lPos, 28) < 0) Then
                    vtDirfGlo(lPos, 28) = 0
                End If
                If (vtDirfGlo(lPos, 29) < 0) Then
                    vtDirfGlo(lPos, 29) = 0
                End If
                If (vtDirfGlo(lPos, 30) < 0) Then
                    vtDirfGlo(lPos, 30) = 0
                End If
                If (vtDirfGlo(lPos, 31) < 0) Then
                    vtDirfGlo(lPos, 31) = 0
                End If
                If (vtDirfGlo(lPos, 32) < 0) Then
                    vtDirfGlo(lPos, 32) = 0
                End If
                If (vtDirfGlo(lPos, 33) < 0) Then
                    vtDirfGlo(lPos, 33) = 0
                End If
                If (vtDirfGlo(lPos, 34) < 0) Then
                    vtDirfGlo(lPos, 34) = 0
                End If
                If (vtDirfGlo(lPos, 35) < 0) Then
                    vtDirfGlo(lPos, 35) = 0
                End If
                If (vtDirfGlo(lPos, 36) < 0) Then
                    vtDirfGlo(lPos, 36) = 0
                End If
                If (vtDirfGlo(lPos, 37) < 0) Then
                    vtDirfGlo(lPos, 37) = 0
                End If
                If (vtDirfGlo(lPos, 38) < 0) Then
                    vtDirfGlo(lPos, 38) = 0
                End If
                If (vtDirfGlo(lPos, 39) < 0) Then
                    vtDirfGlo(lPos, 39) = 0
                End If
                If (vtDirfGlo(lPos, 40) < 0) Then
                    vtDirfGlo(lPos, 40) = 0
                End If
            Next lPos
        End If

        'linha 14 -> soma de todos os pagamentos emitidos em qualquer mês do ano
        For lPos = 1 To 13
            ' Row 14 is added to, not assigned, so it relies on vtDirfGlo having been fully zeroed
            ' when this payee was seeded. Columns 8-20 of row 14 are not totalled.
            For lPosCol = 1 To 7
                vtDirfGlo(14, lPosCol) = vtDirfGlo(14, lPosCol) + vtDirfGlo(lPos, lPosCol)
            Next lPosCol
            vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(lPos, 21)
            vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(lPos, 22)
            vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(lPos, 23)
            vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(lPos, 24)
            vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(lPos, 25)
            vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(lPos, 26)
            vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(lPos, 27)
            vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(lPos, 28)
            vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(lPos, 29)
            vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(lPos, 30)
            vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(lPos, 31)
            vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(lPos, 32)
            vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(lPos, 33)
            vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(lPos, 34)
            vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(lPos, 35)
            vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(lPos, 36)
            vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(lPos, 37)
            vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(lPos, 38)
            vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(lPos, 39)
            vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(lPos, 40)
        Next lPos
        ' Columns 22, 26, 27 and 28 are dropped from every row, total included, when their annual
        ' total is under txValAnualMinimo. With a minimum of 1000 and a column 22 total of 800,
        ' rows 1-14 of column 22 become 0.
        If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
            For lPosCol = 1 To 14
                vtDirfGlo(lPosCol, 22) = 0
            Next lPosCol
        End If
        If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
            For lPosCol = 1 To 14
                vtDirfGlo(lPosCol, 26) = 0
            Next lPosCol
        End If
        If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
            For lPosCol = 1 To 14
                vtDirfGlo(lPosCol, 27) = 0
            Next lPosCol
        End If
        If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
            For lPosCol = 1 To 14
                vtDirfGlo(lPosCol, 28) = 0
            Next lPosCol
        End If


        'totaliza rendimentos tributaveis isentos
        TotRendIsentos = 0
        ' Summed from row 14, columns 21-40, after the minimum check above, so columns just zeroed
        ' add nothing. The offsets 20 and 30 cover 21-30 and 31-40.
        For lPosCol = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, lPosCol + 20)
        Next lPosCol
        For lPosCol = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, lPosCol + 30)
        Next lPosCol


        ' Trecho incluído por melhoria tarefa 3441
        If codRetAnt = "0561" Then
            ' The test uses codRetAnt, the held payee's code, not the current record's. For 0561,
            ' a positive column 3 total qualifies. Otherwise, with chkExigSusp unchecked, column 1
            ' must reach txValAnualMinimo, or TotRendIsentos must be nonzero and, when
            ' chkTratamAbono is checked, must also exceed the column 23 total. Example: minimum
            ' 1000, column 1 total 900, abono checked, TotRendIsentos 300 and column 23 total 300
            ' gives 300 > 300 false, so the write is skipped.
            If vtDirfGlo(14, 3) > 0 Then
                'não considera valores menores ou retidos menores do que o mínimo anual definido na obrigação
            ElseIf chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
                    'não considera valores menores ou retidos menores do que o mínimo anual definido na obrigação
                ElseIf chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                    If (TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23)) Then
                        'não considera valores menores ou retidos menores do que o mínimo anual definido na obrigação
                    Else
                        GoTo proxColab
                    End If
                ElseIf TotRendIsentos <> 0 Then
                Else
                    GoTo proxColab
                End If
            Else
                ' With chkExigSusp checked, column 11 is added to column 1 for the minimum test,
                ' and any positive column 11 total qualifies on its own.
                If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then
                    'não considera valores menores ou retidos menores do que o mínimo anual definido na obrigação
                ElseIf vtDirfGlo(14, 11) > 0 Then
                Else
                    GoTo proxColab
                End If
            End If

        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
            ' Codes 0588 and 3208 compare against txVal with a strict greater-than instead of
            ' txValAnualMinimo, and they have no chkTratamAbono variant.
            If vtDirfGlo(14, 3) > 0 Then
            ElseIf chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
                ElseIf TotRendIsentos <> 0 Then
                Else
                    GoTo proxColab
                End If
            Else
                If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then
                ElseIf vtDirfGlo(14, 11) > 0 Then
                Else
                    GoTo proxColab
                End If
            End If
        Else

            ' Any other code qualifies with a positive column 3 or column 1 total or a nonzero
            ' TotRendIsentos; no minimum applies.
            If vtDirfGlo(14, 3) > 0 Then
            ElseIf vtDirfGlo(14, 1) > 0 Then
            ElseIf (TotRendIsentos <> 0) Then
            Else
                GoTo proxColab
            End If
        End If

        'As condições IFs acima não consideram o tratamento de regravação de informações na dirf.
        'Assume-se confiança para regravações de empresas que utilizam o campo de exigibilidade em cálculos, e
        'suas bases IR serão zeradas, caso o campo esteja desabilitado em cálculos
        If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            ' Runs only for payees that qualified. Rows 1-13 of columns 1-7 and 21-40 are zeroed
            ' before writing, while row 14 keeps the totals computed above and columns 11, 14 and
            ' 16 stay as they are.
            For lPos = 1 To 13
                vtDirfGlo(lPos, 1) = 0
                vtDirfGlo(lPos, 2) = 0
                vtDirfGlo(lPos, 3) = 0
                vtDirfGlo(lPos, 4) = 0
                vtDirfGlo(lPos, 5) = 0
                vtDirfGlo(lPos, 6) = 0
                vtDirfGlo(lPos, 7) = 0
                vtDirfGlo(lPos, 21) = 0
                vtDirfGlo(lPos, 22) = 0
                vtDirfGlo(lPos, 23) = 0
                vtDirfGlo(lPos, 24) = 0
                vtDirfGlo(lPos, 25) = 0
                vtDirfGlo(lPos, 26) = 0
                vtDirfGlo(lPos, 27) = 0
                vtDirfGlo(lPos, 28) = 0
                vtDirfGlo(lPos, 29) = 0
                vtDirfGlo(lPos, 30) = 0
                vtDirfGlo(lPos, 31) = 0
                vtDirfGlo(lPos, 32) = 0
                vtDirfGlo(lPos, 33) = 0
                vtDirfGlo(lPos, 34) = 0
                vtDirfGlo(lPos, 35) = 0
                vtDirfGlo(lPos, 36) = 0
                vtDirfGlo(lPos, 37) = 0
                vtDirfGlo(lPos, 38) = 0
                vtDirfGlo(lPos, 39) = 0
                vtDirfGlo(lPos, 40) = 0
            Next lPos
        End If


        ' DADOS PARA GRAVACAO DOS REGISTROS

        If identifAnt = "" Then
        Else
            For lPos = 1 To 14
                For lPosCol = 1 To 40
                    ' vtDirfAux is cleared over all 14 rows and 40 columns right before each
                    ' fGravaRegDirf call.
                    vtDirfAux(lPos, lPosCol) = 0 ' tarefa 47822
                Next lPosCol
            Next lPos
            ' A False result returns -1 at once and skips the re-seed below, so the held keys and
            ' vtDirfGlo still describe the payee whose write failed.
            If Not fGravaRegDirf(pTpPess) Then
                fGrvDirfExt = -1
                Exit Function
            End If
            ' Lets the form process pending window messages between payees during a long run.
            VBLibrary.VB6Methods.DoEvents6()
        End If
proxColab: 

        ' With pPtGrv 1 the function stops after the write or skip and returns 0 without
        ' re-seeding. The held keys stay as they were, vtDirfGlo keeps its cleaned totals
        ' including row 14, and vtDirf is not cleared.
        If pPtGrv = 1 Then
            Exit Function
        End If
        filialAnt = filialAtu
		' Re-seeding: the record that triggered the break becomes the new held payee. matrExtAnt
		' mirrors codPesAnt and feeds the error message.
		codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt

        'Codigo CPF/CGC
        If pTpPess = 1 Then
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If
        Else
            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If
        End If


        ' Keeps identifAtu equal to the newly held identifier.
        identifAtu = identifAnt

        'limpa variaveis para o proximo beneficiario
        'limpa o mestre para acumular informacoes por CPF
		For lPos = 1 To 14
            For lPosCol = 1 To 40
                ' The whole held matrix, including row 14 and columns 8-20, is cleared so the new
                ' payee starts from the current record alone.
                vtDirfGlo(lPos, lPosCol) = 0
            Next lPosCol
        Next lPos

        'acumula o registro atual e limpa as demais variaveis
		For lPos = 1 To 13
            For lPosCol = 1 To 7
                ' The current record is added onto zeros, so the column 4 and 34 replacement rules
                ' of the merge path do not apply to a payee's first record. vtDirf is then cleared
                ' for the caller to fill with the next record.
                vtDirfGlo(lPos, lPosCol) = vtDirfGlo(lPos, lPosCol) + vtDirf(lPos, lPosCol)
            Next lPosCol
            For lPosCol = 21 To 30
                vtDirfGlo(lPos, lPosCol) = vtDirfGlo(lPos, lPosCol) + vtDirf(lPos, lPosCol)
            Next lPosCol
            For lPosCol = 31 To 40
                vtDirfGlo(lPos, lPosCol) = vtDirfGlo(lPos, lPosCol) + vtDirf(lPos, lPosCol)
            Next lPosCol
            
            'limpa variáveis nas colunas
            vtDirf(lPos, 1) = 0
            vtDirf(lPos, 2) = 0
            vtDirf(lPos, 3) = 0
            vtDirf(lPos, 4) = 0
            vtDirf(lPos, 5) = 0
            vtDirf(lPos, 6) = 0
            vtDirf(lPos, 7) = 0
            vtDirf(lPos, 21) = 0
            vtDirf(lPos, 22) = 0
            vtDirf(lPos, 23) = 0
            vtDirf(lPos, 24) = 0
            vtDirf(lPos, 25) = 0
            vtDirf(lPos, 26) = 0
            vtDirf(lPos, 27) = 0
            vtDirf(lPos, 28) = 0
            vtDirf(lPos, 29) = 0
            vtDirf(lPos, 30) = 0
            vtDirf(lPos, 31) = 0
            vtDirf(lPos, 32) = 0
            vtDirf(lPos, 33) = 0
            vtDirf(lPos, 34) = 0
            vtDirf(lPos, 35) = 0
            vtDirf(lPos, 36) = 0
            vtDirf(lPos, 37) = 0
            vtDirf(lPos, 38) = 0
            vtDirf(lPos, 39) = 0
            vtDirf(lPos, 40) = 0

		Next lPos
		' RendSal, RendFer and RendPL are reset along with vtDirf in both the merge and re-seed
		' paths.
		RendSal = 0
		RendFer = 0
		RendPL = 0

        fGrvDirfExt = 0
		
Saida: 
		
		Exit Function
		
Grava_Erro: 
		
        ' The message uses identifAnt and matrExtAnt, which belong to the held payee. When
        ' CR_TrataErros returns 4 the failing statement is retried, 5 continues with the next
        ' statement, and any other value returns -1 through Saida.
        Erro_Descr = "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & CStr(matrExtAnt)
        ErrCode = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, Erro_Descr)
		If ErrCode = 4 Then
			Resume
		ElseIf ErrCode = 5 Then 
			Resume Next
		End If
		fGrvDirfExt = -1
		Resume Saida
		
	End Function

	
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
		
		On Error GoTo Trata_Erro
		
		' Only the SAI key is handled, and it unloads the form. Any error is shown through
		' CR_ExibeErros before the Sub ends.
		Select Case button.Key
			Case "SAI"
				
				VBLibrary.VB6Methods.Unload6(Me)
		End Select
		Exit Sub
		
Trata_Erro: 
		
		Dim rc As Short
		rc = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
		
	End Sub
	
	Private Sub Form_Activate() Handles Me.Activate
		
		Dim result As Short
		
		'máscara CPF / CGC
        result = CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat)
        ' A positive result from CR_fGetMascEdicao shows message 32, but CPFFormat is still
        ' applied to txeCPF. The mask is fetched again on every activation.
        If result > 0 Then
            CR77Lib.oErr.CR_Msg(32, 16, "Crítica")
		End If
		
		txeCPF.Format = CPFFormat
		
	End Sub
	
	Private Sub Form_Load() Handles MyBase.Load

        CR77Lib.setaHelpContextID(Me)


        Me.Top = 45
        Me.Left = 45
        'Assumes that the FMDI form will exist and that it
        'has an icon assigned to it. TO AVOID RUN-TIME ERROR,
        'ENSURE THAT YOUR MDI PARENT FORM IS ASSIGNED AN ICON!
        Me.Icon = CR77LibView.FMDI.Icon


        CRTBAR1.CR_MostraTitulo((CR77LibLogin.HSIS.MostraTituloTBar))
        CRTBAR1.CR_SetBarra(("0000000"))
        If CR77Lib.oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If
        chkGlobal.Enabled = False

        sCodEmp = CR77LibLogin.HSIS.CodEmpresa  ''004
        'cria objeto para acessar parâmetros do sistema -> codigos de retenção a serem considerados
        With oDrf
            ' oDrf and oDrfOcor both receive the login's connection and database class here.
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With

        With oDrfOcor
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With

        ' Only CustomID CST0037 or DMS0000 shows chkExigSusp, but fGrvDirfExt reads its Value
        ' whether or not it is visible.
        If (CR77LibLogin.HSIS.CustomID) = "CST0037" Or CR77LibLogin.HSIS.CustomID = "DMS0000" Then
            chkExigSusp.Visible = True
        Else
            chkExigSusp.Visible = False
        End If

        ''004
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        CR77Lib.oAudit.CR_Registra("DIRF")
        ' CR77Lib.I_ProcGeracaoAtivo is incremented on every load of this form.
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1
    End Sub
End Class
