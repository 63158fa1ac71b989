' Validates the form's MANAD parameters, asks for an output file, and builds the payroll block by
' reading payroll headers and their rubric lines from the database. Records are staged through
' oMan, which is cleared for the company first; each is saved under a key and the running sequence
' vrNrSeq, and fGravaTxMANAD runs last to write the file. For each header the loop calls
' fGeraReg0000, a K050 helper when the person or their data changes, and fGeraRegK100. It then
' writes one K300 per rubric line and one K250 summary. Form-level counters, buffers and arrays
' are reset before the loop, and the closing helpers run after it in a fixed order.
Imports VBLibrary

Partial Friend Class fManadArqMg1002
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Runs top to bottom once per click. Each validation failure selects the tab holding the bad
    ''' field, focuses it where a control is named, and returns with Exit Sub before the output file
    ''' is opened. Once the file is open, every stop jumps to Trata_Fim, so the handle, the progress
    ''' bar and the cursor are restored. A stop can be a helper returning -1, oMan.Retorno being set
    ''' after a save, or an empty query. The numeric labels on the statements are what Erl returns
    ''' in the error handler.
    ''' </summary>
    Private Sub cmdGeraArquivo_Click() Handles cmdGeraArquivo.Click
        '-->Declaração de variáveis
        Dim c, Ret, i, PosSep, iAchei As Short
        ' t is scratch text for list entries. For a folha entry it first becomes the
        ' four-character code Left(t, 2) & Mid(t, 4, 2), dropping the third character, so an entry
        ' starting "09x01" yields "0901", later matched against fihTipoFolhaSecund. When
        ' opCodFolManad(1) or (2) is set, t is reused for the number after "(Tp:". With "(Tp:" at
        ' position c and the first ")" at l, Mid takes l - (c + 5) characters from c + 5, so "(Tp:
        ' 6)" gives "6". A non-numeric or missing code stops with a message naming the folha.
        Dim t As String = ""
        ' FiltraFol is 0 when every folha entry is selected, which leaves fihTipoFolhaSecund
        ' unfiltered, and -1 otherwise, which adds an OR list of the selected codes. k is the
        ' number of selected person types and the top index of vtTpPess. The OR list on
        ' pesTipoPessoa, or on fihTipoPessoa when chkSelTipoPessoa is checked, opens its
        ' parenthesis only inside the loop, so it depends on k being above 0, which the earlier
        ' check ensures. l is the position of the first ")" in a folha entry.
        Dim FiltraFol, k, l As Short
        ' sArqTexto is the name chosen in the save dialog. Because CancelError is True, cancelling
        ' raises an error handled in Trata_Erro rather than returning an empty name. An empty name
        ' still returns before the file is opened.
        Dim sArqTexto As String = ""
        ' ArqAberto becomes -1 only right after FileOpen6 opens ArqMagto for output with record
        ' length 250. Trata_Fim therefore closes the handle only when it was really opened,
        ' including when an error raised earlier resumes at Trata_Fim.
        Dim ArqAberto As Short
        ' nRegs comes from a Count(*) over the same FROM/WHERE text Sqln that the main query uses
        ' next, so it equals the number of headers the loop will visit. The value is prefixed with
        ' "0" and converted back: 400 becomes "0400" and then 400. Zero stops with a message
        ' before any record is generated. That check also protects the division 100 / nRegs and
        ' the first read of fihDataPagto.
        Dim nRegs As Integer
        ' Percent of progress per header. Example: nRegs = 400 gives 0,25, so after 200 headers the
        ' bar shows 50.
        Dim vrPercRegsOk As Single
        ' Counts the headers processed. Both the count and the main query use the same filter
        ' string, so iConta reaches nRegs on the last header and the bar reaches 100.
        Dim iConta As Integer
        ' RubricasTot and RubricasSub hold, from index 1, the rubric codes and subgroups grouped
        ' under vrCodGrupo for subgroups 11, 12 and 19. RubricasTotProv and RubricasSubProv do the
        ' same for subgroups 21 to 29. Index 0 stays unused. Rows are read in subgroup-descending
        ' order, so when one rubric sits in two subgroups the matching loops find the higher
        ' subgroup first. An empty group stops generation, which also keeps at least one code in
        ' each array, so the BASE query always opens "AND (" before its closing ")".
        Dim RubricasTot(), RubricasSub(), RubricasTotProv(), RubricasSubProv() As Short
        ' INSSDEB is indexed directly by incident rubric code from 0 to 5000, so a code above 5000
        ' falls outside it and raises an error. An entry is "D" when basFatorMultipl is negative
        ' or basOperacao is not 0. It is "S" when the factor is not negative and the operation is
        ' 0. Rubrics absent from BASE stay empty. A "D" entry makes a K300 line subtract its value
        ' from vrTempIRR; anything else adds it.
        Dim INSSDEB() As String
        ' sitIdent maps an incident rubric code to the subgroup (11, 12 or 19) of the grouped
        ' rubric it feeds, or to 0 when it feeds none. BASE rows arrive ordered by base rubric
        ' ascending and each later row overwrites, so a rubric that feeds two grouped rubrics
        ' keeps the subgroup of the higher base code. On output, IND_BASE_IRRF is the subgroup
        ' minus 10, giving 1, 2 or 9. Any other value gives "3" and leaves vrTempIRR unchanged.
        Dim sitIdent() As Short
        ' INSSDEBPROV follows the same "D"/"S" rule as INSSDEB, but for the rubrics of subgroups
        ' 21 to 29. It decides whether a line of subgroup 21, 22 or 29 is subtracted from
        ' vrTempINS and written with IND_BASE_PS "7" instead of its own indicator.
        Dim INSSDEBPROV() As String
        ' sitIdentProv holds the social-security subgroup of each incident rubric and is filled
        ' the same way as sitIdent. Its value picks IND_BASE_PS: 21 gives "1", 22 gives "2" and 29
        ' gives "9", each switched to "7" for a "D" rubric. Subgroups 23 to 26 give "3" to "6".
        ' Anything else, including 27, 28 and 0, gives "8". Only 21, 22 and 29 change vrTempINS,
        ' so a subgroup-23 line of 500,00 is written but does not enter VL_BASE_PS.
        Dim sitIdentProv() As Short
        ' vrTpFolha caches the last fihTipoFolhaSecund for which CR_fGetTipoFolha was called;
        ' starting empty forces the first call, and iTpFolha keeps the result. The detail query
        ' repeats the header's fihTipoFolhaSecund, so iTpFolha matches the header when its K250 is
        ' built. With opCodFolManad(0), iTpFolha picks IND_FL. 1 gives "1", or "4" when
        ' fihCaracFolha is not 0. 2 gives "3". 5 gives "2", or "5" when fihCaracFolha is not 0. 3
        ' gives "4" when fihCaracFolha is 1, else "6". Anything else gives "6". For CustomID
        ' "CST0003", the code "0901" is forced to "4".
        Dim vrTpFolha As String = ""
        ' aa is the payment month whose rubric 425/650 values are held. It is set to 0 when the
        ' detail person changes, which forces those values to be cleared. It is first read from
        ' the header set before the loop, which nRegs > 0 guarantees is not empty.
        Dim aa, MesPagto As Short
        ' vrRubEmp holds the value of rubric 425 and vrRubPrev the net value of rubric 650. Detail
        ' lines are ordered by rubric code, so 425 is read before 650 in the same header. Neither
        ' value is cleared between headers of the same person that share a payment month. The 650
        ' line is written at 650 minus 425, rounded to two decimals through Format6: 1000,00 and
        ' 300,00 give 700,00. A 425 of 1000,00 or more gives 0, and that 650 line is skipped.
        Dim vrRubEmp, vrRubPrev As Double
        ' ano and mes walk the months of the period. With opCrIdent(1), the start moves back two
        ' months and the end forward two months, wrapping the year: a start in month 2 becomes
        ' month 12 of the previous year, and an end in month 11 becomes month 1 of the next year.
        ' This wider competence list is combined with a fihDataPagto filter on the exact dates, so
        ' headers of nearby competences are found when they were paid inside the period. With
        ' opCrIdent(0), nothing widens, and fihDtInicVigencia is filtered only when opEnqFol(0) is
        ' set.
        Dim ano, mes As Short
        ' DataI, DataF and DataC are yyyymm numbers built as the year followed by a two-digit
        ' month, so month 3 of year Y gives Y03. DataC steps one month at a time from DataI to
        ' DataF, adding one fihDataCompet term per month to an OR list. The dates were checked to
        ' be in order, so DataI <= DataF and the list always opens the parenthesis that is closed
        ' after the loop. A start in month 12 of one year and an end in month 5 of the next give
        ' six competences.
        Dim DataI, DataF, DataC As Integer
        ' vrCBO is the code returned for the header's fihCodCargo, left-padded with zeros to six
        ' characters, so "1234" becomes "001234". A longer code keeps only its last six
        ' characters. With a null cargo, neither COD_CBO nor DESC_CARGO is filled.
        Dim vrCBO As String = ""
        ' vrTempIRR and vrTempINS accumulate, for one header, the IRRF and social-security bases
        ' of the K300 lines written for it, adding or subtracting according to the "D" markers. A
        ' line skipped for having no incidence adds nothing, so a header that writes no K300
        ' leaves both at zero. Before the K250 they are floored at zero and formatted with 15
        ' integer digits and a comma: 1850,5 becomes "000000000001850,50" before fAjustaValor
        ' receives it. They are then reset for the next header.
        Dim vrTempIRR, vrTempINS As Double
        ' CodPessoaDet is the person whose detail lines were read last. Comparing against it,
        ' rather than PessAnt, means the 425/650 holders reset only when a non-empty detail set
        ' belongs to someone else. A header without details leaves it unchanged.
        Dim CodPessoaDet As Integer
        ' vrCPF2 is the responsible person's CPF as returned by GetTextBoxValue. An empty value
        ' skips the check. Eleven characters are checked with CR_fCalcDgCPF. Any other length, or
        ' a failed check, asks for confirmation and continues only when CR_Msg returns 6, the Yes
        ' answer; otherwise focus goes back to the CPF field.
        Dim vrCPF2 As String = ""
        ' filNroFilialAnt is the branch of the previous header, starting at 0 so the first header
        ' registers its branch. On each change, the 14-digit CNPJ, or the CEI when empTipoEmpresa
        ' is not "1", is searched in vtCNPJ from index 1 and appended only when absent. Headers
        ' come ordered by person, so a branch can reappear after others, and the search keeps
        ' vtCNPJ free of duplicates. While NroCnpj is 0, vtCNPJ is sized 0 To 0, the search runs
        ' no times, and the first id goes to index 1.
        Dim filNroFilialAnt As Short
        ' PessAnt is the person of the previous header; starting at 0 makes the first header a new
        ' person. A new person sets the termination date, category and branch afresh and calls
        ' fGeraRegK050(1). For the same person, each value is recomputed, and any difference calls
        ' fGeraRegK050(2). A termination date later than fihDtFimVigencia counts as empty; both
        ' dates are compared as "yyyy/mm/dd" text, which sorts like the dates. The category comes
        ' from CR_fGetCodOcorrGFIP, with pfuCategTrab used when that is blank.
        Dim PessAnt As Integer
        ' vrTotValor is the detail value after CR_fFormataValor. A line whose formatted value is 0
        ' is skipped, even though the query already asks for finValorMonetario > 0.
        Dim vrTotValor As Double
        ' When the For loop finds no match, iCnpj ends one past UBound, and that marks a new
        ' CNPJ/CEI. bRs becomes 1 once a K300 is saved for the header, which allows the K250.
        ' iTpFolManad is the "(Tp: n)" code of the header's folha type, 0 when it is not selected, and
        ' is mapped to IND_FL by fihCaracFolha (1→"1"/"4", 2→"2"/"5", 6→"6"/"7"). Code 3 becomes
        ' "8" in a vacation competence not starting on DtIniFerias, and any other code is written
        ' as it is.
        Dim iCnpj, bRs, NroFilialPess, iTpFolManad As Short
        ' vrCodLotTom is placed before COD_LTC when chkLotacTomador is checked, and stays empty
        ' unless grpCodRecolhimento is "150" or "155". For empTipoEmpresa "1": grpTipoRecolhimento
        ' 2 always takes grpCodCeiRecolhCei. Type 3 takes the tomador CNPJ when
        ' grpTipoEmpresaTomador is 1, or the tomador CEI otherwise, only when it differs from the
        ' branch's own number. For other companies: type 2 takes grpCodCeiRecolhCei when present
        ' and different from the branch CEI. Type 3 takes the tomador CNPJ without comparison, or
        ' the tomador CEI when different. CNPJs use 14 digits, CEIs 12. The K250 repeats these
        ' rules.
        Dim vrCodLotTom As String = ""
        ' vrCodMaoObra, vrCodMovt and vrTpPessoa are the suffixes appended to COD_RUBRICA from
        ' fihCodMaoObra, fihCodRecebimento or fihTipoPessoa when chkRubricaMDO, chkRubricaCodReceb
        ' or chkRubricaTpPessoa is checked. A null field appends nothing. The check before the
        ' file is opened allows at most one of the three, so rubric 100 with labour code 07 is
        ' written as "10007" and never carries two suffixes.
        Dim vrCodMaoObra As String = ""
        ' vrComplemento keeps COD_RUBRICA before any suffix, and vtRubGer is marked with that bare
        ' code, so "10007" marks entry 100. It also drives the rubric 650 pairing when chkInclAux
        ' is unchecked. The first pass writes 650 as a "D" line under txDesc. When vrComplemento
        ' equals txDesc, COD_RUBRICA is restored to it and control jumps to label 699000, just
        ' after sInicializaK300, so the record keeps its fields. Matching txDesc then turns it
        ' into a "P" line under txProv. The "P" indicator stops a third pass.
        Dim vrComplemento As String = ""
        Dim vrCodMovt As String = ""
        ' bFeriasCompet, DtIniFerias and DtFimFerias come from CR_fBuscaFeriasCompet for the
        ' header's person and competence, once per header that has details. Only bFeriasCompet and
        ' DtIniFerias are read here. With iTpFolha 2, a competence holding vacation whose
        ' fihDtInicVigencia is not DtIniFerias gets IND_FL "8" instead of "3", in the K300 lines
        ' and in the K250 alike.
        Dim bFeriasCompet As Boolean
        Dim DtIniFerias, DtFimFerias As Object
        Dim vrTpPessoa As String = ""

        '-->Trata erros
        On Error GoTo Trata_Erro
1000:   If Not VB6Methods.IsDate6(txeDataInicio.Text) Then
2000:       c = oErr.CR_Msg(22, 64, "Crítica")
3000:       SSTab1.Tab = 0
4000:       txeDataInicio.SetFocus()
5000:       Exit Sub
6000:   End If
7000:   If Not VB6Methods.IsDate6(txeDataFinal.Text) Then
8000:       c = oErr.CR_Msg(22, 64, "Crítica")
9000:       SSTab1.Tab = 0
10000:      txeDataFinal.SetFocus()
11000:      Exit Sub
12000:  End If
13000:  If VB6VariantMethods.DateDiff6("d", txeDataInicio.Text, txeDataFinal.Text, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
14000:      c = oErr.CR_Msg(238, 16, "Crítica")
15000:      SSTab1.Tab = 0
16000:      txeDataInicio.SetFocus()
17000:      Exit Sub
18000:  End If
19000:  '-->Verifica os Códigos de Folha selecionados
20000:  iAchei = 0
21000:  For i = 0 To lstTpFol.ListCount - 1
22000:      If lstTpFol.Selected(i) Then
23000:          t = lstTpFol.List(i)
24000:          t = Strings.Left(t, 2) & Mid(t, 4, 2)
25000:          iAchei = iAchei + 1
26000:          vtTpFol(iAchei) = t
27000:          '-->Associa o Código de Folha passado ao Tipo de Recolhimento (MANAD)
28000:          If opCodFolManad(1).Value = True Or opCodFolManad(2).Value = True Then
29000:              t = lstTpFol.List(i)
30000:              c = InStr(t, "(Tp:")
31000:              l = InStr(t, ")")
32000:              If c > 0 Then
33000:                  t = Mid(t, c + 5, l - (c + 5))
34000:                  If Not VB6Methods.IsNumeric6(t) Then
35000:                      VB6Methods.MsgBox6("Código de folha MANAD incorreto (Folha: " & vtTpFol(iAchei) & ")!", MsgBoxStyle.Critical, "Crítica")
36000:                      Exit Sub
37000:                  End If
38000:              Else
39000:                  t = "0"
40000:                  VB6Methods.MsgBox6("Código de folha MANAD incorreto (Folha: " & vtTpFol(iAchei) & ")!", MsgBoxStyle.Critical, "Crítica")
41000:                  Exit Sub
42000:              End If
43000:              vtTpFolManad(iAchei) = CShort(t)
44000:          End If
45000:      End If
46000:  Next
47000:  If iAchei = 0 Then
48000:      SSTab1.Tab = 0
49000:      c = oErr.CR_Msg(267, 16, "Crítica")
50000:      Exit Sub
51000:  End If
52000:  If iAchei = lstTpFol.ListCount Then
53000:      FiltraFol = 0
54000:  Else
55000:      FiltraFol = -1
56000:  End If
57000:  '-->Verifica os Tipos de Pessoa Selecionados
58000:  k = 0
59000:  For i = 0 To lstTpPes.ListCount - 1
60000:      If lstTpPes.Selected(i) Then
61000:          t = lstTpPes.List(i)
62000:          PosSep = InStr(t, "-")
63000:          t = Strings.Left(t, PosSep - 1)
64000:          k = k + 1
65000:          vtTpPess(k) = t
66000:      End If
67000:  Next
68000:  If k = 0 Then
69000:      c = oErr.CR_Msg(264, 64, "Crítica")
70000:      SSTab1.Tab = 0
71000:      Exit Sub
72000:  End If
73000:  '-->Abrangência
74000:  If opAbrang(2).Value Then
75000:      If Trim(txCodGRPS.Text) = "" Then
76000:          c = oErr.CR_Msg(24, 16, "Crítica")
77000:          SSTab1.Tab = 0
78000:          cmdPLst(5).SetFocus()
79000:          Exit Sub
80000:      End If
81000:  End If
82000:  '-->Rubricas de provento e desconto
83000:  If Me.chkInclAux.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
84000:      If Me.chkProcRub650.Value = 1 Then
85000:          If Trim(txProv.Text) = "" Then
86000:              c = oErr.CR_Msg(48, 16, "Crítica")
87000:              SSTab1.Tab = 1
88000:              cmdPLst(0).SetFocus()
89000:              Exit Sub
90000:          End If
91000:          If Trim(txDesc.Text) = "" Then
92000:              c = oErr.CR_Msg(48, 16, "Crítica")
93000:              SSTab1.Tab = 1
94000:              cmdPLst(1).SetFocus()
95000:              Exit Sub
96000:          End If
97000:      End If
98000:  End If
99000:  If Trim(txDenomGrupo.Text) = "" Then
100000:     c = oErr.CR_Msg(24, 16, "Crítica")
101000:     SSTab1.Tab = 1
102000:     cmdPLst(2).SetFocus()
103000:     Exit Sub
104000: End If
105000: 'Informações do responsável
106000: If Trim(txNomeResp.Text) = "" Then
107000:     c = oErr.CR_Msg(24, 64, "Crítica")
108000:     SSTab1.Tab = 2
109000:     txNomeResp.SetFocus()
110000:     Exit Sub
111000: End If
112000: If Trim(txCargo.Text) = "" Then
113000:     c = oErr.CR_Msg(24, 64, "Crítica")
114000:     SSTab1.Tab = 2
115000:     txCargo.SetFocus()
116000:     Exit Sub
117000: End If
118000: If Not VB6Methods.IsDate6(txeDtIniServ.FormattedText) Then
119000:     c = oErr.CR_Msg(22, 64, "Crítica")
120000:     SSTab1.Tab = 2
121000:     txeDtIniServ.SetFocus()
122000:     Exit Sub
123000: End If
124000: If Not VB6Methods.IsDate6(txeDtFimServ.FormattedText) Then
125000:     c = oErr.CR_Msg(22, 64, "Crítica")
126000:     SSTab1.Tab = 2
127000:     txeDtFimServ.SetFocus()
128000:     Exit Sub
129000: End If
130000: If VB6VariantMethods.DateDiff6("d", txeDtIniServ.FormattedText, txeDtFimServ.FormattedText, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
131000:     c = oErr.CR_Msg(238, 16, "Crítica")
132000:     SSTab1.Tab = 2
133000:     txeDtIniServ.SetFocus()
134000:     Exit Sub
135000: End If
136000: If CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF) <> "" Then
137000:     vrCPF2 = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
138000:     If VB6Methods.Len6(vrCPF2) = 11 Then
139000:         If Not oLib.CR_fCalcDgCPF(vrCPF2) Then
140000:             If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
141000:                 SSTab1.Tab = 2
142000:                 txeCPF.SetFocus()
143000:                 Exit Sub
144000:             End If
145000:         End If
146000:     Else
147000:         If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
148000:             SSTab1.Tab = 2
149000:             txeCPF.SetFocus()
150000:             Exit Sub
151000:         End If
152000:     End If
153000: End If
154000: '-->Guarda os dados do responsável
155000: vtResp(LocResp).NomeResp = txNomeResp.Text
156000: vtResp(LocResp).Cargo = txCargo.Text
157000: vtResp(LocResp).DtIniServ = txeDtIniServ.FormattedText
158000: vtResp(LocResp).DtFimServ = txeDtFimServ.FormattedText
159000: vtResp(LocResp).CGC = txeCGC.Text
160000: vtResp(LocResp).CPF = txeCPF.Text
161000: vtResp(LocResp).Telefone = txTelefone.Text
162000: vtResp(LocResp).Fax = txFax.Text
163000: vtResp(LocResp).EmailResp = txEmailResp.Text
164000:
165000: If (chkRubricaMDO.Value = 1 And chkRubricaCodReceb.Value = 1) Or (chkRubricaMDO.Value = 1 And chkRubricaTpPessoa.Value = 1) Or (chkRubricaCodReceb.Value = 1 And chkRubricaTpPessoa.Value = 1) Then
166000:     VB6Methods.MsgBox6("Somente uma das formas de concatenação da rubrica pode ser selecionado!", MsgBoxStyle.Critical, "Crítica")
167000:     SSTab1.Tab = 3
168000:     Exit Sub
169000: End If
170000:
171000: If chkRubricaMDO.Value = 1 Then
172000:     sCarregaTpMDO()
173000: End If
174000:
175000: If chkRubricaCodReceb.Value = 1 Then
176000:     sCarregaTpCodReceb()
177000: End If
178000:
179000: If chkRubricaTpPessoa.Value = 1 Then
180000:     sCarregaTpPessoa()
181000: End If
182000:
185000: '-->Prepara o arquivo de Saída
186000: ArqAberto = 0
187000: oCmDialog.DialogTitle = "Salva arquivo MANAD"
188000: oCmDialog.Filter = "MANAD"
189000: oCmDialog.FileName = "MANAD"
190000: oCmDialog.InitDir = ""
191000: oCmDialog.CancelError = True
192000: oCmDialog.Action = 2
193000: VB6Methods.DoEvents6()
194000: Me.Refresh()
195000: sArqTexto = oCmDialog.FileName
196000: If sArqTexto = "" Then
197000:     Exit Sub
198000: End If
199000: ArqMagto = VB6FileMethods.FreeFile6(0)
200000: VB6FileMethods.FileOpen6(ArqMagto, sArqTexto, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 250)
201000: ArqAberto = -1
202000: '-->Variável MousePointer
203000: MyBase.MousePointer = VBRUN.MousePointerConstants.vbHourglass
204000: '-->Limpa a geração anterior da empresa
205000: With oMan
206000:     .CodEmpresa = HSIS.CodEmpresa
207000:     .Exclui()
208000: End With
209000:
210000: '-->Monta um array com as rubricas utilizadas para a base do IRRF
211000: Sql = "SELECT * FROM GRUPAMENTO_RUBRICA"
212000: Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "'"
213000: Sql = Sql & " AND grrCodGrupo = " & CStr(vrCodGrupo)
214000: Sql = Sql & " AND (grrCodSubGrupo = 11 OR grrCodSubGrupo = 12 OR grrCodSubGrupo = 19)"
215000: Sql = Sql & " ORDER BY grrCodSubGrupo DESC, grrCodigoRubrica ASC"
216000: dset = HSIS.BDConexao.Execute(Sql)
217000: If dset.EOF Then
218000:     VB6Methods.MsgBox6("O grupo de rubricas para o MANAD não está montado corretamente!", MsgBoxStyle.Critical, "Crítica")
219000:     GoTo Trata_Fim
220000: End If
221000:
222000: i = 0
223000: Do While Not dset.EOF
224000:     i = i + 1
225000:     ReDim Preserve RubricasTot(i)
226000:     ReDim Preserve RubricasSub(i)
227000:     RubricasTot(i) = dset.Fields("grrCodigoRubrica").Value
228000:     RubricasSub(i) = dset.Fields("grrCodSubGrupo").Value
229000:     dset.MoveNext()
230000: Loop
231000: '-->Monta um array com a situação de incidência de cada rubrica
232000: Sql = "SELECT * FROM BASE"
233000: Sql = Sql & " WHERE basCodEmpresa='" & P_EmpRubrica & "'"
234000: For i = 1 To VB6ArrayMethods.UBound6(RubricasTot, 1)
235000:     If i = 1 Then
236000:         Sql = Sql & " AND (basCodigoRubricaBase = " & CStr(RubricasTot(i))
237000:     Else
238000:         Sql = Sql & " OR basCodigoRubricaBase = " & CStr(RubricasTot(i))
239000:     End If
240000: Next
241000: Sql = Sql & ")"
242000: Sql = Sql & " ORDER BY basCodigoRubricaBase ASC, basCodigoRubricaIncid ASC"
243000: dset = HSIS.BDConexao.Execute(Sql)
244000: ReDim INSSDEB(5000)
245000: ReDim sitIdent(5000)
246000: Do While Not dset.EOF
247000:     For i = 1 To VB6ArrayMethods.UBound6(RubricasTot, 1)
248000:         If dset.Fields("basCodigoRubricaBase").Value = RubricasTot(i) Then
249000:             sitIdent(dset.Fields("basCodigoRubricaIncid").Value) = RubricasSub(i)
250000:             Exit For
251000:         End If
252000:     Next
253000:     '-->Verifica o débito
254000:     If dset.Fields("basFatorMultipl").Value < 0 Then
255000:         INSSDEB(dset.Fields("basCodigoRubricaIncid").Value) = "D"
256000:     Else
257000:         If dset.Fields("basOperacao").Value = 0 Then
258000:             INSSDEB(dset.Fields("basCodigoRubricaIncid").Value) = "S"
259000:         Else
260000:             INSSDEB(dset.Fields("basCodigoRubricaIncid").Value) = "D"
261000:         End If
262000:     End If
263000:     dset.MoveNext()
264000: Loop
265000:
266000: '-->Monta um array com as rubricas utilizadas para a base da previdência
267000: Sql = "SELECT * FROM GRUPAMENTO_RUBRICA"
268000: Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "'"
269000: Sql = Sql & " AND grrCodGrupo = " & CStr(vrCodGrupo)
270000: Sql = Sql & " AND (grrCodSubGrupo >= 21 AND grrCodSubGrupo <= 29)"
271000: Sql = Sql & " ORDER BY grrCodSubGrupo DESC, grrCodigoRubrica ASC"
272000: dset = HSIS.BDConexao.Execute(Sql)
273000: If dset.EOF Then
274000:     VB6Methods.MsgBox6("O grupo de rubricas para o MANAD não está montado corretamente!", MsgBoxStyle.Critical, "Crítica")
275000:     GoTo Trata_Fim
276000: End If
277000:
278000: i = 0
279000: Do While Not dset.EOF
280000:     i = i + 1
281000:     ReDim Preserve RubricasTotProv(i)
282000:     ReDim Preserve RubricasSubProv(i)
283000:     RubricasTotProv(i) = dset.Fields("grrCodigoRubrica").Value
284000:     RubricasSubProv(i) = dset.Fields("grrCodSubGrupo").Value
285000:     dset.MoveNext()
286000: Loop
287000: '-->Monta um array com a situação de incidência de cada rubrica
288000: Sql = "SELECT * FROM BASE"
289000: Sql = Sql & " WHERE basCodEmpresa='" & P_EmpRubrica & "'"
290000: For i = 1 To VB6ArrayMethods.UBound6(RubricasTotProv, 1)
291000:     If i = 1 Then
292000:         Sql = Sql & " AND (basCodigoRubricaBase = " & CStr(RubricasTotProv(i))
293000:     Else
294000:         Sql = Sql & " OR basCodigoRubricaBase = " & CStr(RubricasTotProv(i))
295000:     End If
296000: Next
297000: Sql = Sql & ")"
298000: Sql = Sql & " ORDER BY basCodigoRubricaBase ASC, basCodigoRubricaIncid ASC"
299000: dset = HSIS.BDConexao.Execute(Sql)
300000: ReDim INSSDEBPROV(5000)
301000: ReDim sitIdentProv(5000)
302000: Do While Not dset.EOF
303000:     For i = 1 To VB6ArrayMethods.UBound6(RubricasTotProv, 1)
304000:         If dset.Fields("basCodigoRubricaBase").Value = RubricasTotProv(i) Then
305000:             sitIdentProv(dset.Fields("basCodigoRubricaIncid").Value) = RubricasSubProv(i)
306000:             Exit For
307000:         End If
308000:     Next
309000:     If dset.Fields("basFatorMultipl").Value < 0 Then
310000:         INSSDEBPROV(dset.Fields("basCodigoRubricaIncid").Value) = "D"
311000:     Else
312000:         If dset.Fields("basOperacao").Value = 0 Then
313000:             INSSDEBPROV(dset.Fields("basCodigoRubricaIncid").Value) = "S"
314000:         Else
315000:             INSSDEBPROV(dset.Fields("basCodigoRubricaIncid").Value) = "D"
316000:         End If
317000:     End If
318000:     dset.MoveNext()
319000: Loop
320000: '-->Calcula os Ano e Mês dos Intervalos
321000: ano = Year(txeDataInicio.Text)
322000: mes = Month(txeDataInicio.Text)
323000: If opCrIdent(1).Value Then
324000:     mes = mes - 1
325000:     If mes = 0 Then
326000:         mes = 12
327000:         ano = ano - 1
328000:     End If
329000:     mes = mes - 1
330000:     If mes = 0 Then
331000:         mes = 12
332000:         ano = ano - 1
333000:     End If
334000: End If
335000: DataI = CInt(CStr(ano) & VB6Methods.Format6(mes, "0#", 0, 0))
336000:
337000: ano = Year(txeDataFinal.Text)
338000: mes = Month(txeDataFinal.Text)
339000: If opCrIdent(1).Value Then
340000:     mes = mes + 1
341000:     If mes = 13 Then
342000:         mes = 1
343000:         ano = ano + 1
344000:     End If
345000:     mes = mes + 1
346000:     If mes = 13 Then
347000:         mes = 1
348000:         ano = ano + 1
349000:     End If
350000: End If
351000: DataF = CInt(CStr(ano) & VB6Methods.Format6(mes, "0#", 0, 0))
352000: '-->Constrói a String de acesso
353000: Sqln = " FROM FICHAFINANC_HEADER" & HSIS.WithNolock & ", "
354000: Sqln = Sqln & " FILIAL, PESSOA_PESS, PESSOA_FISICA, PESSOA_FUNC, PESSOA_FIS_FUNC, LOTACAO, GPRS, EMPRESA"
355000: Sqln = Sqln & " WHERE fihCodEmpresa = '" & HSIS.CodEmpresa & "'"
356000: Sqln = Sqln & " AND fihCodEmpresa = filCodEmpresa"
357000: Sqln = Sqln & " AND fihNroFilial = filNroFilial"
358000: Sqln = Sqln & " AND fihCodPessoa = pfiCodPessoa"
359000: Sqln = Sqln & " AND fihCodPessoa = pfuCodPessoa"
360000: Sqln = Sqln & " AND fihCodPessoa = pffCodPessoa"
361000: Sqln = Sqln & " AND fihCodPessoa = pesCodPessoa"
362000: Sqln = Sqln & " AND fihCodEmpresa = grpCodEmpresa"
363000: Sqln = Sqln & " AND fihCodGrps = grpCodGrps"
364000: Sqln = Sqln & " AND fihCodEmpresa = empCodEmpresa"
365000: Sqln = Sqln & " AND fihCodLotacao = lotCodLotacao"
366000: Sqln = Sqln & " AND lotCodEmpresa = '" & P_EmpLotac & "'"
367000: '-->Monta as competências do intervalo
368000: ano = Year(txeDataInicio.Text)
369000: mes = Month(txeDataInicio.Text)
370000: If opCrIdent(1).Value Then
371000:     mes = mes - 1
372000:     If mes = 0 Then
373000:         mes = 12
374000:         ano = ano - 1
375000:     End If
376000:     mes = mes - 1
377000:     If mes = 0 Then
378000:         mes = 12
379000:         ano = ano - 1
380000:     End If
381000: End If
382000: DataC = DataI
383000: Do While DataC <= DataF
384000:     If DataC = DataI Then
385000:         Sqln = Sqln & " AND (fihDataCompet = " & CStr(DataC)
386000:     Else
387000:         Sqln = Sqln & " OR  fihDataCompet = " & CStr(DataC)
388000:     End If
389000:     mes = mes + 1
390000:     If mes = 13 Then
391000:         mes = 1
392000:         ano = ano + 1
393000:     End If
394000:     DataC = CInt(CStr(ano) & VB6Methods.Format6(mes, "0#", 0, 0))
395000: Loop
396000: Sqln = Sqln & ")"
397000: If FiltraFol = -1 Then
398000:     For i = 1 To iAchei
399000:         If i = 1 Then
400000:             Sqln = Sqln & " AND (fihTipoFolhaSecund = '" & vtTpFol(i) & "'"
401000:         Else
402000:             Sqln = Sqln & " OR fihTipoFolhaSecund = '" & vtTpFol(i) & "'"
403000:         End If
404000:     Next
405000:     If iAchei > 0 Then
406000:         Sqln = Sqln & ")"
407000:     End If
408000: End If
409000: '-->Verifica o Tipo de Pessoa
410000: For i = 1 To k
411000:     If chkSelTipoPessoa.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
412000:         If i = 1 Then
413000:             Sqln = Sqln & " AND (pesTipoPessoa = '" & vtTpPess(i) & "'"
414000:         Else
415000:             Sqln = Sqln & " OR pesTipoPessoa = '" & vtTpPess(i) & "'"
416000:         End If
417000:     Else
418000:         If i = 1 Then
419000:             Sqln = Sqln & " AND (fihTipoPessoa = '" & vtTpPess(i) & "'"
420000:         Else
421000:             Sqln = Sqln & " OR fihTipoPessoa = '" & vtTpPess(i) & "'"
422000:         End If
423000:     End If
424000: Next
425000: Sqln = Sqln & ")"
426000: '-->Abrangência
427000: If opAbrang(1).Value Then
428000:     Sqln = Sqln & " AND fihNroFilial = " & CStr(Val(cbFilial.Text))
429000: ElseIf opAbrang(2).Value Then
430000:     Sqln = Sqln & " AND fihCodGRPS = " & CStr(Val(Me.txCodGRPS.Text))
431000: End If
432000: If opCrIdent(0).Value Then
433000:     If opEnqFol(0).Value = True Then
434000:         Sqln = Sqln & " AND  fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(txeDataInicio.Text, HSIS.BDClasse)
435000:         Sqln = Sqln & " AND " & oLib.CR_FormatData(txeDataFinal.Text, HSIS.BDClasse)
436000:     End If
437000: Else
438000:     Sqln = Sqln & " AND  fihDataPagto BETWEEN " & oLib.CR_FormatData(txeDataInicio.Text, HSIS.BDClasse)
439000:     Sqln = Sqln & " AND " & oLib.CR_FormatData(txeDataFinal.Text, HSIS.BDClasse)
440000: End If
441000: Sql = "SELECT Count(*) AS C" & Sqln
442000: dsethd = HSIS.BDConexao.Execute(Sql)
443000: '-->Conta os registros lidos e calcula o porcentual do Progress Bar
444000: nRegs = 0
445000: If Not dsethd.EOF Then
446000:     nRegs = 0 & dsethd.Fields("c").Value
447000: End If
448000: If nRegs = 0 Then
449000:     c = oErr.CR_Msg(289, 16, "Crítica")
450000:     GoTo Trata_Fim
451000: End If
452000: '-->Variáveis de progresso da rotina
453000: vrPercRegsOk = 100 / nRegs
454000: iConta = 0
455000:
456000: Sql = "SELECT  FICHAFINANC_HEADER.* , FILIAL.*,"
457000: Sql = Sql & " PESSOA_PESS.pesNomeExtenso, PESSOA_FISICA.pfiDataNascim, PESSOA_FISICA.pfiCPFNumeroDigito,"
458000: Sql = Sql & " PESSOA_FISICA.pfiPISNumeroDigito, PESSOA_FUNC.pfuCategTrab, PESSOA_FUNC.pfuOcorrencia,"
459000: Sql = Sql & " PESSOA_FUNC.pfuDtInicioContrato, PESSOA_FIS_FUNC.pffDtRescisao, LOTACAO.lotDenominacao,"
460000: Sql = Sql & " EMPRESA.*, grpTipoRecolhimento, grpRazaoSocialTomador, grpTipoEmpresaTomador,"
461000: Sql = Sql & " grpCodCGCTomador, grpCodCeiTomador, grpTipoRecolhCei, grpCodCeiRecolhCei, grpCodRecolhimento"
462000: Sql = Sql & Sqln
463000: Sql = Sql & " ORDER BY fihCodPessoa ASC, fihDataPagto ASC"
464000: dsethd = HSIS.BDConexao.Execute(Sql)
465000: '-->Inicializa a Progress Bar
466000: c = CR77LibView.CR_fSetProgresso("Manad (V.1.0.0.2./V.1.0.0.3.)...", 2, "Inicializando  Fase 1/2... ", "", 0)
467000: '-->Zera o sequencial dos registros gravados
468000: vrNrSeq = 0
469000:
470000: vrTpFolha = ""
471000:
472000: aa = Month(dsethd.Fields("fihDataPagto").Value)
473000: vrRubEmp = 0
474000: vrRubPrev = 0
475000:
476000: vrTempIRR = 0
477000: vrTempINS = 0
478000: '-->Zera os acumuladores dos registros
479000: TtReg0000 = 0
480000: TtReg0001 = 0
481000: TtReg0100 = 0
482000: TtReg0990 = 0
483000: TtRegK001 = 0
484000: TtRegK050 = 0
485000: TtRegK100 = 0
486000: TtRegK150 = 0
487000: TtRegK200 = 0
488000: TtRegK250 = 0
489000: TtRegK300 = 0
490000: TtRegK990 = 0
491000: TtReg9001 = 0
492000: TtReg9900 = 0
493000: TtReg9990 = 0
494000: TtReg9999 = 0
495000:
496000: TtRegBl0 = 0
497000: TtRegBlK = 0
498000: TtRegBl9 = 0
499000:
500000: ReDim vtRubGer(5000)
501000:
502000: NroCnpj = 0
503000:
504000: filNroFilialAnt = 0
505000:
506000: Ret = fGeraReg0001()
507000: If Ret = -1 Then GoTo Trata_Fim
509000: Ret = fGeraReg0100()
510000: If Ret = -1 Then GoTo Trata_Fim
512000: Ret = fGeraRegK001()
513000: If Ret = -1 Then GoTo Trata_Fim
515000: PessAnt = 0
517000: Do While Not dsethd.EOF
518000:     If filNroFilialAnt <> dsethd.Fields("fihNroFilial").Value Then
519000:         'Caso não haja nenhum CNPJ/CEI, cria o vetor vazio
520000:         If NroCnpj = 0 Then
521000:             ReDim Preserve vtCNPJ(0 To 0)
522000:         End If
523000:         For iCnpj = 1 To VB6ArrayMethods.UBound6(vtCNPJ, 1)
524000:             If dsethd.Fields("empTipoEmpresa").Value = "1" Then
525000:                 If vtCNPJ(iCnpj) = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0) Then
526000:                     Exit For
527000:                 End If
528000:             Else
529000:                 If vtCNPJ(iCnpj) = VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "00000000000000", 0, 0) Then
530000:                     Exit For
531000:                 End If
532000:             End If
533000:         Next
534000:         'Sai do laço com um valor acima do limite de elementos do array
535000:         If iCnpj > VB6ArrayMethods.UBound6(vtCNPJ, 1) Then
536000:             NroCnpj = NroCnpj + 1
537000:             ReDim Preserve vtCNPJ(0 To NroCnpj)
538000:             If dsethd.Fields("empTipoEmpresa").Value = "1" Then
539000:                 vtCNPJ(NroCnpj) = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
540000:             Else
541000:                 vtCNPJ(NroCnpj) = VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "00000000000000", 0, 0)
542000:             End If
543000:         End If
544000:
545000:         filNroFilialAnt = dsethd.Fields("fihNroFilial").Value
546000:     End If
547000:
548000:     '-->TIPO REGISTRO 0000
549000:     Ret = fGeraReg0000()
550000:     If Ret = -1 Then GoTo Trata_Fim
551000:
552000:     '-->Verifica mudança de pessoa
553000:     If dsethd.Fields("fihCodPessoa").Value <> PessAnt Then
555000:         If IsDBNull(dsethd.Fields("pffDtRescisao").Value) Then
556000:             dataRescAnt = ""
557000:         Else
558000:             If VB6Methods.Format6(dsethd.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(dsethd.Fields("fihDtFimVigencia").Value, "yyyy/mm/dd", 0, 0) Then
559000:                 dataRescAnt = ""
560000:             Else
561000:                 dataRescAnt = dsethd.Fields("pffDtRescisao").Value
562000:             End If
563000:         End If
564000:         dataResc = dataRescAnt
565000:         c = oModObj.CR_fGetCodOcorrGFIP(dsethd.Fields("fihCodPessoa").Value, dsethd.Fields("fihDtInicVigencia").Value, dsethd.Fields("fihDtFimVigencia").Value, categ, 1)
566000:         If Trim(categ) = "" Then
567000:             categ = If(IsDBNull(dsethd.Fields("pfuCategTrab").Value), "", dsethd.Fields("pfuCategTrab").Value)
568000:         End If
569000:         categAnt = categ
570000:
571000:         NroFilialPess = dsethd.Fields("fihNroFilial").Value
572000:
573000:         PessAnt = dsethd.Fields("fihCodPessoa").Value
574000:         Ret = fGeraRegK050(1)
575000:         If Ret = -1 Then GoTo Trata_Fim
576000:     Else
577000:         atualiz = 0
578000:         If IsDBNull(dsethd.Fields("pffDtRescisao").Value) Then
579000:             dataResc = ""
580000:         Else
581000:             If VB6Methods.Format6(dsethd.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(dsethd.Fields("fihDtFimVigencia").Value, "yyyy/mm/dd", 0, 0) Then
582000:                 dataResc = ""
583000:             Else
584000:                 dataResc = dsethd.Fields("pffDtRescisao").Value
585000:             End If
586000:         End If
587000:         If dataResc <> dataRescAnt Then
588000:             atualiz = 1
589000:             dataRescAnt = dataResc
590000:         End If
591000:         c = oModObj.CR_fGetCodOcorrGFIP(dsethd.Fields("fihCodPessoa").Value, dsethd.Fields("fihDtInicVigencia").Value, dsethd.Fields("fihDtFimVigencia").Value, categ, 1)
592000:         If Trim(categ) = "" Then
593000:             categ = If(IsDBNull(dsethd.Fields("pfuCategTrab").Value), "", dsethd.Fields("pfuCategTrab").Value)
594000:         End If
595000:         If categ <> categAnt Then
596000:             atualiz = 1
597000:             categAnt = categ
598000:         End If
599000:         'Verifica se a filial mudou de um mês para o outro
600000:         If dsethd.Fields("fihNroFilial").Value <> NroFilialPess Then
601000:             atualiz = 1
602000:             NroFilialPess = dsethd.Fields("fihNroFilial").Value
603000:         End If
604000:
605000:         If atualiz = 1 Then
606000:             Ret = fGeraRegK050(2)
607000:             If Ret = -1 Then GoTo Trata_Fim
608000:         End If
609000:     End If
610000:
611000:     'Grava o registro K100
612000:     Ret = fGeraRegK100()
613000:     If Ret = -1 Then GoTo Trata_Fim
614000:     '-->Lançamentos da folha da pessoa
615000:     Sqln = " FROM FICHAFINANC_HEADER" & HSIS.WithNolock & ",FICHAFINANC_DETALHE" & HSIS.WithNolock & ",RUBRICA "
616000:     Sqln = Sqln & " WHERE "
617000:     Sqln = Sqln & " fihCodPessoa = finCodPessoa"
618000:     Sqln = Sqln & " AND fihDataCompet = finDataCompet"
619000:     Sqln = Sqln & " AND fihTipoFolha = finTipoFolha"
620000:     Sqln = Sqln & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
621000:     Sqln = Sqln & " AND fihDtInicVigencia = finDtInicVigencia"
622000:     Sqln = Sqln & " AND fihCaracFolha = finCaracFolha"
623000:     Sqln = Sqln & " AND fihCodPessoa = " & dsethd.Fields("fihCodPessoa").Value
624000:     Sqln = Sqln & " AND fihDataCompet = " & dsethd.Fields("fihDataCompet").Value
625000:     Sqln = Sqln & " AND fihTipoFolha = '" & dsethd.Fields("fihTipoFolha").Value & "'"
626000:     Sqln = Sqln & " AND fihTipoFolhaSecund = '" & dsethd.Fields("fihTipoFolhaSecund").Value & "'"
627000:     Sqln = Sqln & " AND fihDtInicVigencia = " & oLib.CR_FormatData(dsethd.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
628000:     Sqln = Sqln & " AND fihCaracFolha = " & dsethd.Fields("fihCaracFolha").Value
629000:     Sqln = Sqln & " AND finCodigoRubrica = rubCodigoRubrica"
630000:     If Me.chkInclAux.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
631000:         If Me.chkProcRub650.Value = 1 Then
632000:             Sqln = Sqln & " AND (rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
633000:         Else
634000:             Sqln = Sqln & " AND (rubTipo = 'P' OR rubTipo = 'D')"
635000:         End If
636000:     Else
637000:         If Me.chkProcRub650.Value = 1 Then
638000:             Sqln = Sqln & " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
639000:         Else
640000:             Sqln = Sqln & " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D')"
641000:             Sqln = Sqln & " AND rubCodigoRubrica <> 650"
642000:         End If
643000:     End If
644000:
645000:     Sqln = Sqln & " AND finValorMonetario > 0"
646000:
647000:     Sql = "SELECT  FICHAFINANC_HEADER.*, FICHAFINANC_DETALHE.*, RUBRICA.rubTipo"
648000:     Sql = Sql & Sqln
649000:     Sql = Sql & " ORDER BY finCodigoRubrica ASC"
650000:     dset = HSIS.BDConexao.Execute(Sql)
651000:     '-->Inicialização de Totalizadores de Pessoa
652000:     If Not dset.EOF Then
653000:         If dset.Fields("fihCodPessoa").Value <> CodPessoaDet Then
654000:             aa = 0
655000:             CodPessoaDet = dset.Fields("fihCodPessoa").Value
656000:         End If
657000:     Else
658000:         GoTo Trata_Prox2
659000:     End If
660000:
661000:     bFeriasCompet = oModObj.CR_fBuscaFeriasCompet(dsethd.Fields("fihCodPessoa").Value, dsethd.Fields("fihDataCompet").Value, DtIniFerias, DtFimFerias)
662000:
663000:     bRs = 0
664000:     '--> Faz a leitura da FICHAFINANC
665000:     Do While Not dset.EOF
666000:         vrTotValor = oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
667000:         If vrTotValor = 0 Then
668000:             GoTo Trata_Prox
669000:         End If
670000:         MesPagto = Month(dset.Fields("fihDataPagto").Value)
671000:         If MesPagto <> aa Then
672000:             vrRubEmp = 0
673000:             vrRubPrev = 0
674000:             aa = Month(dset.Fields("fihDataPagto").Value)
675000:         End If
676000:         If dset.Fields("finCodigoRubrica").Value = 425 Then
677000:             vrRubEmp = oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
678000:         End If
679000:         If dset.Fields("finCodigoRubrica").Value = 650 Then
680000:             vrRubPrev = oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
681000:             If vrRubEmp <> 0 Then
682000:                 vrRubPrev = VB6Methods.Format6(vrRubPrev - vrRubEmp, "#,##0.00", 0, 0)
683000:             End If
684000:             If vrRubPrev < 0 Then
685000:                 vrRubPrev = 0
686000:             End If
687000:             If vrRubPrev = 0 Then
688000:                 GoTo Trata_Prox
689000:             End If
690000:         End If
691000:
' Each detail line builds one K300 in RegK300, which sInicializaK300 resets. CNPJ/CEI, IND_FL and
' lotação come from the header. COD_REG_TRAB is fihCodPessoa with opRegEmp(0), otherwise
' fihNroMatrExterno. DT_COMP is a two-digit month followed by the year padded to four digits, or
' "13" plus the year for iTpFolha 5. Lines other than 650 keep rubTipo "P" or "D" and turn any
' other type into "O". An "O" line with IRRF indicator "3" and social-security indicator "8" is
' not written. Fields are joined with "|", and with chkCtaCtblK300 the account that fGeraRegK200
' leaves in sK300ContaContabil is appended.
Trata_Tipo_Folha:
692000:         '-->Prepara o Tipo de Folha
693000:         If dset.Fields("fihTipoFolhaSecund").Value <> vrTpFolha Then
694000:             iTpFolha = oModObj.CR_fGetTipoFolha(P_EmpTpFolha, dset.Fields("fihTipoFolhaSecund").Value)
695000:             vrTpFolha = dset.Fields("fihTipoFolhaSecund").Value
696000:         End If
697000:
698000:         sInicializaK300()
699000:         '--> ID 1
700000:         RegK300.REG.Value = "K300"
701000:         '-->ID 2-->CNPJ/CEI
702000:         If dsethd.Fields("empTipoEmpresa").Value = "1" Then
703000:             If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then
704000:                 RegK300.CNPJCEI = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
705000:             End If
706000:         Else
707000:             If Not IsDBNull(dsethd.Fields("filCEINumero").Value) Then
708000:                 RegK300.CNPJCEI = VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0)
709000:             End If
710000:         End If
711000:         '-->ID 3-->Tipo de Folha
712000:         If opCodFolManad(0).Value Then
713000:             If iTpFolha = 1 Then
714000:                 If dsethd.Fields("fihCaracFolha").Value = 0 Then
715000:                     RegK300.IND_FL.Value = "1"
716000:                 Else
717000:                     RegK300.IND_FL.Value = "4"
718000:                 End If
719000:             ElseIf iTpFolha = 2 Then
720000:                 If bFeriasCompet = False Then
721000:                     RegK300.IND_FL.Value = "3"
722000:                 Else
723000:                     If dsethd.Fields("fihDtInicVigencia").Value = DtIniFerias Then
724000:                         RegK300.IND_FL.Value = "3"
725000:                     Else
726000:                         RegK300.IND_FL.Value = "8"
727000:                     End If
728000:                 End If
729000:             ElseIf iTpFolha = 5 Then
730000:                 If dsethd.Fields("fihCaracFolha").Value = 0 Then
731000:                     RegK300.IND_FL.Value = "2"
732000:                 Else
733000:                     RegK300.IND_FL.Value = "5"
734000:                 End If
735000:             ElseIf iTpFolha = 3 Then
736000:                 If dsethd.Fields("fihCaracFolha").Value = 1 Then
737000:                     RegK300.IND_FL.Value = "4"
738000:                 Else
739000:                     RegK300.IND_FL.Value = "6"
740000:                 End If
741000:             Else
742000:                 RegK300.IND_FL.Value = "6"
743000:             End If
744000:             If HSIS.CustomID = "CST0003" Then
745000:                 If vrTpFolha = "0901" Then
746000:                     RegK300.IND_FL.Value = "4"
747000:                 End If
748000:             End If
749000:         Else
750000:             iTpFolManad = 0
751000:             For i = 1 To iAchei
752000:                 If vtTpFol(i) = dsethd.Fields("fihTipoFolhaSecund").Value Then
753000:                     iTpFolManad = vtTpFolManad(i)
754000:                     Exit For
755000:                 End If
756000:             Next
757000:             If iTpFolManad = 1 Then
758000:                 If dsethd.Fields("fihCaracFolha").Value = 0 Then
759000:                     RegK300.IND_FL.Value = "1"
760000:                 Else
761000:                     RegK300.IND_FL.Value = "4"
762000:                 End If
763000:             ElseIf iTpFolManad = 2 Then
764000:                 If dsethd.Fields("fihCaracFolha").Value = 0 Then
765000:                     RegK300.IND_FL.Value = "2"
766000:                 Else
767000:                     RegK300.IND_FL.Value = "5"
768000:                 End If
769000:             ElseIf iTpFolManad = 6 Then
770000:                 If dsethd.Fields("fihCaracFolha").Value = 0 Then
771000:                     RegK300.IND_FL.Value = "6"
772000:                 Else
773000:                     RegK300.IND_FL.Value = "7"
774000:                 End If
775000:             ElseIf iTpFolManad = 3 Then
776000:                 If bFeriasCompet = False Then
777000:                     RegK300.IND_FL.Value = CStr(iTpFolManad)
778000:                 Else
779000:                     If dsethd.Fields("fihDtInicVigencia").Value = DtIniFerias Then
780000:                         RegK300.IND_FL.Value = CStr(iTpFolManad)
781000:                     Else
782000:                         RegK300.IND_FL.Value = "8"
783000:                     End If
784000:                 End If
785000:             Else
786000:                 RegK300.IND_FL.Value = CStr(iTpFolManad)
787000:             End If
788000:         End If
789000:         '--> ID 4 - Lotação
790000:         If Not IsDBNull(dsethd.Fields("fihCodLotacao").Value) Then
791000:             RegK300.COD_LTC = Trim(dsethd.Fields("fihCodLotacao").Value)
792000:         End If
793000:
794000:         If opRegEmp(0).Value = True Then
795000:             RegK300.COD_REG_TRAB = dset.Fields("fihCodPessoa").Value
796000:         Else
797000:             RegK300.COD_REG_TRAB = dset.Fields("fihNroMatrExterno").Value
798000:         End If
799000:
800000:
801000:         '-->ID 5 MESANO DE COMPETÊNCIA
802000:         If iTpFolha = 5 Then
803000:             RegK300.DT_COMP.Value = "13" & VB6Methods.Format6(Year(dset.Fields("fihDtInicVigencia").Value), "000#", 0, 0)
804000:         Else
805000:             RegK300.DT_COMP.Value = VB6Methods.Format6(Month(dset.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dset.Fields("fihDtInicVigencia").Value), "000#", 0, 0)
806000:         End If
807000:
808000:         '-->Código e valor da rubrica
809000:         If dset.Fields("finCodigoRubrica").Value = 650 Then
810000:             RegK300.VL_PROV_DESC = Strings.Left(VB6Methods.Format6(vrRubPrev, "000000000000000.00", 0, 0), 15) & "," & Strings.Right(VB6Methods.Format6(vrRubPrev, "000000000000000.00", 0, 0), 2)
811000:             If Me.chkInclAux.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
812000:                 If Trim(RegK300.COD_RUBRICA) = Trim(txDesc.Text) Then
813000:                     RegK300.IND_PROV_DESC.Value = "P"
814000:                     RegK300.COD_RUBRICA = txProv.Text
815000:                 Else
816000:                     RegK300.IND_PROV_DESC.Value = "D"
817000:                     RegK300.COD_RUBRICA = txDesc.Text
818000:                 End If
819000:             Else
820000:                 RegK300.IND_PROV_DESC.Value = "O"
821000:                 RegK300.COD_RUBRICA = dset.Fields("finCodigoRubrica").Value
822000:             End If
823000:         Else
824000:             RegK300.VL_PROV_DESC = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value), "000000000000000.00", 0, 0), 15) & "," & Strings.Right(VB6Methods.Format6(oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value), "000000000000000.00", 0, 0), 2)
825000:             RegK300.IND_PROV_DESC.Value = dset.Fields("rubTipo").Value
826000:
827000:             If RegK300.IND_PROV_DESC.Value <> "P" And RegK300.IND_PROV_DESC.Value <> "D" Then
828000:                 RegK300.IND_PROV_DESC.Value = "O"
829000:             End If
830000:
831000:             RegK300.COD_RUBRICA = dset.Fields("finCodigoRubrica").Value
832000:         End If
833000:         '-->INDICADOR DE BASE DE CÁLCULO DO IMPOSTO DE RENDA - IRRF
834000:         If sitIdent(dset.Fields("finCodigoRubrica").Value) = 11 Or sitIdent(dset.Fields("finCodigoRubrica").Value) = 12 Or sitIdent(dset.Fields("finCodigoRubrica").Value) = 19 Then
835000:             RegK300.IND_BASE_IRRF.Value = Int(sitIdent(dset.Fields("finCodigoRubrica").Value) - 10)
836000:             If INSSDEB(dset.Fields("finCodigoRubrica").Value) = "D" Then
837000:                 vrTempIRR = vrTempIRR - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
838000:             Else
839000:                 vrTempIRR = vrTempIRR + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
840000:             End If
841000:         Else
842000:             RegK300.IND_BASE_IRRF.Value = "3"
843000:         End If
844000:         '-->INDICADOR DE BASE DE CÁLCULO DO INSS
845000:         If sitIdentProv(dset.Fields("finCodigoRubrica").Value) = 21 Then
846000:             If INSSDEBPROV(dset.Fields("finCodigoRubrica").Value) = "D" Then
847000:                 RegK300.IND_BASE_PS.Value = "7"
848000:                 vrTempINS = vrTempINS - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
849000:             Else
850000:                 RegK300.IND_BASE_PS.Value = "1"
851000:                 vrTempINS = vrTempINS + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
852000:             End If
853000:         ElseIf sitIdentProv(dset.Fields("finCodigoRubrica").Value) = 22 Then
854000:             If INSSDEBPROV(dset.Fields("finCodigoRubrica").Value) = "D" Then
855000:                 RegK300.IND_BASE_PS.Value = "7"
856000:                 vrTempINS = vrTempINS - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
857000:             Else
858000:                 RegK300.IND_BASE_PS.Value = "2"
859000:                 vrTempINS = vrTempINS + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
860000:             End If
861000:         ElseIf sitIdentProv(dset.Fields("finCodigoRubrica").Value) = 23 Then
862000:             RegK300.IND_BASE_PS.Value = "3"
863000:         ElseIf sitIdentProv(dset.Fields("finCodigoRubrica").Value) = 24 Then
864000:             RegK300.IND_BASE_PS.Value = "4"
865000:         ElseIf sitIdentProv(dset.Fields("finCodigoRubrica").Value) = 25 Then
866000:             RegK300.IND_BASE_PS.Value = "5"
867000:         ElseIf sitIdentProv(dset.Fields("finCodigoRubrica").Value) = 26 Then
868000:             RegK300.IND_BASE_PS.Value = "6"
869000:         ElseIf sitIdentProv(dset.Fields("finCodigoRubrica").Value) = 29 Then
870000:             If INSSDEBPROV(dset.Fields("finCodigoRubrica").Value) = "D" Then
871000:                 RegK300.IND_BASE_PS.Value = "7"
872000:                 vrTempINS = vrTempINS - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
873000:             Else
874000:                 RegK300.IND_BASE_PS.Value = "9"
875000:                 vrTempINS = vrTempINS + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
876000:             End If
877000:         Else
878000:             RegK300.IND_BASE_PS.Value = "8"
879000:         End If
880000:         '-->Rubricas sem incidência não são gravadas
881000:         If RegK300.IND_PROV_DESC.Value = "O" Then
882000:             If RegK300.IND_BASE_IRRF.Value = "3" And RegK300.IND_BASE_PS.Value = "8" Then
883000:                 GoTo Trata_Prox
884000:             End If
885000:         End If
886000:
887000:         vtRubGer(Val(RegK300.COD_RUBRICA)) = 1
888000:
889000:
890000:         vrComplemento = RegK300.COD_RUBRICA
891000:         If chkRubricaMDO.Value = 1 Then
892000:             If Not IsDBNull(dsethd.Fields("fihCodMaoObra").Value) Then
893000:                 vrCodMaoObra = dsethd.Fields("fihCodMaoObra").Value
894000:             Else
895000:                 vrCodMaoObra = ""
896000:             End If
897000:             RegK300.COD_RUBRICA = RegK300.COD_RUBRICA & vrCodMaoObra
898000:         End If
899000:         '--> Grava Rubrica Codigo de Recebimento
900000:         If chkRubricaCodReceb.Value = 1 Then
901000:             If Not IsDBNull(dsethd.Fields("fihCodRecebimento").Value) Then
902000:                 vrCodMovt = dsethd.Fields("fihCodRecebimento").Value
903000:             Else
904000:                 vrCodMovt = ""
905000:             End If
906000:             RegK300.COD_RUBRICA = RegK300.COD_RUBRICA & vrCodMovt
907000:         End If
908000:         '--> Grava Rubrica Tipo de Pessoa
909000:         If chkRubricaTpPessoa.Value = 1 Then
910000:             If Not IsDBNull(dsethd.Fields("fihTipoPessoa").Value) Then
911000:                 vrTpPessoa = dsethd.Fields("fihTipoPessoa").Value
912000:             Else
913000:                 vrTpPessoa = ""
914000:             End If
915000:             RegK300.COD_RUBRICA = RegK300.COD_RUBRICA & vrTpPessoa
916000:         End If
917000:
918000:         '--> Lotação do tomador
919000:         If Me.chkLotacTomador.Value = 1 Then
920000:             vrCodLotTom = ""
921000:             If dsethd.Fields("grpCodRecolhimento").Value = "150" Or dsethd.Fields("grpCodRecolhimento").Value = "155" Then
922000:                 If dsethd.Fields("empTipoEmpresa").Value = "1" Then
923000:                     If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then
924000:                         vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
925000:                     ElseIf dsethd.Fields("grpTipoRecolhimento").Value = 3 Then
926000:                         If dsethd.Fields("grpTipoEmpresaTomador").Value = 1 Then
927000:                             If VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0) <> dsethd.Fields("grpCodCgcTomador").Value Then
928000:                                 vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCgcTomador").Value, "00000000000000", 0, 0)
929000:                             End If
930000:                         Else
931000:                             If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiTomador").Value Then
932000:                                 vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCeiTomador").Value, "000000000000", 0, 0)
933000:                             End If
934000:                         End If
935000:                     End If
936000:                 Else
937000:                     If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then
938000:                         If Not IsDBNull(dsethd.Fields("grpCodCeiRecolhCei").Value) Then
939000:                             If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiRecolhCei").Value Then
940000:                                 vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
941000:                             End If
942000:                         End If
943000:                     ElseIf dsethd.Fields("grpTipoRecolhimento").Value = 3 Then
944000:                         If dsethd.Fields("grpTipoEmpresaTomador").Value = 1 Then
945000:                             vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCgcTomador").Value, "00000000000000", 0, 0)
946000:                         Else
947000:                             If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiTomador").Value Then
948000:                                 vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCeiTomador").Value, "000000000000", 0, 0)
949000:                             End If
950000:                         End If
951000:                     End If
952000:                 End If
953000:             End If
954000:             RegK300.COD_LTC = vrCodLotTom & RegK300.COD_LTC
955000:         End If
956000:
957000:
958000:         RegK300.VL_PROV_DESC = fAjustaValor(RegK300.VL_PROV_DESC)
959000:         RegK300x = RegK300.REG.Value & "|" & RegK300.CNPJCEI & "|" & RegK300.IND_FL.Value & _
                    "|" & RegK300.COD_LTC & "|" & RegK300.COD_REG_TRAB & "|" & RegK300.DT_COMP.Value
960000:         RegK300x = RegK300x & "|" & RegK300.COD_RUBRICA & "|" & RegK300.VL_PROV_DESC & "|" & RegK300.IND_PROV_DESC.Value & "|" & RegK300.IND_BASE_IRRF.Value & "|" & RegK300.IND_BASE_PS.Value
962000:
963000:         '--> Grava K200 - Conta Contábil do Funcionário
964000:         sK300ContaContabil = ""
965000:         Ret = fGeraRegK200()
966000:         If Ret = -1 Then GoTo Trata_Fim
967000:
968000:         If Me.chkCtaCtblK300.Value = VBRUN.CheckBoxConstants.vbChecked Then
969000:             RegK300x = RegK300x & "|" & sK300ContaContabil
970000:         End If
971000:
972000:         vrNrSeq = vrNrSeq + 1
974000:         With oMan
975000:             .CodEmpresa = HSIS.CodEmpresa
976000:             .ChavePrincipal = "K300"
977000:             .NroSequencia = vrNrSeq
978000:             .ChaveAux1 = "1"
979000:             .ChaveAux2 = "1"
980000:             .ChaveAux3 = "1"
981000:             .ChaveAux4 = "3"
982000:             .RegParte1 = RegK300x
983000:             .Salva(1)
984000:             If .Retorno Then
985000:                 GoTo Trata_Fim
986000:             End If
987000:         End With
988000:         TtRegK300 = TtRegK300 + 1
989000:         TtRegBlK = TtRegBlK + 1
990000:
991000:
992000:         bRs = 1
993000:
994000:
995000:
996000:
997000:
998000:
999000:
1000000:        '-->A rubrica 650 de desconto gera também a de provento
1001000:        If Me.chkInclAux.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
1002000:            If dset.Fields("finCodigoRubrica").Value = 650 And Trim(vrComplemento) = Trim(txDesc.Text) And RegK300.IND_PROV_DESC.Value = "D" Then
1002500:                RegK300.COD_RUBRICA = vrComplemento
1003000:                GoTo 699000
1004000:            End If
1005000:        End If
1006000:
' Trata_Prox is reached after a K300 is saved, and directly for zero-valued lines, 650 lines with
' a zero net and lines without incidence. It advances the detail cursor. DoEvents6 lets the form
' repaint and the progress bar update during long runs.
Trata_Prox:
1007000:
1008000:        dset.MoveNext()
1009000:        VB6Methods.DoEvents6()
1010000:    Loop
1011000:    '-->Se não tem campos a gravar, não grava o registro.
1012000:    If bRs = 0 Then
1013000:        GoTo Trata_Prox2
1014000:    End If
1015000:
1016000:    '-->TIPO REGISTRO K250
1017000:    sInicializaK250()
1018000:    '--> ID 1
1019000:    RegK250.REG.Value = "K250"
1021000:    If dsethd.Fields("empTipoEmpresa").Value = "1" Then
1022000:        If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then
1023000:            RegK250.CNPJCEI = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
1024000:        End If
1025000:    Else
1026000:        If Not IsDBNull(dsethd.Fields("filCEINumero").Value) Then
1027000:            RegK250.CNPJCEI = VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0)
1028000:        End If
1029000:    End If
1030000:    '-->Tipo de Folha
1031000:    If opCodFolManad(0).Value Then
1032000:        If iTpFolha = 1 Then
1033000:            If dsethd.Fields("fihCaracFolha").Value = 0 Then
1034000:                RegK250.IND_FL.Value = "1"
1035000:            Else
1036000:                RegK250.IND_FL.Value = "4"
1037000:            End If
1038000:        ElseIf iTpFolha = 2 Then
1039000:            If bFeriasCompet = False Then
1040000:                RegK250.IND_FL.Value = "3"
1041000:            Else
1042000:                If dsethd.Fields("fihDtInicVigencia").Value = DtIniFerias Then
1043000:                    RegK250.IND_FL.Value = "3"
1044000:                Else
1045000:                    RegK250.IND_FL.Value = "8"
1046000:                End If
1047000:            End If
1048000:        ElseIf iTpFolha = 5 Then
1049000:            If dsethd.Fields("fihCaracFolha").Value = 0 Then
1050000:                RegK250.IND_FL.Value = "2"
1051000:            Else
1052000:                RegK250.IND_FL.Value = "5"
1053000:            End If
1054000:        ElseIf iTpFolha = 3 Then
1055000:            If dsethd.Fields("fihCaracFolha").Value = 1 Then
1056000:                RegK250.IND_FL.Value = "4"
1057000:            Else
1058000:                RegK250.IND_FL.Value = "6"
1059000:            End If
1060000:        Else
1061000:            RegK250.IND_FL.Value = "6"
1062000:        End If
1063000:        If HSIS.CustomID = "CST0003" Then
1064000:            If vrTpFolha = "0901" Then
1065000:                RegK250.IND_FL.Value = "4"
1066000:            End If
1067000:        End If
1068000:    Else
1069000:        iTpFolManad = 0
1070000:        For i = 1 To iAchei
1071000:            If vtTpFol(i) = dsethd.Fields("fihTipoFolhaSecund").Value Then
1072000:                iTpFolManad = vtTpFolManad(i)
1073000:                Exit For
1074000:            End If
1075000:        Next
1076000:        If iTpFolManad = 1 Then
1077000:            If dsethd.Fields("fihCaracFolha").Value = 0 Then
1078000:                RegK250.IND_FL.Value = "1"
1079000:            Else
1080000:                RegK250.IND_FL.Value = "4"
1081000:            End If
1082000:        ElseIf iTpFolManad = 2 Then
1083000:            If dsethd.Fields("fihCaracFolha").Value = 0 Then
1084000:                RegK250.IND_FL.Value = "2"
1085000:            Else
1086000:                RegK250.IND_FL.Value = "5"
1087000:            End If
1088000:        ElseIf iTpFolManad = 6 Then
1089000:            If dsethd.Fields("fihCaracFolha").Value = 0 Then
1090000:                RegK250.IND_FL.Value = "6"
1091000:            Else
1092000:                RegK250.IND_FL.Value = "7"
1093000:            End If
1094000:        ElseIf iTpFolManad = 3 Then
1095000:            If bFeriasCompet = False Then
1096000:                RegK250.IND_FL.Value = CStr(iTpFolManad)
1097000:            Else
1098000:                If dsethd.Fields("fihDtInicVigencia").Value = DtIniFerias Then
1099000:                    RegK250.IND_FL.Value = CStr(iTpFolManad)
1100000:                Else
1101000:                    RegK250.IND_FL.Value = "8"
1102000:                End If
1103000:            End If
1104000:        Else
1105000:            RegK250.IND_FL.Value = CStr(iTpFolManad)
1106000:        End If
1107000:    End If
1108000:    '--> Lotação
1109000:    If Not IsDBNull(dsethd.Fields("fihCodLotacao").Value) Then
1110000:        RegK250.COD_LTC = Trim(dsethd.Fields("fihCodLotacao").Value)
1111000:    End If
1112000:    If opRegEmp(0).Value = True Then
1113000:        RegK250.COD_REG_TRAB = dsethd.Fields("fihCodPessoa").Value
1114000:    Else
1115000:        RegK250.COD_REG_TRAB = dsethd.Fields("fihNroMatrExterno").Value
1116000:    End If
1117000:
1118000:    '--> Competência
1119000:    If iTpFolha = 5 Then
1120000:        RegK250.DT_COMP.Value = "13" & VB6Methods.Format6(Year(dsethd.Fields("fihDtInicVigencia").Value), "000#", 0, 0)
1121000:    Else
1122000:        RegK250.DT_COMP.Value = VB6Methods.Format6(Month(dsethd.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("fihDtInicVigencia").Value), "000#", 0, 0)
1123000:    End If
1124000:    '--> Data de pagamento
1125000:    RegK250.DT_PGTO.Value = VB6Methods.Format6(Day(dsethd.Fields("fihDataPagto").Value), "0#", 0, 0) & VB6Methods.Format6(Month(dsethd.Fields("fihDataPagto").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("fihDataPagto").Value), "0#", 0, 0)
1126000:    If Not IsDBNull(dsethd.Fields("fihCodCargo").Value) Then
1127000:        vrCBO = oModObj.CR_f76GetCodCBO(HSIS.CodEmpresa, dsethd.Fields("fihCodCargo").Value, 0)
1128000:        RegK250.COD_CBO.Value = Strings.Right("000000" & vrCBO, 6)
1129000:        RegK250.DESC_CARGO = oModObj.CR_f76GetNomeCargo(P_EmpCargo, dsethd.Fields("fihCodCargo").Value)
1130000:    End If
1131000:    '--> Ocorrência
1132000:    c = oModObj.CR_fGetCodOcorrGFIP(dsethd.Fields("fihCodPessoa").Value, dsethd.Fields("fihDtInicVigencia").Value, dsethd.Fields("fihDtFimVigencia").Value, ocorr, 0)
1133000:    If Trim(ocorr) = "" Then
1134000:        ocorr = If(IsDBNull(dsethd.Fields("pfuOcorrencia").Value), "", dsethd.Fields("pfuOcorrencia").Value)
1135000:    End If
1136000:    RegK250.COD_OCORR.Value = VB6Methods.Format6(ocorr, "00", 0, 0)
1137000:    '--> Dependentes
1138000:    RegK250.QTD_DEP_IR = dsethd.Fields("fihDepIRRF").Value
1139000:    RegK250.QTD_DEP_SF = dsethd.Fields("fihDepSalFamilia").Value
1140000:    If vrTempIRR < 0 Then
1141000:        vrTempIRR = 0
1142000:    End If
1143000:    If vrTempINS < 0 Then
1144000:        vrTempINS = 0
1145000:    End If
1146000:
1147000:    '--> Lotação do tomador
1148000:    If Me.chkLotacTomador.Value = 1 Then
1149000:        vrCodLotTom = ""
1150000:        If dsethd.Fields("grpCodRecolhimento").Value = "150" Or dsethd.Fields("grpCodRecolhimento").Value = "155" Then
1151000:            If dsethd.Fields("empTipoEmpresa").Value = "1" Then
1152000:                If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then
1153000:                    vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
1154000:                ElseIf dsethd.Fields("grpTipoRecolhimento").Value = 3 Then
1155000:                    If dsethd.Fields("grpTipoEmpresaTomador").Value = 1 Then
1156000:                        If VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0) <> dsethd.Fields("grpCodCgcTomador").Value Then
1157000:                            vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCgcTomador").Value, "00000000000000", 0, 0)
1158000:                        End If
1159000:                    Else
1160000:                        If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiTomador").Value Then
1161000:                            vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCeiTomador").Value, "000000000000", 0, 0)
1162000:                        End If
1163000:                    End If
1164000:                End If
1165000:            Else
1166000:                If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then
1167000:                    If Not IsDBNull(dsethd.Fields("grpCodCeiRecolhCei").Value) Then
1168000:                        If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiRecolhCei").Value Then
1169000:                            vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
1170000:                        End If
1171000:                    End If
1172000:                ElseIf dsethd.Fields("grpTipoRecolhimento").Value = 3 Then
1173000:                    If dsethd.Fields("grpTipoEmpresaTomador").Value = 1 Then
1174000:                        vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCgcTomador").Value, "00000000000000", 0, 0)
1175000:                    Else
1176000:                        If VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiTomador").Value Then
1177000:                            vrCodLotTom = VB6Methods.Format6(dsethd.Fields("grpCodCeiTomador").Value, "000000000000", 0, 0)
1178000:                        End If
1179000:                    End If
1180000:                End If
1181000:            End If
1182000:        End If
1183000:        RegK250.COD_LTC = vrCodLotTom & RegK250.COD_LTC
1184000:    End If
1185000:    '--> Bases de IRRF e previdência
1186000:    RegK250.VL_BASE_IRRF = Strings.Left(VB6Methods.Format6(vrTempIRR, "000000000000000.00", 0, 0), 15) & "," & Strings.Right(VB6Methods.Format6(vrTempIRR, "000000000000000.00", 0, 0), 2)
1187000:    RegK250.VL_BASE_PS = Strings.Left(VB6Methods.Format6(vrTempINS, "000000000000000.00", 0, 0), 15) & "," & Strings.Right(VB6Methods.Format6(vrTempINS, "000000000000000.00", 0, 0), 2)
1188000:    vrTempIRR = 0
1189000:    vrTempINS = 0
1190000:    '-->Grava todos os Valores
1191000:    RegK250.VL_BASE_IRRF = fAjustaValor(RegK250.VL_BASE_IRRF)
1192000:    RegK250.VL_BASE_PS = fAjustaValor(RegK250.VL_BASE_PS)
1193000:    RegK250x = RegK250.REG.Value & "|" & RegK250.CNPJCEI & "|" & RegK250.IND_FL.Value & _
                "|" & RegK250.COD_LTC & "|" & RegK250.COD_REG_TRAB
1194000:    RegK250x = RegK250x & "|" & RegK250.DT_COMP.Value & "|" & RegK250.DT_PGTO.Value & "|" & _
                RegK250.COD_CBO.Value & "|" & _
                RegK250.COD_OCORR.Value & "|" & RegK250.DESC_CARGO & "|" & RegK250.QTD_DEP_IR
1195000:    RegK250x = RegK250x & "|" & RegK250.QTD_DEP_SF & "|" & RegK250.VL_BASE_IRRF & "|" & RegK250.VL_BASE_PS
1196000:    '-->Grava o registro K250
1197000:    vrNrSeq = vrNrSeq + 1
1199000:    With oMan
1200000:        .CodEmpresa = HSIS.CodEmpresa
1201000:        .ChavePrincipal = "K250"
1202000:        .NroSequencia = vrNrSeq
1203000:        .ChaveAux1 = "1"
1204000:        .ChaveAux2 = "1"
1205000:        .ChaveAux3 = "1"
1206000:        .ChaveAux4 = "3"
1207000:        .RegParte1 = RegK250x
1208000:        .Salva(1)
1209000:        If .Retorno Then
1210000:            GoTo Trata_Fim
1211000:        End If
1212000:    End With
1213000:    TtRegK250 = TtRegK250 + 1
1214000:    TtRegBlK = TtRegBlK + 1
1215000:
1216000:
' The K250 above takes every field from the header row. It uses the same CNPJ/CEI, IND_FL, lotação
' and competence rules as its K300 lines. DT_PGTO is the two-digit day and month followed by the
' year. The occurrence comes from CR_fGetCodOcorrGFIP, with pfuOcorrencia as fallback, formatted
' to two digits. Dependant counts come from fihDepIRRF and fihDepSalFamilia. Trata_Prox2 is where
' each header ends, with or without a K250, so iConta rises once per header. CShort rounds: with
' nRegs 400, the third header shows 1.
Trata_Prox2:
1217000:
1218000:    iConta = iConta + 1
1219000:    c = CR77LibView.CR_fSetProgresso("Manad (V.1.0.0.2./V.1.0.0.3.)...", 1, "Processando Fase 1/2...", "", CShort(iConta * vrPercRegsOk))
1220000:    dsethd.MoveNext()
1221000:    VB6Methods.DoEvents6()
1222000: Loop
1223000:
1224000: Ret = fGeraReg0990()
1225000: If Ret = -1 Then GoTo Trata_Fim
1226000:
1227000: Ret = fGeraRegK150()
1228000: If Ret = -1 Then GoTo Trata_Fim
1229000:
1230000:
1231000:
1232000: 'Iniciando geração do K990
1233000: Ret = fGeraRegK990()
1234000: If Ret = -1 Then GoTo Trata_Fim
1235000: 'Iniciando geração do 9001
1236000: Ret = fGeraReg9001()
1237000: If Ret = -1 Then GoTo Trata_Fim
1238000: 'Iniciando geração do 9900
1239000: Ret = fGeraReg9900()
1240000: If Ret = -1 Then GoTo Trata_Fim
1241000: 'Iniciando geração do 9990
1242000: Ret = fGeraReg9990()
1243000: If Ret = -1 Then GoTo Trata_Fim
1244000: 'Iniciando geração do 9999
1245000: Ret = fGeraReg9999()
1246000: If Ret = -1 Then GoTo Trata_Fim
1247000: 'Grava o arquivo texto
1248000: Ret = fGravaTxMANAD()
1249000:
' Trata_Fim follows fGravaTxMANAD on the normal path. It also receives every early stop after the
' file is opened, and Resume Trata_Fim from the error handler. Records already staged in oMan are
' not removed here; the next generation clears them with Exclui.
Trata_Fim:
        '-->Fecha o arquivo
        If ArqAberto = -1 Then VB6FileMethods.FileClose6(ArqMagto)
        ' The progress bar opened by CR_fSetProgresso is reset on every path that reaches
        ' Trata_Fim.
        CR77Lib.CR_sResetProgresso()
        Me.Refresh()
        ' Clears the hourglass set just after the file was opened.
        MyBase.MousePointer = VBRUN.MousePointerConstants.vbDefault
        ' Keeps the normal path from running into Trata_Erro.
        Exit Sub
        '-->Rotina de Trata_Erro
Trata_Erro:
        ' With CancelError True, cancelling the save dialog raises 32755 before FileOpen6 runs.
        ' This branch only restores the cursor and, having no Resume, leaves the method.
        If Err.Number = 32755 Then
            MyBase.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Else
            ' Any other error goes to CR_TrataErros with its number, its text and Erl(), the
            ' numeric label of the failing statement, so the message points to that statement. The
            ' value returned decides how to continue.
            c = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Manad (V.1.0.0.2./V.1.0.0.3.)... Linha: " & Erl())
            Select Case c
                Case 4
                    ' 4 resumes at the failing statement, retrying it.
                    Resume
                Case 5
                    ' 5 resumes at the statement after the failing one, skipping it.
                    Resume Next
            End Select
            ' Any other answer abandons the run through Trata_Fim, which closes the file only if
            ' it was opened.
            Resume Trata_Fim
            Resume
        End If
    End Sub

End Class
