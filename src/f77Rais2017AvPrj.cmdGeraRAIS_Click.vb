Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VB6ArrayMethods
Imports CRLib80

Partial Class f77Rais2017AvPrj
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Builds the RAIS declaration file. First every parameter on the three tabs is checked. A
    ''' failure shows a message, moves SSTab1 to the tab of the field and exits before the output
    ''' file is opened or any table is touched. Then the output file is chosen, and each company
    ''' goes through four phases. Phases 1 and 2 fill RAIS_TRAB from registrations and movement
    ''' history. Phase 3 writes one RAIS row per worker and vinculo, plus negative rows for empty
    ''' branches. Phase 4 writes the file records.
    ''' </summary>
    Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click

        ' Stands in for GoSub and Return. Before jumping to L85 the caller pushes a return code,
        ' and L87 pops it and jumps back; code 1 resumes at L62. Any new jump into L85 must push
        ' its own code and have a matching Case at L87. With an empty stack L87 raises error 3,
        ' and a code with no Case falls out of the Select to the end of the method.
        Dim stkRetorno As New Stack(Of Integer)

        Dim iRetorno As Short
        ' Status returned by the helper functions. Each call is followed by a test for -1 that
        ' jumps to L72, so one failing helper ends the run for every remaining company, and the
        ' output file is closed there. Where a branch of the Phase 3 date logic calls no helper,
        ' the value left is that of the previous call, which was already tested and so cannot be
        ' -1. In the company loop it is borrowed for the InStr position of the next comma: 0 means
        ' the list is used up, and any other value is a position, not a status.
        Dim iRetPsq As Short
        ' General index, reused for unrelated purposes in turn. In the branch searches, a For loop
        ' that finds no match leaves it one past the end. With NroFil = 3 and no matching branch
        ' it ends at 4, which the test against NroFil reads as not found. When a match is found it
        ' is also the row read in vtPrFil(iRet, 9). The PAT search appends the same way: with
        ' vtVincRais(0 To 2) and no match it ends at 3, and ReDim Preserve grows the array to 0 To
        ' 3. It also holds hyphen positions and, at L85, the MsgBox answer, where 2 is Cancel.
        Dim iRet As Short
        ' Number of person types selected in lstTpPes, and the filled length of vtTpPess, which is
        ' read from 1 to this count. Phases 1 and 2 turn those entries into one parenthesised OR
        ' group, so two selected types give AND (pesTipoPessoa = 'x' OR pesTipoPessoa = 'y'). A
        ' count of 0 stops the run with message 264 on tab 1. So the group always has at least one
        ' term, and the closing parenthesis written after each loop always has its opening
        ' partner.
        Dim iQtdTpPes As Short
        ' Index into lstTpPes, whose items run from 0 to ListCount - 1. An empty list skips the
        ' loop, leaves iQtdTpPes at 0 and ends in message 264.
        Dim iTp As Short
        ' First holds the code part of a selected list item, the text before its first hyphen, so
        ' an item "A-B" keeps "A". An item with no hyphen gives InStr 0, and Left with length -1
        ' then raises an error that L75 handles. Later it holds the first character of the chosen
        ' file name, which the opMgDest checks compare with "A" and "B".
        Dim sTpPess As String = ""
        ' Full path of the current output volume, taken from the save dialog. The A/B test runs
        ' before the empty-name test, so with opMgDest(2) an empty name has an empty first
        ' character and ends with message 279, not a silent exit. The name must stay longer than
        ' three characters, because L85 cuts its last three. Each volume is opened in output mode
        ' with record length 551, so choosing an existing name replaces that file's content.
        Dim sArquivo As String = ""
        ' Length of the CTPS number or series text after Val. A value that fits the field width is
        ' left-padded with zeros; a longer one keeps its leftmost digits. For the number the width
        ' is 8, so 1234 gives "00001234" and 1234567890 gives "12345678". For the series the width
        ' is 5, so 123 gives "00123".
        Dim iAux As Short
        ' Shows whether the current company has written its headers yet in Phase 4, and is reset
        ' to 0 before each company's loop. The first RAIS row writes record 0, only once per run
        ' in global mode because IdReg0 guards it, and then record 1. Later rows write a new
        ' record 1 when the branch changes, which also resets iNroPrefixo to -1, or when
        ' raiInscrVinc changes within the same branch, which does not reset it. This works only
        ' because the Phase 4 query orders by company, branch and raiInscrVinc, which keeps each
        ' group's rows together.
        Dim iUltTipo As Short
        ' Accumulates one vinculo's yearly amount from one column of vtRaisGlo, adding only the
        ' months whose vtVinc entry equals the vinculo code. With the code in months 3 to 5 and
        ' column 7 holding 100, 0 and 50 there, the sum is 150. When the matching global parameter
        ' is numeric and the custom field lookup succeeds, the field value replaces the sum
        ' instead of adding to it. The month-count fields start at 0 and take VcuValorInt from the
        ' lookup.
        Dim dAux As Double
        ' CTPS number or series after Val, which drops leading zeros and reads only the leading
        ' numeric part. So "0012345" becomes 12345 before the padding restores a fixed width. Text
        ' with no leading digits becomes 0 and is then written as all zeros, the same as a null
        ' column.
        Dim sAux As String = ""
        ' Full statement text: first the Count(*) query, then the data query with its ORDER BY.
        ' Both append the same sInstrucaoSQL, so the count covers exactly the rows the loop reads.
        ' Phase 2 can return one person several times, once per qualifying movement. RegJaExiste
        ' keeps that to one RAIS_TRAB row and also skips a person Phase 1 already saved under the
        ' same branch. Phase 1 saves without that check.
        Dim sQuery As String = ""

        ' Set to -1 when the user cancels the disk change at L85; L62 then stops the run.
        Dim iContDisc As Short
        Dim sACC_EmpAtu As String
        Dim iACC_FilAtu As Short

        ' -1 while the output file is open, 0 otherwise; L72 and L85 close the file only at -1.
        Dim iRegDest As Short
        ' Row count of the current phase, read from the column aliased C. A positive count sets
        ' sngFator and resets lContReg. A zero count leaves both as the previous phase left them,
        ' and in Phases 1 to 3 the loop then reads no rows. In Phase 4 a zero count shows message
        ' 289 and jumps to L68, so the company writes no records. Outside global mode L68 falls
        ' through to L70, which still writes record 9.
        Dim iQtdTrab As Integer
        ' Shared FROM and WHERE text of the current phase. Inside the Phase 1 and Phase 2 loops it
        ' is overwritten by per-row queries on SELECAO_RESCISAO and HIST_MOVIMENTACAO. That works
        ' only because the phase's main recordset was already opened from it, and each later phase
        ' rebuilds it from scratch. In unified mode Phase 1 reads the registrations of every
        ' company in tbEmpUnif, while Phase 2 and the per-row history queries read
        ' HIST_MOVIMENTACAO under sCodEmpUnif alone.
        Dim sInstrucaoSQL As String = ""
        Dim dFracao As Single
        ' First and last month, 1 to 12, in which the current vinculo appears in vtVinc.
        Dim iRemVinc, iRemVincAnt As Short

        ' Found flag. In unified mode it starts False and becomes True when the row's company and
        ' branch match a tbEmp/tbFil pair. Those loops do not stop at a match, so when the
        ' RAIS_TRAB row is saved, the last matching pair supplies tbFilUni. If it is still False
        ' after the loop, the pair is not in tbEmp/tbFil, and the run ends with the H1 or H2
        ' message. It also takes the result of CR_fGetLotHistPessoa. In the PAT search it tells
        ' whether the branch and inscription already have a vtVincRais entry.
        Dim bRes As Boolean
        ' CPF text, checked twice: for the responsible person when opTpPess(2) is chosen, and for
        ' the delivery responsible. Only an 11-character value goes through the digit check; any
        ' other length goes straight to confirmation 276. Style 292 is 4 + 32 + 256, a Yes/No
        ' question with No as the default. Only answer 6, Yes, accepts the value, so a
        ' 10-character CPF can still be used once the user confirms it.
        Dim sCPF As String = ""
        Dim sProxRascunhoFilial As String = ""
        Dim bACC_AchouPrefixo As Boolean
        Dim sRascunho As String = ""

        ' Text of a global parameter read with CR_fGetParamGlobal. When its trimmed text is
        ' numeric, Val turns it into the number of a custom user field, which
        ' oEstCUs.BuscaValorCmpUsr reads for the current person. Non-numeric text or a failed
        ' lookup leaves the default already set on the record. For the flag fields, an uppercase
        ' "S" gives "1" and any other found value gives "2". For parameter 47, a found value
        ' overrides the opSindical choice, which is kept only when the lookup fails.
        Dim sVlrParamGlobal As String = ""
        Dim sSQLPrPl As String = ""

        ' Return value of the progress, key and journey calls. The progress and BuscaChave results
        ' are not tested. A nonzero result from CR_f77GetTipoJornada marks partial-time work, and
        ' a result of 4 from CR_f77GetTpRegJor marks telework.
        Dim iRetCR As Short
        ' Volume number, 1 for the first file. Above 1, drive and path errors end the run instead
        ' of asking for a new file.
        Dim iNumLote As Short

        Dim sUFAnt As String = ""

        ' Longest day count seen so far in one selection pass over vt_RaisAfast, among entries
        ' whose SituaAfa is still blank. The test is strictly greater, so on equal counts the
        ' entry with the lower index wins, and an entry with 0 days is never picked. If a pass
        ' finds no candidate, iRet1 stays 0 and slot 0 is marked. The writing loop starts at 1 and
        ' never reads slot 0, so fewer than three absences are written then.
        Dim iCtdFilEx, iQtdeDiasAux As Short
        Dim sMesAni5SM As String = ""
        Dim bAfastado1Dia, bAfastado15Dias As Boolean
        ' Earliest termination date accepted in Phase 1, as a date or as date text. Phase 3 reuses
        ' it as the start of a vinculo's absence window, and it is recomputed for each company
        ' before Phase 1.
        Dim dDtInicAfastProjAvisoPrv As Object = Nothing

        ' Date text built as dd/mm/yyyy from a month and the reference year, or a date returned by
        ' DateAdd6.
        Dim sDtCalc As Object = Nothing
        ' Passed to CR_fGetLotHistPessoa together with sSitFval and dDataInclusaoAfas. Of the
        ' three, only dDataInclusaoAfas is read afterwards, where it is compared with "" to tell
        ' whether a lotation date came back.
        Dim sCGCIncor As String = ""
        Dim bAchou5SM As Boolean
        Dim sAniv5SM, sCodVincDesc As String
        ' Holds rescission date text in Phase 1 and the lotation inclusion date in Phase 3, where
        ' it is compared with "" after CR_fGetLotHistPessoa.
        Dim dDataInclusaoAfas As Object = Nothing
        Dim sDataAnt As String = ""
        Dim sSitFval As String = ""
        ' End of the notice period of a worker already terminated. It is used only in Phase 1, for
        ' reference year 2015 with opProjAvP(0) or for any later year. With indemnified notice it
        ' is the rescission date plus rscNroDiasAviso minus 1 days; otherwise it is the rescission
        ' date. With dtInicio 01/01/2016, a rescission on 20/11/2015 with 30 days gives
        ' 19/12/2015. DateDiff is 13, so the worker is skipped. A rescission on 15/12/2015 gives
        ' 13/01/2016, DateDiff -12, and the worker stays. A result equal to dtInicio gives 0 and
        ' is skipped.
        Dim dDtInicGozoProjAvisoPrv As Object = Nothing
        Dim sVinculoAFV As String = ""
        Dim sSData As String = ""
        Dim iMesIni5SM, iMesFin5SM As Short
        Dim dDtIniVinc5SM As Object = Nothing
        Dim sDataIni As String
        Dim sDataFim As String
        Dim sSalFam As String = ""
        Dim sDtAfast As String
        Dim dDtProjAvPrv As Object
        Dim iCd5AnosAFV As Short

        Dim bAchouHistMov5SM As Boolean

        ' iVincTemp is the 1-based index of the vinculo being written for the current worker.
        Dim iNumCPF, iVincTemp As Short
        Dim iInd As Short
        ' Month found for the current vinculo; 0 means it appears in no month.
        Dim iInd1 As Short
        ' iRet1 and iRet2 pick the three longest absences when there are more than three.
        Dim iRet1 As Short
        ' Take four absences of 10, 40, 5 and 20 days at positions 1 to 4. The three passes mark
        ' positions 2, 4 and 1. The writing loop then fills slots 1, 2 and 3 in array order with
        ' the 10-, 40- and 20-day absences. Slot order follows vt_RaisAfast, not length.
        Dim iRet2 As Short
        Dim dMesEfetivoDetalhe As Double
        ' Parameter 24 of the branch, or of the vinculo's GRPS with a fallback to the branch when
        ' that is blank. CR_CodEmpresa is set to sCodEmp before each lookup. It matters only when
        ' tot13Sal is nonzero and the worker's own pffRAISMes13Sal is null or 0. Then "S" in any
        ' case writes month "99", and other values take the mes13Sal field. Under CST0027, when
        ' both months end up equal and the advance month is not "00", the advance moves back one:
        ' "12" and "12" leave MesAd13 at 11.
        Dim sMatricProcSal As String = ""

        Dim sDataSalAfast As String = ""
        Dim dAdiantamento13 As Double
        Dim sCBO As String = ""
        ' Contractual salary written for the vinculo, also used for the five-minimum-wage split.
        ' It starts from salContr, adds vlrDiretor when pffRAISTpVinculo is "80", and adds
        ' totComis when pffRAISComissao is 1 or 2. With txVal 1000, Lim5SM is 5000. A salary of
        ' 4800 plus 300 in commission gives 5100, which is above the limit, so IdVincAc5SM is 1
        ' and the VincAc5SM counter of the vtVincRais entry grows. Exactly 5000 is not above the
        ' limit and counts under Vinc5SM.
        Dim dSalContr, dSalario, dRemTot, dRemMesAuxTot As Double
        ' Amount of the associative contribution reported in the second slot. Take January union A
        ' 10, February union B 20, March union C 5 and April union A 10. Slot 1 gets A with 20,
        ' and slot 2 gets B with 25, because March's union differs from the first and joins the
        ' second total. Months with amount 0 are skipped by the If, so a union that only has zero
        ' months takes no slot.
        Dim dAux1 As Double
        Dim sDataDesligMov As String = ""

        Dim sMesAdm, sFilDesligAnt As String
        Dim iDiasTrabMesAdm As Short
        Dim sMes13Sal, iDiasTrabMes As String
        Dim sCodVincAnt As String = ""

        Dim dMesDetalhe As Double
        Dim vt13Sal(12) As Double
        ' Sized 52, the same width the name is cut to after its accents are removed.
        Dim PesNomeExtenso As New VB6FixedString(52)

        Dim vtDetalheMov(12) As Double
        ' Union code whose CNPJ is reported beside a contribution total; for each contribution it
        ' is the union of the first month with a nonzero amount. For the sindical, assistential
        ' and confederative contributions it is reset before each one. All months of the vinculo
        ' are summed there, so amounts of other unions are reported under that first CNPJ. When no
        ' month has an amount, it stays empty and fourteen zeros are written.
        Dim sUFSindAFV, sCodSindAFV, sCNPJSindAFV As String
        ' Second union code for the associative contribution, cleared for each vinculo so that a
        ' code from the previous worker or vinculo is never reported again. It takes the first
        ' union that differs from sCodSindAFV. Any further union adds its amounts to dAux1 without
        ' changing it.
        Dim sCodSindAFV1 As String = ""
        Dim dValSindAFV As Double
        Dim sCodRAIS As String = ""
        ' Name returned by CR_fEliminaAcentos. It is trimmed again and cut with Mid to at most 52
        ' characters, and a shorter name is kept whole.
        Dim sNome As String = ""

        Dim bHistMov(2) As Boolean
        ' Result of fGetAfast over the absence window of this vinculo. A vinculo with an all-zero
        ' inscription is checked from its entry date, or from dtInicio when it entered earlier, up
        ' to dtSaida. Those dates are compared as yyyy/mm/dd text, which sorts like dates. Other
        ' vinculos use the first and last month they hold in vtVinc: months 3 to 6 of 2017 give
        ' 01/03/2017 up to the last day of June from CR_fUltimoDiaMes. A vinculo in no month uses
        ' dtInicio to DtFinal. False keeps the "00" and "0000" defaults and 0 days.
        Dim bAfastado As Boolean
        Dim dDtPregAjusAfast As Double
        ' SELECAO_RESCISAO rows of the worker, queried by person code alone and reopened for each
        ' Phase 1 row that needs it. Only the first row is read, and the query has no ORDER BY, so
        ' with several rows the one used is whichever the database returns first. With no row, or
        ' a null rscDataRescisao, the worker stays in Phase 1 without the notice check. Only
        ' rscAvisoIndenizado = 1 lets rscNroDiasAviso extend the date.
        Dim dsetvt1 As ADODB.Recordset

        Dim bExisteHMA, bExisteHMV As Boolean
        Dim sTPDEF As String = ""

        Dim iUltDiaMesEfetivo, i13Sal As Short

        Dim vtAviso(12) As Double
        Dim dAvisoPrevio13 As Double

        Dim dMesAviso As Double
        Dim vtAviso13(12) As Double
        Dim dAvisoPrevio1313 As Double
        ' Schedule code of the person, looked up only when opIndTrabParcial(0) is chosen.
        ' CR_f77GetTipoJornada checks it under the company CR77Lib.P_EmpHorar, and a nonzero
        ' result marks partial-time work. With the other option, the custom field named by global
        ' parameter 81 decides instead. When neither source answers, the default "2" stays.
        Dim sCodHorario As String = ""

        Dim sAvisoPrevio13, sMES13 As String
        ' Company of origin of the group opened by the last record 1, taken from raiCodEmpresaAnt.
        ' It is refreshed together with filial_ant and sVincAnt each time a record 1 is written. A
        ' row that starts no new group leaves it unchanged.
        Dim sRASCodEmpAnt As String = ""
        ' Branch of origin for the same group, from raiNroFilialAnt. Because it is a Short, a null
        ' column raises a conversion error, which is handled at L75.
        Dim sRASNroFilialAnt As Short

        ' Every runtime error from here on, including the save dialog's cancel, goes to L75. The
        ' numeric labels before statements are what Erl reports there.
        On Error GoTo L75

        ' Answer from CR_Msg and MsgBox6. The validation messages do not test it, since each one
        ' is followed by Exit Sub. At L75 it takes the result of CR_TrataErros, where vbRetry and
        ' vbIgnore are the values 4 and 5 that fMontaProcUnif and fPesqGrp test as plain numbers.
        Dim iResp, iMode, iNumber As Short
        Dim sTitle As String

        ' The reference year must be 2011 to 9999 for CustomID CST0090 and 2012 to 9999 otherwise.
        ' Val gives 0 for text that is not numeric, so a blank year fails.
        If CR77LibLogin.HSIS.CustomID = "CST0090" Then
10210:      If Val(txeAnoRef.Text) < 2011 Or Val(txeAnoRef.Text) > 9999 Then
10215:          iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10220:          SSTab1.Tab = 0
10225:          txeAnoRef.SetFocus()
10230:          Exit Sub
            End If

        Else
10245:      If Val(txeAnoRef.Text) < 2012 Or Val(txeAnoRef.Text) > 9999 Then
10250:          iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10255:          SSTab1.Tab = 0
10260:          txeAnoRef.SetFocus()
10265:          Exit Sub
            End If

        End If

10280:  If opRaisRetif(1).Value Then
10285:      If Not IsDate6(txeDtRetif.Text) Then
10290:          iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10295:          SSTab1.Tab = 0
10300:          txeDtRetif.SetFocus()
10305:          Exit Sub
            End If
        End If

10320:  If Not opPartPAT(0).Value And Not opPartPAT(1).Value Then
10325:      MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", vbInformation + vbOKOnly, "Crítica")
10330:      SSTab1.Tab = 0
10335:      Exit Sub
        End If

10345:  If Not IsNumeric6(txVal.Text) Or Val(txVal.Text) = 0 Then
10350:      iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10355:      SSTab1.Tab = 0
10360:      txVal.SetFocus()
10365:      Exit Sub
        End If

10375:  Lim5SM = CDbl(txVal.Text) * 5

10380:  If opGrupo(1).Value Then
10385:      If Trim(txDenomGrupo.Text) = "" Then
10390:          iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10395:          SSTab1.Tab = 0
10400:          cmdPLst(4).SetFocus()
10405:          Exit Sub
            End If
        End If

10420:  If opGrupo(0).Value Then
10425:      vrCodGrupo = 8
        End If

10435:  iQtdTpPes = 0
10440:  For iTp = 0 To lstTpPes.ListCount - 1
10445:      If lstTpPes.Selected(iTp) Then
10450:          sTpPess = lstTpPes.List(iTp)
10455:          iRet = InStr(sTpPess, "-")
10460:          sTpPess = Strings.Left(sTpPess, iRet - 1)
10465:          iQtdTpPes = iQtdTpPes + 1
10470:          vtTpPess(iQtdTpPes) = sTpPess
            End If
        Next

10485:  If iQtdTpPes = 0 Then
10490:      iResp = CR77Lib.oErr.CR_Msg(264, 64, "Crítica")
10495:      SSTab1.Tab = 1
10500:      Exit Sub
        End If

10510:  If Not IsDate6(Trim(txeDtGeracao.Text)) Then
10515:      iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10520:      SSTab1.Tab = 1
10525:      txeDtGeracao.SetFocus()
10530:      Exit Sub
        End If

10540:  If Not opTpPess(0).Value And Not opTpPess(1).Value And Not opTpPess(2).Value Then
10545:      Call MsgBox6("Selecione o tipo de inscrição do responsável!", vbInformation + vbOKOnly, "Crítica")
10550:      SSTab1.Tab = 2
10555:      Exit Sub
        End If

10565:  If opTpPess(0).Value Then
10570:      If CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
10575:          iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10580:          SSTab1.Tab = 2
10585:          txeCGC.SetFocus()
10590:          Exit Sub
            End If
        ElseIf opTpPess(1).Value Then
10605:      If CRBiblioteca.GetTextBoxValue(txeCEI) = "" Then
10610:          iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10615:          SSTab1.Tab = 2
10620:          txeCEI.SetFocus()
10625:          Exit Sub
            End If
        Else
10640:      If CRBiblioteca.GetTextBoxValue(txeCPF) = "" Then
10645:          iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10650:          SSTab1.Tab = 2
10655:          txeCPF.SetFocus()
10660:          Exit Sub
            End If
10670:      sCPF = CRBiblioteca.GetTextBoxValue(txeCPF)
10675:      If Len6(sCPF) = 11 Then
10680:          If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
10685:              If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
10690:                  SSTab1.Tab = 2
10695:                  txeCPF.SetFocus()
10700:                  Exit Sub
                    End If
                End If
            Else
10720:          If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
10725:              SSTab1.Tab = 2
10730:              txeCPF.SetFocus()
10735:              Exit Sub
                End If
            End If
        End If

10755:  If Trim(txNomeResp.Text) = "" Then
10760:      iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10765:      SSTab1.Tab = 2
10770:      txNomeResp.SetFocus()
10775:      Exit Sub
        End If
10785:  If Trim(txEndRua.Text) = "" Then
10790:      iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10795:      SSTab1.Tab = 2
10800:      txEndRua.SetFocus()
10805:      Exit Sub
        End If
10815:  If Trim(txEndEstado.Text) <> "" Then
10820:      txEndEstado.Text = UCase(txEndEstado.Text)
10825:      If CR77Lib.oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
10830:          iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10835:          SSTab1.Tab = 2
10840:          txEndEstado.SetFocus()
10845:          Exit Sub
            End If
        End If

10860:  iRet = InStr(txTelefone.Text, "-")
10865:  If iRet = 0 Then
10870:      iResp = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
10875:      SSTab1.Tab = 2
10880:      txTelefone.SetFocus()
10885:      Exit Sub
        End If
10895:  If Not IsNumeric6(Mid(txTelefone.Text, 1, iRet - 1)) Then
10900:      iResp = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
10905:      SSTab1.Tab = 2
10910:      txTelefone.SetFocus()
10915:      Exit Sub
        End If
10925:  If Not IsNumeric6(Mid(txTelefone.Text, iRet + 1, Len6(txTelefone.Text))) Then
10930:      iResp = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
10935:      SSTab1.Tab = 2
10940:      txTelefone.SetFocus()
10945:      Exit Sub
        End If
10955:  DDDTelefone = Mid(txTelefone.Text, 1, iRet - 1)
10960:  NroTelefone = Mid(txTelefone.Text, iRet + 1, Len6(txTelefone.Text))

10965:  If CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega) = "" Then
10970:      iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10975:      SSTab1.Tab = 2
10980:      txeCpfRespEntrega.SetFocus()
10985:      Exit Sub
        End If
10995:  sCPF = CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega)
11000:  If Len6(sCPF) = 11 Then
11005:      If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
11010:          If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
11015:              SSTab1.Tab = 2
11020:              txeCpfRespEntrega.SetFocus()
11025:              Exit Sub
                End If
            End If
        Else
11045:      If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
11050:          SSTab1.Tab = 2
11055:          txeCpfRespEntrega.SetFocus()
11060:          Exit Sub
            End If
        End If

11075:  If Not IsDate6(txeDtNascResp.FormattedText) Then
11080:      iResp = CR77Lib.oErr.CR_Msg(22, 64, "Crítica")
11085:      SSTab1.Tab = 2
11090:      txeDtNascResp.SetFocus()
11095:      Exit Sub
        End If

11105:  If CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 Then
11110:      If Not opProjAvP(0).Value And Not opProjAvP(1).Value Then
11115:          Call MsgBox6("Selecione a forma de processamento das rescisões com aviso prévio indenizado de 2014 com relação à projeção do aviso!", vbInformation + vbOKOnly, "Crítica")
11120:          Exit Sub
            End If
        End If

11135:  If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
11140:      sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, 1)
11145:      sListaEmp &= ","
        End If

' Output file prompt. The first-volume error handler returns here after error 71 or 76 so the user
' can pick another place. CancelError makes a cancel raise an error, which is handled at L75. With
' opMgDest(0) or (1) the path may not start with A or B; with opMgDest(2) it must; a wrong choice
' ends with message 279. opMgDest(1) appends ".001", which L85 later replaces with the next volume
' number. The file is opened with record length 551, and iRegDest becomes -1 once it is open.
L25:
11160:  iRegDest = 0
11165:  oCmDialog.DialogTitle = "Salva arquivo RAIS como"
11170:  oCmDialog.Filter = "RAIS" & CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
11175:  oCmDialog.FileName = "RAIS" & CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
11180:  oCmDialog.InitDir = ""
11185:  oCmDialog.CancelError = True
11190:  oCmDialog.Action = 2
11195:  DoEvents6()
11200:  Me.Refresh()
11205:  sArquivo = oCmDialog.FileName
11210:  sTpPess = Strings.Left(sArquivo, 1)
11215:  If opMgDest(0).Value Or opMgDest(1).Value Then
11220:      If sTpPess = "A" Or sTpPess = "B" Then
11225:          iResp = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
11230:          Exit Sub
            End If
        End If
11245:  If opMgDest(2).Value Then
11250:      If sTpPess <> "A" And sTpPess <> "B" Then
11255:          iResp = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
11260:          Exit Sub
            End If
        End If

11275:  If sArquivo = "" Then
11280:      Exit Sub
        End If

11290:  If opMgDest(1).Value Then
11295:      sArquivo = sArquivo & ".001"
        End If

11305:  iNumLote = 1

11310:  ArqMagto = FreeFile6()
11315:  Call FileOpen6(ArqMagto, sArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)

11320:  iRegDest = -1

11325:  MousePointer = VBRUN.MousePointerConstants.vbHourglass

11330:  ReDim vtVincRais(0)

11335:  If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
11340:      iRetPsq = fMontaProcUnif()
11345:      If iRetPsq = -1 Then GoTo L72
        End If

11355:  If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
11360:      Call oRaisTrab.Exclui(1)
11365:      Call oRais.Exclui(1)
        End If

11375:  iIndEmp = 0
11380:  iNrEmpProc = 0
11385:  vr_Tp1_Tot = 0
11390:  vr_Tp2_Tot = 0
11395:  vrNrSeq = 0
11400:  vrRegDisq = 0
11405:  iContDisc = 0
11410:  IdReg0 = 0
        ' 2014 No registro 9, precisamos definir o total de vínculos e outras informações
11415:  IdReg9 = 0

' Top of the company loop. In global mode iIndEmp is the scan position in sListaEmp, and the
' trailing comma added earlier lets the last code be read. With "001,002,": the first pass reads
' "001" and leaves iIndEmp on the comma at 4; the next pass starts at 5 and reads "002"; the third
' pass starts at 9, finds no comma, and goes to L70. Without chkGlobal, exactly one pass runs, for
' the logged-in company.
L29:

11425:  If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
11430:      iIndEmp = iIndEmp + 1
11435:      iRetPsq = InStr(iIndEmp, sListaEmp, ",")
11440:      If iRetPsq = 0 Then
11445:          GoTo L70
            End If
11455:      sCodEmp = Mid(sListaEmp, iIndEmp, iRetPsq - iIndEmp)
11460:      iNrEmpProc = iNrEmpProc + 1
11465:      iIndEmp = iRetPsq
        Else
11475:      iNrEmpProc = iNrEmpProc + 1
11480:      sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        End If

11490:  iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

11495:  If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
11500:      With oRaisTrab
11505:          .CodEmpresa = sCodEmp
11510:          Call .Exclui(0)
            End With
        End If
11525:  If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
11530:      With oRais
11535:          .CodEmpresa = sCodEmp
11540:          Call .Exclui(0)
            End With
        End If

11555:  iRetPsq = fPesqPrRaisFil()
11560:  If iRetPsq = -1 Then GoTo L72

11565:  If CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 Then
11570:      If opProjAvP(0).Value Then
11575:          dDtInicAfastProjAvisoPrv = DateAdd6("m", -6, dtInicio)
            Else
11585:          dDtInicAfastProjAvisoPrv = dtInicio
            End If
        ElseIf CRBiblioteca.GetTextBoxValue(txeAnoRef) > 2015 Then
11600:      dDtInicAfastProjAvisoPrv = DateAdd6("m", -6, dtInicio)
        Else
11610:      dDtInicAfastProjAvisoPrv = dtInicio
        End If

        ' Phase 1 collects workers from MATRICULA_EXTERNA into RAIS_TRAB with origin "C". A
        ' contract started by DtFinal counts if it is not terminated, or was terminated on or
        ' after dDtInicAfastProjAvisoPrv. For reference year 2015 with opProjAvP(0), and for every
        ' later year, that date is six months before dtInicio: dtInicio 01/01/2016 gives
        ' 01/07/2015. This finds a late termination of the previous year whose indemnified notice
        ' runs into the reference year. It is recomputed here for every company, which matters
        ' because Phase 3 reuses the variable.
        sInstrucaoSQL = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC, PESSOA_PESS"

11625:  If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
11630:      sInstrucaoSQL = sInstrucaoSQL & " WHERE mteCodEmpresa = '" & sCodEmp & "'"
        Else
11640:      For iRet = 1 To UBound6(tbEmpUnif)
11645:          If iRet = 1 Then
11650:              sInstrucaoSQL = sInstrucaoSQL & " WHERE (mteCodEmpresa = '" & tbEmpUnif(iRet) & "'"
                Else
11660:              sInstrucaoSQL = sInstrucaoSQL & " OR mteCodEmpresa = '" & tbEmpUnif(iRet) & "'"
                End If
            Next
11675:      sInstrucaoSQL = sInstrucaoSQL & ")"
        End If

11685:  sInstrucaoSQL = sInstrucaoSQL & " AND mteCodPessoa = pesCodPessoa"
11690:  sInstrucaoSQL = sInstrucaoSQL & " AND pesCodPessoa = pfuCodPessoa"
11695:  sInstrucaoSQL = sInstrucaoSQL & " AND pfuCodPessoa = pffCodPessoa"
11700:  sInstrucaoSQL = sInstrucaoSQL & " AND pffRAISPartcipa = 1"
11705:  sInstrucaoSQL = sInstrucaoSQL & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
11710:  sInstrucaoSQL = sInstrucaoSQL & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(dDtInicAfastProjAvisoPrv, CR77LibLogin.HSIS.BDClasse)
11715:  sInstrucaoSQL = sInstrucaoSQL & " OR  pffDtRescisao is Null)"

11720:  For iRet = 1 To iQtdTpPes
11725:      If iRet = 1 Then
11730:          sInstrucaoSQL = sInstrucaoSQL & " AND (pesTipoPessoa = '" & vtTpPess(iRet) & "'"
            Else
11740:          sInstrucaoSQL = sInstrucaoSQL & " OR pesTipoPessoa = '" & vtTpPess(iRet) & "'"
            End If
        Next
11755:  sInstrucaoSQL = sInstrucaoSQL & ")"

11760:  iQtdTrab = 0
11765:  sQuery = "SELECT Count(*) AS C" & sInstrucaoSQL
11770:  dset = CR77LibLogin.HSIS.BDConexao.Execute(sQuery)
11775:  iQtdTrab = dset.Fields("c").Value
        ' Percent per row, 100 divided by the count: 400 rows give 0.25, so row 200 shows 50. It
        ' is only recomputed when the count is above zero; with no rows the loop below does not
        ' run.
        Dim sngFator As Single
        ' Rows done in the current phase; together with sngFator it drives the progress bar
        ' in all four phases.
        Dim lContReg As Integer

11780:  If iQtdTrab > 0 Then
11785:      sngFator = (100 / iQtdTrab)
11790:      lContReg = 0
        End If

11800:  sQuery = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno, pffDtRescisao" & sInstrucaoSQL
11805:  sQuery = sQuery & " ORDER BY mteNroFilial, mteCodPessoa ASC"
11810:  dset = CR77LibLogin.HSIS.BDConexao.Execute(sQuery)
11815:  iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

11820:  While Not dset.EOF
11825:      If Not IsDBNull(dset.Fields("pffDtRescisao").Value) Then
11830:          If (CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 And opProjAvP(0).Value) _
                      Or CRBiblioteca.GetTextBoxValue(txeAnoRef) > 2015 Then

11835:              sInstrucaoSQL = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dset.Fields("mteCodPessoa").Value
11840:              dsetvt1 = CR77LibLogin.HSIS.BDConexao.Execute(sInstrucaoSQL)

11845:              If Not dsetvt1.EOF Then
11850:                  If Not IsDBNull(dsetvt1.Fields("rscDataRescisao").Value) Then
11855:                      If dsetvt1.Fields("rscAvisoIndenizado").Value = 1 Then
11860:                          dDataInclusaoAfas = "" & dsetvt1.Fields("rscDataRescisao").Value
11865:                          dDtInicGozoProjAvisoPrv = DateAdd6("d", dsetvt1.Fields("rscNroDiasAviso").Value - 1, dDataInclusaoAfas)
                            Else
11875:                          dDtInicGozoProjAvisoPrv = "" & dsetvt1.Fields("rscDataRescisao").Value
                            End If

                            'Pessoa desligada antes do inicio do processamento
11885:                      If DateDiff6("d", dDtInicGozoProjAvisoPrv, dtInicio) >= 0 Then
11890:                          GoTo L42
                            End If
                        End If
                    End If
                End If
            End If

11920:      If opSitEst(1).Value Then
11925:          If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
11930:              For iRet = 1 To NroFil
11935:                  If vtFil(iRet) = dset.Fields("mteNroFilial").Value Then
11940:                      Exit For
                        End If
                    Next
11955:              If iRet > NroFil Then
11960:                  MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", vbCritical + vbOKOnly, "RAIS")
11965:                  GoTo L72
                    End If
11975:              If vtPrFil(iRet, 9) = "N" Then
11980:                  GoTo L42
                    End If
                Else
11995:              For iRet = 1 To UBound6(tbEmp)
12000:                  If dset.Fields("MteCodEmpresa").Value = tbEmp(iRet) And dset.Fields("mteNroFilial").Value = tbFil(iRet) Then
12005:                      Exit For
                        End If
                    Next
12020:              If iRet > UBound6(tbEmp) Then
12025:                  MsgBox6("Filial Inexistente! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", vbCritical + vbOKOnly, "RAIS")
12030:                  GoTo L72
                    End If
12040:              If vtPrFil(iRet, 9) = "N" Then
12045:                  GoTo L42
                    End If
                End If
            End If

12065:      sInstrucaoSQL = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value
12070:      If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
12075:          sInstrucaoSQL = sInstrucaoSQL & " AND hmvCodEmpresa ='" & sCodEmp & "' and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
            Else
12085:          sInstrucaoSQL = sInstrucaoSQL & " AND hmvCodEmpresa = '" & sCodEmpUnif & "'"
12090:          bRes = False
12095:          For iRet = 1 To UBound6(tbEmp)
12100:              If dset.Fields("MteCodEmpresa").Value = tbEmp(iRet) _
                         And dset.Fields("mteNroFilial").Value = tbFil(iRet) Then
12105:                  sInstrucaoSQL = sInstrucaoSQL & " AND hmvNroFilial = " & tbFilUni(iRet)
12110:                  bRes = True
                    End If
                Next

12125:          If Not bRes Then
12130:              MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, vbCritical + vbOKOnly, "RAIS")
12135:              GoTo L72
                End If
            End If

12150:      sInstrucaoSQL = sInstrucaoSQL & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
12155:      sInstrucaoSQL = sInstrucaoSQL & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12160:      sInstrucaoSQL = sInstrucaoSQL & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
12165:      sInstrucaoSQL = sInstrucaoSQL & " ORDER BY hmvDataMovimentacao DESC"
12170:      dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sInstrucaoSQL)
12175:      If Not dsetvt.EOF Then
12180:          GoTo L42
            End If

12190:      With oRaisTrab
12195:          .CodEmpresa = sCodEmp
12200:          If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
12205:              .NroFilial = dset.Fields("mteNroFilial").Value
                Else
12215:              bRes = False
12220:              For iRet = 1 To UBound6(tbEmp)
12225:                  If dset.Fields("MteCodEmpresa").Value = tbEmp(iRet) And dset.Fields("mteNroFilial").Value = tbFil(iRet) Then
12230:                      .NroFilial = tbFilUni(iRet)
12235:                      bRes = True
                        End If
                    Next

12250:              If Not bRes Then
12255:                  MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, vbCritical + vbOKOnly, "RAIS")
12260:                  GoTo L72
                    End If
                End If
12275:          .CodPessoa = dset.Fields("mteCodPessoa").Value
12280:          .Origem = "C"
12285:          Call .Salva()

12290:          If .Retorno Then
12295:              GoTo L72
                End If
            End With

' Every Phase 1 row, saved or skipped, passes here. The jumps to L42 rely on this to reach
' MoveNext, or the loop would never end.
L42:
12315:      lContReg = lContReg + 1
12320:      iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/4", lContReg * sngFator)
12325:      dset.MoveNext()
12330:      DoEvents6()
        End While

12340:  sInstrucaoSQL = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
12345:  sInstrucaoSQL = sInstrucaoSQL & " PESSOA_PESS"

12350:  If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
12355:      sInstrucaoSQL = sInstrucaoSQL & " WHERE hmvCodEmpresa = '" & sCodEmp & "'"
        Else
12365:      sInstrucaoSQL = sInstrucaoSQL & " WHERE hmvCodEmpresa = '" & sCodEmpUnif & "'"
        End If
12375:  sInstrucaoSQL = sInstrucaoSQL & " AND hmvCodPessoa = pesCodPessoa"
12380:  sInstrucaoSQL = sInstrucaoSQL & " AND pesCodPessoa = pfuCodPessoa"
12385:  sInstrucaoSQL = sInstrucaoSQL & " AND pfuCodPessoa = pffCodPessoa"
12390:  sInstrucaoSQL = sInstrucaoSQL & " AND pffRAISPartcipa = 1"
12395:  sInstrucaoSQL = sInstrucaoSQL & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
12400:  sInstrucaoSQL = sInstrucaoSQL & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
12405:  sInstrucaoSQL = sInstrucaoSQL & " OR  pffDtRescisao is Null)"
12410:  sInstrucaoSQL = sInstrucaoSQL & " AND ((hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
12415:  sInstrucaoSQL = sInstrucaoSQL & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12420:  sInstrucaoSQL = sInstrucaoSQL & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"
12425:  sInstrucaoSQL = sInstrucaoSQL & " OR (hmvDataMovimentacao >=" & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
12430:  sInstrucaoSQL = sInstrucaoSQL & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
12435:  sInstrucaoSQL = sInstrucaoSQL & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"

12440:  For iRet = 1 To iQtdTpPes
12445:      If iRet = 1 Then
12450:          sInstrucaoSQL = sInstrucaoSQL & " AND (pesTipoPessoa = '" & vtTpPess(iRet) & "'"
            Else
12460:          sInstrucaoSQL = sInstrucaoSQL & " OR pesTipoPessoa = '" & vtTpPess(iRet) & "'"
            End If
        Next
12475:  sInstrucaoSQL = sInstrucaoSQL & ")"

12480:  iQtdTrab = 0
12485:  sQuery = "SELECT Count(*) AS C" & sInstrucaoSQL
12490:  dset = CR77LibLogin.HSIS.BDConexao.Execute(sQuery)
12495:  iQtdTrab = dset.Fields("c").Value

12500:  If iQtdTrab > 0 Then
12505:      sngFator = (100 / iQtdTrab)
12510:      lContReg = 0
        End If

12520:  sQuery = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna" & sInstrucaoSQL
12525:  sQuery = sQuery & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"
12530:  dset = CR77LibLogin.HSIS.BDConexao.Execute(sQuery)
12535:  iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
12540:  While Not dset.EOF
12545:      If opSitEst(1).Value Then
12550:          For iRet = 1 To NroFil
12555:              If vtFil(iRet) = dset.Fields("hmvNroFilial").Value Then
12560:                  Exit For
                    End If
                Next
12575:          If iRet > NroFil Then
12580:              MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields("hmvNroFilial").Value & " (Matr." & dset.Fields("pesMatrExterna").Value & ")", vbCritical + vbOKOnly, "RAIS")
12585:              GoTo L72
                End If
12595:          If vtPrFil(iRet, 9) = "N" Then
12600:              GoTo L48
                End If
            End If

12615:      If Format6(dset.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
12620:          sInstrucaoSQL = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value
12625:          If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
12630:              sInstrucaoSQL = sInstrucaoSQL & " AND hmvCodEmpresa ='" & sCodEmp & "'"
                Else
12640:              sInstrucaoSQL = sInstrucaoSQL & " AND hmvCodEmpresa = '" & sCodEmpUnif & "'"
                End If
12650:          sInstrucaoSQL = sInstrucaoSQL & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(dset.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
12655:          sInstrucaoSQL = sInstrucaoSQL & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12660:          sInstrucaoSQL = sInstrucaoSQL & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
12665:          sInstrucaoSQL = sInstrucaoSQL & " ORDER BY hmvDataMovimentacao DESC"
12670:          dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sInstrucaoSQL)

12675:          If Not dsetvt.EOF Then
12680:              GoTo L48
                End If

                'Se exitir registro a pessoa volta para a empresa original
                'até a última admissão.
            End If
12695:      With oRaisTrab
12700:          .CodEmpresa = sCodEmp
12705:          .NroFilial = dset.Fields("hmvNroFilial").Value
12710:          .CodPessoa = dset.Fields("hmvCodPessoa").Value
12715:          If Not .RegJaExiste() Then
12720:              .Origem = "H"
12725:              Call .Salva()
12730:              If .Retorno Then
12735:                  GoTo L72
                    End If
                End If
            End With
' Phase 2 adds workers found in HIST_MOVIMENTACAO with an entry movement (CE, FE, IE, TE) up to
' DtFinal, or an exit movement (CS, FS, IS, TS) on or after dtInicio. The contract must have
' started by DtFinal and must not have been terminated before dtInicio; unlike Phase 1, there is
' no six-month margin here.
L48:

12760:      lContReg = lContReg + 1
12765:      iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/4", lContReg * sngFator)
12770:      dset.MoveNext()
        End While

        ' Phase 3 turns each RAIS_TRAB row of the company into one RAIS row per distinct vinculo.
        ' The filter is ratCodEmpresa = sCodEmp even in unified mode, because Phases 1 and 2
        ' always save RAIS_TRAB under sCodEmp. All joins are inner joins, so a worker without a
        ' schedule in company '000', or without a PESSOA_FISICA row, is neither counted nor
        ' written. The count and the select share this FROM and WHERE, so the progress percentage
        ' ends at 100.
        sInstrucaoSQL = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
12785:  sInstrucaoSQL = sInstrucaoSQL & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
12790:  sInstrucaoSQL = sInstrucaoSQL & " WHERE  ratCodEmpresa = '" & sCodEmp & "'"
12795:  sInstrucaoSQL = sInstrucaoSQL & " AND ratCodPessoa = pesCodPessoa"
12800:  sInstrucaoSQL = sInstrucaoSQL & " AND pesCodPessoa = pfuCodPessoa"
12805:  sInstrucaoSQL = sInstrucaoSQL & " AND pfuCodPessoa = pffCodPessoa"
12810:  sInstrucaoSQL = sInstrucaoSQL & " AND pffCodPessoa = pfiCodPessoa"
12815:  sInstrucaoSQL = sInstrucaoSQL & " AND pffCodHorario = H.CodHorario"
12820:  sInstrucaoSQL = sInstrucaoSQL & " AND H.CodEmpresa = '000'"
12825:  sInstrucaoSQL = sInstrucaoSQL & " AND H.CodEmpresa = GH.CodEmpresa"
12830:  sInstrucaoSQL = sInstrucaoSQL & " AND H.CodGrupo = GH.CodGrupo"
12835:  sInstrucaoSQL = sInstrucaoSQL & " AND ratCodEmpresa = empCodEmpresa"
12840:  sInstrucaoSQL = sInstrucaoSQL & " AND ratCodEmpresa = filCodEmpresa"
12845:  sInstrucaoSQL = sInstrucaoSQL & " AND ratNroFilial = filNroFilial"

12850:  iQtdTrab = 0
12855:  sQuery = "SELECT Count(*) AS C" & sInstrucaoSQL
12860:  dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sQuery)
12865:  iQtdTrab = dsetrat.Fields("c").Value

12870:  If iQtdTrab > 0 Then
12875:      sngFator = (100 / iQtdTrab)
12880:      lContReg = 0
        End If

12890:  sQuery = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
12895:  sQuery = sQuery & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
12900:  sQuery = sQuery & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
12905:  sQuery = sQuery & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
12910:  sQuery = sQuery & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
12915:  sQuery = sQuery & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
12920:  sQuery = sQuery & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
12925:  sQuery = sQuery & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
12930:  sQuery = sQuery & " pffRacaCor,"
12935:  sQuery = sQuery & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
12940:  sQuery = sQuery & sInstrucaoSQL
12945:  sQuery = sQuery & " ORDER BY ratNroFilial, ratCodPessoa ASC"
12950:  dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sQuery)
12955:  For iRet = 1 To 9999
12960:      vtFilEx(iRet) = 0
        Next
12970:  iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
12975:  While Not dsetrat.EOF
12980:      iRetPsq = fGetRemun()
12985:      If iRetPsq = -1 Then GoTo L72
12990:      vtFilEx(dsetrat.Fields("ratNroFilial").Value) = 1
12995:      iVincTemp = 0
13000:      While True

13005:          iVincTemp = iVincTemp + 1
13010:          If iVincTemp > iNroVincDif Then
13015:              Exit While
                End If
13025:          With oRais
13030:              .CodEmpresa = sCodEmp
13035:              .NroFilial = dsetrat.Fields("ratNroFilial").Value
13040:              .CodPessoa = dsetrat.Fields("ratCodPessoa").Value
13045:              .Negativa = 0

13050:              .PisPasep = If(IsDBNull(dsetrat.Fields("pfiPISNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiPISNumeroDigito").Value, "00000000000"))

13055:              PesNomeExtenso.Value = Trim(dsetrat.Fields("pesNomeExtenso").Value)
13060:              sNome = CR77Lib.oLib.CR_fEliminaAcentos(PesNomeExtenso.Value, False)
13065:              .Nome = Mid(Trim(sNome), 1, 52)

13070:              .DtNasc = Format6(Day(dsetrat.Fields("pfiDataNascim").Value), "00") & Format6(Month(dsetrat.Fields("pfiDataNascim").Value), "00") & Format6(Year(dsetrat.Fields("pfiDataNascim").Value), "0000")

13075:              .Nacion = If(IsDBNull(dsetrat.Fields("pfiNacionalidade").Value), "00", dsetrat.Fields("pfiNacionalidade").Value)

13080:              If IsDBNull(dsetrat.Fields("pfiNacionalidade").Value) OrElse Trim(dsetrat.Fields("pfiNacionalidade").Value) <> "10" Then
13085:                  If Not IsDBNull(dsetrat.Fields("pfiDtChegada").Value) Then
13090:                      .AnoCheg = Format6(Year(dsetrat.Fields("pfiDtChegada").Value), "0000")
                        Else
13100:                      .AnoCheg = "0000"
                        End If
                    Else
13115:                  .AnoCheg = "0000"
                    End If

13125:              If Not IsDBNull(dsetrat.Fields("pfiGrauInstrucao").Value) Then
13130:                  vrCodRAIS = fGetCodRAIS("GRAUINST", dsetrat.Fields("pfiGrauInstrucao").Value)
13135:                  If Trim(vrCodRAIS) = "" Then
13140:                      .GrauInstr = "0"
                        Else
13150:                      .GrauInstr = vrCodRAIS
                        End If
                    Else
13165:                  .GrauInstr = "0"
                    End If

13175:              .CPF = If(IsDBNull(dsetrat.Fields("pfiCPFNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiCPFNumeroDigito").Value, "00000000000"))

                    '* Carteira de Trabalho
13180:              If Not IsDBNull(dsetrat.Fields("pfiCTPSNumero").Value) Then
13185:                  sAux = Val(dsetrat.Fields("pfiCTPSNumero").Value)
13190:                  iAux = Len6(sAux)
13195:                  If iAux > 8 Then
13200:                      .NumCart = Strings.Left(sAux, 8)
                        Else
13210:                      .NumCart = Strings.Right("00000000" & sAux, 8)
                        End If
                    Else
13225:                  .NumCart = "00000000"
                    End If

                    '* Serie
13235:              If Not IsDBNull(dsetrat.Fields("pfiCTPSSerie").Value) Then
13240:                  sAux = Val(dsetrat.Fields("pfiCTPSSerie").Value)
13245:                  iAux = Len6(sAux)
13250:                  If iAux > 5 Then
13255:                      .SerieCart = Strings.Left(sAux, 5)
                        Else
13265:                      .SerieCart = Strings.Right("00000" & sAux, 5)
                        End If
                    Else
13280:                  .SerieCart = "00000"
                    End If

13290:              If vtVincDifInscr(iVincTemp) = String6(14, "0") Then
13295:                  iRetPsq = fGetDtEntr()
                    Else
13305:                  If iVincTemp = 1 Then
13310:                      iRetPsq = fGetDtEntr()
                        Else
13320:                      iInd1 = 0
13325:                      For iRet = 1 To 12
13330:                          If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
13335:                              iInd1 = iRet
13340:                              Exit For
                                End If
                            Next
13355:                      If iInd1 Then
13360:                          sDtCalc = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iInd1, txeAnoRef.Text) & "/" _
                                      & Format6(iInd1, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13365:                          bRes = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, sDtCalc, sCGCIncor, sSitFval, dDataInclusaoAfas)
13370:                          If bRes And dDataInclusaoAfas <> "" Then
13375:                              sDtCalc = Format6("01/" & Format6(iInd1, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13380:                              If Format6(dDataInclusaoAfas, "yyyy/mm/dd") >= Format6(sDtCalc, "yyyy/mm/dd") Then
13385:                                  .dtAdm = Format6(Day(dDataInclusaoAfas), "00") & Format6(Month(dDataInclusaoAfas), "00") & Format6(Year(dDataInclusaoAfas), "0000")
13390:                                  .TpAdm = "04"
13395:                                  .CodEmpresaAnt = sCodEmp
13400:                                  .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    Else
13410:                                  .dtAdm = "01" & Format6(Month(CDate(sDtCalc)), "00") & Format6(Year(CDate(sDtCalc)), "0000")
13415:                                  .TpAdm = "04"
13420:                                  .CodEmpresaAnt = sCodEmp
13425:                                  .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    End If
                                Else
13440:                              .dtAdm = "01" & Format6(Month(CDate(sDtCalc)), "00") & Format6(Year(CDate(sDtCalc)), "0000")
13445:                              .TpAdm = "04"
13450:                              .CodEmpresaAnt = sCodEmp
13455:                              .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                End If
                            Else
13470:                          iRetPsq = fGetDtEntr()
                            End If
                        End If
                    End If
13490:              If iRetPsq = -1 Then GoTo L72
13495:              If Not IsDBNull(dsetrat.Fields("pffRAISTpSalario").Value) Then
13500:                  vrCodRAIS = fGetCodRAIS("TPSLRAIS", dsetrat.Fields("pffRAISTpSalario").Value)
13505:                  If Trim(vrCodRAIS) = "" Then
13510:                      .TipoSal = "0"
                        Else
13520:                      .TipoSal = vrCodRAIS
                        End If
                    Else
13535:                  .TipoSal = "0"
                    End If
13545:              If IsDBNull(dsetrat.Fields("CHSemanal").Value) Then
13550:                  .Horas = "00"
                    Else
13560:                  .Horas = Format6(CR77Lib.oLib.CR_fFormataValor(dsetrat.Fields("CHSemanal").Value), "00")
                    End If

13570:              If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
13575:                  vrCodRAIS = fGetCodRAIS("VINCRAIS", dsetrat.Fields("pffRAISTpVinculo").Value)
13580:                  If Trim(vrCodRAIS) = "" Then
13585:                      .VincEmpr = "00"
                        Else
13595:                      .VincEmpr = Format6(vrCodRAIS, "00")
                        End If
                    Else
13610:                  .VincEmpr = "00"
                    End If

13620:              If Not IsDBNull(dsetrat.Fields("pffFGTSDtOpcao").Value) Then
13625:                  .Opcao = "1"
13630:                  .MesOpcao = Format6(Month(dsetrat.Fields("pffFGTSDtOpcao").Value), "00")
13635:                  .AnoOpcao = Format6(Year(dsetrat.Fields("pffFGTSDtOpcao").Value), "0000")
                    Else
13645:                  .Opcao = "2"
13650:                  .MesOpcao = "00"
13655:                  .AnoOpcao = "0000"
                    End If

                    '* Desligamento
13665:              If vtVincDifInscr(iVincTemp) = String6(14, "0") Then
13670:                  iRetPsq = fGetDtDeslg()
                    Else
13680:                  If iVincTemp = iNroVincDif Then
13685:                      iRetPsq = fGetDtDeslg()
                        Else
13695:                      iInd1 = 0
13700:                      For iRet = 1 To 12
13705:                          If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
13710:                              iInd1 = iRet
                                End If
                            Next
13725:                      If iInd1 Then
13730:                          sDtCalc = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iInd1, txeAnoRef.Text) & "/" _
                                      & Format6(iInd1, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")

13735:                          sDtCalc = DateAdd6("d", 1, sDtCalc)

13740:                          bRes = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, sDtCalc, sCGCIncor, sSitFval, dDataInclusaoAfas)
13745:                          If bRes And dDataInclusaoAfas <> "" Then
13750:                              sDtCalc = Format6("01/" & Format6(iInd1, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13755:                              If Format6(dDataInclusaoAfas, "yyyy/mm/dd") > Format6(sDtCalc, "yyyy/mm/dd") Then
13760:                                  dDataInclusaoAfas = DateAdd6("d", -1, dDataInclusaoAfas)
13765:                                  .DtDeslig = Format6(Day(dDataInclusaoAfas), "00") & Format6(Month(dDataInclusaoAfas), "00")
13770:                                  .CausaDeslig = "31"
                                    Else
13780:                                  .DtDeslig = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iInd1, txeAnoRef.Text), "00") & Format6(Month(CDate(sDtCalc)), "00")
13785:                                  .CausaDeslig = "31"
                                    End If
                                Else
13800:                              .DtDeslig = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iInd1, txeAnoRef.Text), "00") & Format6(iInd1, "00")
13805:                              .CausaDeslig = "31"
                                End If
                            Else
13820:                          iRetPsq = fGetDtDeslg()
                            End If
                        End If
                    End If
13840:              If iRetPsq = -1 Then GoTo L72

                    '* Salário Contratual
13845:              If vtVincDifInscr(iVincTemp) = String6(14, "0") Then
13850:                  iRetPsq = fGetSalContr(dtSaida)
                    Else
13860:                  If iVincTemp = iNroVincDif Then
13865:                      iRetPsq = fGetSalContr(dtSaida)
                        Else
13875:                      iInd1 = 0
13880:                      For iRet = 1 To 12
13885:                          If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
13890:                              iInd1 = iRet
                                End If
                            Next
13905:                      If iInd1 Then
13910:                          sDtCalc = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iInd1, txeAnoRef.Text) & "/" _
                                      & Format6(iInd1, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13915:                          iRetPsq = fGetSalContr(sDtCalc)
                            Else
13925:                          iRetPsq = fGetSalContr(dtSaida)
                            End If
                        End If
                    End If

13945:              If iRetPsq = -1 Then GoTo L72
                    '* Afastamentos

13950:              If vtVincDifInscr(iVincTemp) = String6(14, "0") Then
13955:                  If Format6(dtEntrada, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
13960:                      bAfastado = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, dtSaida)
                        Else
13970:                      bAfastado = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtEntrada, dtSaida)
                        End If
                    Else
13985:                  iRemVinc = 0
13990:                  iRemVincAnt = 0

13995:                  For iInd1 = 1 To 12
14000:                      If vtVinc(iInd1) = vtVincDifCod(iVincTemp) Then
14005:                          If iRemVinc = 0 Then
14010:                              iRemVinc = iInd1
                                End If
14020:                          iRemVincAnt = iInd1
                            End If
                        Next

14035:                  If iRemVinc <> 0 And iRemVincAnt <> 0 Then
14040:                      dDtInicAfastProjAvisoPrv = Format6("01/" & Format6(iRemVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
14045:                      sDtCalc = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iRemVincAnt, txeAnoRef.Text) & "/" _
                                 & Format6(iRemVincAnt, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
14050:                      bAfastado = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dDtInicAfastProjAvisoPrv, sDtCalc)
                        Else
14060:                      bAfastado = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, DtFinal)
                        End If

                    End If

                    '* Motivo
14075:              .MotAf1 = "00"
                    '* Inicio do afastamento
14080:              .DtIniAf1 = "0000"
14085:              .DtFimAf1 = "0000"

                    '* Motivo
14090:              .MotAf2 = "00"
                    '* Inicio do afastamento
14095:              .DtIniAf2 = "0000"
14100:              .DtFimAf2 = "0000"
                    '* Motivo
14105:              .MotAf3 = "00"
                    '* Inicio do afastamento
14110:              .DtIniAf3 = "0000"
14115:              .DtFimAf3 = "0000"
14120:              .QtdeDiasAf = 0
14125:              If bAfastado Then
14130:                  If UBound6(vt_RaisAfast) < 4 Then

14135:                      For iRet = 1 To UBound6(vt_RaisAfast)
14140:                          If iRet = 1 Then
14145:                              .MotAf1 = vt_RaisAfast(iRet).MotvoAfa
14150:                              .DtIniAf1 = Format6(Day(vt_RaisAfast(iRet).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(iRet).DtIniAfa), "00")
14155:                              .DtFimAf1 = Format6(Day(vt_RaisAfast(iRet).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(iRet).DtFimAfa), "00")
                                ElseIf iRet = 2 Then
14165:                              .MotAf2 = vt_RaisAfast(iRet).MotvoAfa
14170:                              .DtIniAf2 = Format6(Day(vt_RaisAfast(iRet).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(iRet).DtIniAfa), "00")
14175:                              .DtFimAf2 = Format6(Day(vt_RaisAfast(iRet).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(iRet).DtFimAfa), "00")
                                ElseIf iRet = 3 Then
14185:                              .MotAf3 = vt_RaisAfast(iRet).MotvoAfa
14190:                              .DtIniAf3 = Format6(Day(vt_RaisAfast(iRet).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(iRet).DtIniAfa), "00")
14195:                              .DtFimAf3 = Format6(Day(vt_RaisAfast(iRet).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(iRet).DtFimAfa), "00")
                                End If
                            Next
                        Else
14215:                      For iRet = 1 To 3
14220:                          iQtdeDiasAux = 0
14225:                          iRet1 = 0
14230:                          For iRet2 = 1 To UBound6(vt_RaisAfast)
14235:                              If vt_RaisAfast(iRet2).SituaAfa = "" Then
14240:                                  If vt_RaisAfast(iRet2).QtDiaAfa > iQtdeDiasAux Then
14245:                                      iQtdeDiasAux = vt_RaisAfast(iRet2).QtDiaAfa
14250:                                      iRet1 = iRet2
                                        End If
                                    End If
                                Next
14270:                          vt_RaisAfast(iRet1).SituaAfa = "1"
                            Next

14280:                      iRet1 = 0
14285:                      For iRet2 = 1 To UBound6(vt_RaisAfast)
14290:                          If vt_RaisAfast(iRet2).SituaAfa = "1" Then
14295:                              iRet1 = iRet1 + 1
14300:                              If iRet1 = 1 Then
14305:                                  .MotAf1 = vt_RaisAfast(iRet2).MotvoAfa
14310:                                  .DtIniAf1 = Format6(Day(vt_RaisAfast(iRet2).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(iRet2).DtIniAfa), "00")
14315:                                  .DtFimAf1 = Format6(Day(vt_RaisAfast(iRet2).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(iRet2).DtFimAfa), "00")
                                    ElseIf iRet1 = 2 Then
14325:                                  .MotAf2 = vt_RaisAfast(iRet2).MotvoAfa
14330:                                  .DtIniAf2 = Format6(Day(vt_RaisAfast(iRet2).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(iRet2).DtIniAfa), "00")
14335:                                  .DtFimAf2 = Format6(Day(vt_RaisAfast(iRet2).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(iRet2).DtFimAfa), "00")
                                    ElseIf iRet1 = 3 Then
14345:                                  .MotAf3 = vt_RaisAfast(iRet2).MotvoAfa
14350:                                  .DtIniAf3 = Format6(Day(vt_RaisAfast(iRet2).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(iRet2).DtIniAfa), "00")
14355:                                  .DtFimAf3 = Format6(Day(vt_RaisAfast(iRet2).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(iRet2).DtFimAfa), "00")
                                    End If
                                End If
                            Next
                        End If
14380:                  .QtdeDiasAf = iTotDiasAfast
                    End If

                    '* CBO
14390:              .CBO = If(IsDBNull(cboColab), "000000", Strings.Right(Format6(cboColab, "000000"), 6))

                    '* Salário Contratual
14395:              dSalContr = 0
14400:              dSalContr = salContr
14405:              If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
14410:                  If dsetrat.Fields("pffRAISTpVinculo").Value = "80" Then
14415:                      dSalContr = dSalContr + vlrDiretor
                        End If
                    End If
14430:              If dsetrat.Fields("pffRAISComissao").Value = 1 Or dsetrat.Fields("pffRAISComissao").Value = 2 Then
14435:                  dSalContr = dSalContr + totComis
                    End If
14445:              .salContr = dSalContr
14450:              If vtVinc(1) = vtVincDifCod(iVincTemp) Then
14455:                  .RemJan = vtRaisGlo(1, 1)
                    Else
14465:                  .RemJan = 0
                    End If
14475:              If vtVinc(2) = vtVincDifCod(iVincTemp) Then
14480:                  .RemFev = vtRaisGlo(2, 1)
                    Else
14490:                  .RemFev = 0
                    End If
14500:              If vtVinc(3) = vtVincDifCod(iVincTemp) Then
14505:                  .RemMar = vtRaisGlo(3, 1)
                    Else
14515:                  .RemMar = 0
                    End If
14525:              If vtVinc(4) = vtVincDifCod(iVincTemp) Then
14530:                  .RemAbr = vtRaisGlo(4, 1)
                    Else
14540:                  .RemAbr = 0
                    End If
14550:              If vtVinc(5) = vtVincDifCod(iVincTemp) Then
14555:                  .RemMai = vtRaisGlo(5, 1)
                    Else
14565:                  .RemMai = 0
                    End If
14575:              If vtVinc(6) = vtVincDifCod(iVincTemp) Then
14580:                  .RemJun = vtRaisGlo(6, 1)
                    Else
14590:                  .RemJun = 0
                    End If
14600:              If vtVinc(7) = vtVincDifCod(iVincTemp) Then
14605:                  .RemJul = vtRaisGlo(7, 1)
                    Else
14615:                  .RemJul = 0
                    End If
14625:              If vtVinc(8) = vtVincDifCod(iVincTemp) Then
14630:                  .RemAgo = vtRaisGlo(8, 1)
                    Else
14640:                  .RemAgo = 0
                    End If
14650:              If vtVinc(9) = vtVincDifCod(iVincTemp) Then
14655:                  .RemSet = vtRaisGlo(9, 1)
                    Else
14665:                  .RemSet = 0
                    End If
14675:              If vtVinc(10) = vtVincDifCod(iVincTemp) Then
14680:                  .RemOut = vtRaisGlo(10, 1)
                    Else
14690:                  .RemOut = 0
                    End If
14700:              If vtVinc(11) = vtVincDifCod(iVincTemp) Then
14705:                  .RemNov = vtRaisGlo(11, 1)
                    Else
14715:                  .RemNov = 0
                    End If
14725:              If vtVinc(12) = vtVincDifCod(iVincTemp) Then
14730:                  .RemDez = vtRaisGlo(12, 1)
                    Else
14740:                  .RemDez = 0
                    End If

14750:              totAdt13 = 0
14755:              tot13Sal = 0
14760:              For iRet = 1 To 12
14765:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
14770:                      totAdt13 = totAdt13 + vtRaisGlo(iRet, 2)
14775:                      tot13Sal = tot13Sal + vtRaisGlo(iRet, 3)
                        End If
                    Next

                    '* Adiantamento de 13
14790:              .RemAd13 = totAdt13
                    '* 13 Salário
14795:              .Rem13Sal = tot13Sal
14800:              If totAdt13 <> 0 Then
14805:                  If Not IsDBNull(dsetrat.Fields("pffRAISMesAdt13Sal").Value) Then
14810:                      If dsetrat.Fields("pffRAISMesAdt13Sal").Value <> 0 Then
14815:                          .MesAd13 = Format6(Trim(dsetrat.Fields("pffRAISMesAdt13Sal").Value), "00")
                            Else
14825:                          .MesAd13 = Format6(mesAdt13, "00")
                            End If
                        Else
14840:                      .MesAd13 = Format6(mesAdt13, "00")
                        End If
                    Else
14855:                  .MesAd13 = String6(2, "0")
                    End If

                    '* Mes do 13 Saláro
14865:              If vtVincDifInscr(iVincTemp) = String6(14, "0") Then
14870:                  CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
14875:                  sMatricProcSal = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
                    Else
14885:                  CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
14890:                  sMatricProcSal = CR77Lib.oModObj.CR_fPesqPrGrp(vtVincCodGRPS(iVincTemp), 24)
14895:                  If Trim(sMatricProcSal) = "" Then
14900:                      sMatricProcSal = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
                        End If
                    End If
14915:              If tot13Sal <> 0 Then
14920:                  If Not IsDBNull(dsetrat.Fields("pffRAISMes13Sal").Value) Then
14925:                      If dsetrat.Fields("pffRAISMes13Sal").Value <> 0 Then
14930:                          .mes13Sal = Format6(Trim(dsetrat.Fields("pffRAISMes13Sal").Value), "00")
                            Else
14940:                          If UCase(sMatricProcSal) = "S" Then
14945:                              .mes13Sal = "99"
                                Else
14955:                              .mes13Sal = Format6(mes13Sal, "00")

14960:                              If CR77LibLogin.HSIS.CustomID = "CST0027" Then
14965:                                  If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
14970:                                      .MesAd13 = Val(.MesAd13) - 1
14975:                                      If Val(.MesAd13) < 0 Then
14980:                                          .MesAd13 = 0
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        Else
15015:                      If UCase(sMatricProcSal) = "S" Then
15020:                          .mes13Sal = "99"
                            Else
15030:                          .mes13Sal = Format6(mes13Sal, "00")

15035:                          If CR77LibLogin.HSIS.CustomID = "CST0027" Then
15040:                              If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
15045:                                  .MesAd13 = Val(.MesAd13) - 1
15050:                                  If Val(.MesAd13) < 0 Then
15055:                                      .MesAd13 = 0
                                        End If
                                    End If
                                End If

                            End If

                        End If
                    Else
15090:                  .mes13Sal = String6(2, "0")
                    End If

15100:              If Not IsDBNull(dsetrat.Fields("pffRacaCor").Value) Then
15105:                  If Trim(dsetrat.Fields("pffRacaCor").Value) = "0" Then
15110:                      .RacaCor = "1"
                        Else
15120:                      .RacaCor = Strings.Right(Trim(dsetrat.Fields("pffRacaCor").Value), 1)
                        End If
                    Else
15135:                  If txRacaCor.Text <> "" Then
15140:                      .RacaCor = Strings.Right(Trim(txRacaCor.Text), 1)
                        Else
15150:                      .RacaCor = Space(1)
                        End If
                    End If

                    '* Indicador de Deficiencia Fisica
15165:              If Not IsDBNull(dsetrat.Fields("pfiDeficFisico").Value) Then
15170:                  Select Case dsetrat.Fields("pfiDeficFisico").Value
                            ' Values 2 and 5 are written as 6 without looking at the deficiency
                            ' type.
                            Case 2, 5
15175:                          .DeficFisico = 6
                            ' Values 0, 3 and 4 are written as 0.
                            Case 0, 3, 4
15180:                          .DeficFisico = 0
                            ' Other values take the code mapped from pfiTipoDeficiencia through
                            ' TPDEFIC. A missing type or mapping leaves a blank, while a null
                            ' pfiDeficFisico gives "0".
                            Case Else
15185:                          If Not IsDBNull(dsetrat.Fields("pfiTipoDeficiencia").Value) Then
15190:                              vrTipoDefic = fGetCodRAIS("TPDEFIC", dsetrat.Fields("pfiTipoDeficiencia").Value)
15195:                              If Trim(vrTipoDefic) = "" Then
15200:                                  .DeficFisico = Space(1)
                                    Else
15210:                                  .DeficFisico = vrTipoDefic
                                    End If
                                Else
15225:                              .DeficFisico = Space(1)
                                End If
                        End Select
                    Else
15245:                  .DeficFisico = "0"
                    End If

15255:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(9)
15260:              If Not IsNumeric6(Trim(sVlrParamGlobal)) Then
15265:                  .IndAlvara = "2"
                    Else
15275:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15280:                      If UCase(oEstCUs.VcuString) = "S" Then
15285:                          .IndAlvara = "1"
                            Else
15295:                          .IndAlvara = "2"
                            End If
                        Else
15310:                      .IndAlvara = "2"
                        End If
                    End If

                    '* Sexo
15325:              If dsetrat.Fields("pfiSexo").Value = 0 Then
15330:                  .Sexo = "2"
                    Else
15340:                  .Sexo = "1"
                    End If

                    '* aviso prévio indenizado
15350:              AvisoPrevio = 0
15355:              For iRet = 1 To 12
15360:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
15365:                      AvisoPrevio = AvisoPrevio + vtRaisGlo(iRet, 6)
                        End If
                    Next
15380:              .AvPrevioInd = AvisoPrevio

                    '* adicional de férias
15385:              dAux = 0
15390:              For iRet = 1 To 12
15395:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
15400:                      dAux = dAux + vtRaisGlo(iRet, 7)
                        End If
                    Next
15415:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(20)
15420:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
15425:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15430:                      dAux = oEstCUs.VcuValorDbl
                        End If
                    End If
15445:              .ResFerias = dAux

                    '* Horas Extras
15450:              dAux = 0
15455:              For iRet = 1 To 12
15460:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
15465:                      dAux = dAux + vtRaisGlo(iRet, 8)
                        End If
                    Next
15480:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(21)
15485:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
15490:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15495:                      dAux = oEstCUs.VcuValorDbl
                        End If
                    End If
15510:              .ResHorExtras = dAux

                    '* meses união horas extras 
15515:              dAux = 0
15520:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(22)
15525:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
15530:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15535:                      dAux = oEstCUs.VcuValorInt
                        End If
                    End If
15550:              .ResHorExtrasM = dAux

                    '* acréscimo salarial
15555:              dAux = 0
15560:              For iRet = 1 To 12
15565:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
15570:                      dAux = dAux + vtRaisGlo(iRet, 9)
                        End If
                    Next
15585:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(23)
15590:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
15595:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15600:                      dAux = oEstCUs.VcuValorDbl
                        End If
                    End If
15615:              .ResAcrSalar = dAux

                    '* meses união acréscimo salarial 
15620:              dAux = 0
15625:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(24)
15630:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
15635:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15640:                      dAux = oEstCUs.VcuValorInt
                        End If
                    End If
15655:              .ResAcrSalarM = dAux

                    '* Outros acréscimos
15660:              dAux = 0
15665:              For iRet = 1 To 12
15670:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
15675:                      dAux = dAux + vtRaisGlo(iRet, 10)
                        End If
                    Next
15690:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(25)
15695:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
15700:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15705:                      dAux = oEstCUs.VcuValorDbl
                        End If
                    End If
15720:              .ResOutrAcrSalar = dAux

                    '* meses união outros acréscimos
15725:              dAux = 0
15730:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(26)
15735:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
15740:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15745:                      dAux = oEstCUs.VcuValorInt
                        End If
                    End If
15760:              .ResOutrAcrSalarM = dAux

                    '* Multa FGTS
15765:              dAux = 0
15770:              For iRet = 1 To 12
15775:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
15780:                      dAux = dAux + vtRaisGlo(iRet, 11)
                        End If
                    Next
15795:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(27)
15800:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
15805:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
15810:                      dAux = oEstCUs.VcuValorDbl
                        End If
                    End If
15825:              .ResMultaFGTS = dAux

                    '* Valor cont. associativa
15830:              dAux = 0
15835:              dAux1 = 0
15840:              sCodSindAFV = ""
15845:              sCodSindAFV1 = ""
15850:              For iRet = 1 To 12
15855:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
15860:                      If vtRaisGlo(iRet, 12) Then
15865:                          If sCodSindAFV = "" Then
15870:                              sCodSindAFV = vtVincSind(iRet)
15875:                              dAux = dAux + vtRaisGlo(iRet, 12)
                                Else
15885:                              If sCodSindAFV = vtVincSind(iRet) Then
15890:                                  dAux = dAux + vtRaisGlo(iRet, 12)
                                    Else
15900:                                  If sCodSindAFV1 = "" Then
15905:                                      sCodSindAFV1 = vtVincSind(iRet)
15910:                                      dAux1 = dAux1 + vtRaisGlo(iRet, 12)
                                        Else
15920:                                      dAux1 = dAux1 + vtRaisGlo(iRet, 12)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

15955:              .ValorContrAssociativa1 = dAux

                    '* CNPJ Cont. Associativa
15960:              If sCodSindAFV <> "" Then
15965:                  .CNPJContrAssociativa1 = CR77Lib.oModObj.CR_fGetCNPJSind(sCodSindAFV)
                    Else
15975:                  .CNPJContrAssociativa1 = String6(14, "0")
                    End If

15985:              .ValorContrAssociativa2 = dAux1
15990:              If sCodSindAFV1 <> "" Then
15995:                  .CNPJContrAssociativa2 = CR77Lib.oModObj.CR_fGetCNPJSind(sCodSindAFV1)
                    Else
16005:                  .CNPJContrAssociativa2 = String6(14, "0")
                    End If

                    '* Valor Contr Sindical
16015:              dAux = 0
16020:              sCodSindAFV = ""
16025:              For iRet = 1 To 12
16030:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
16035:                      dAux = dAux + vtRaisGlo(iRet, 13)
16040:                      If vtRaisGlo(iRet, 13) Then
16045:                          If sCodSindAFV = "" Then
16050:                              sCodSindAFV = vtVincSind(iRet)
                                End If
                            End If
                        End If
                    Next
16075:              .ValorContrSindical = dAux

                    '* CNPJ Cont. Sindical
16080:              If sCodSindAFV <> "" Then
16085:                  .CNPJContrSindical = CR77Lib.oModObj.CR_fGetCNPJSind(sCodSindAFV)
                    Else
16095:                  .CNPJContrSindical = String6(14, "0")
                    End If

                    '* Valor Contr. Assistencial
16105:              dAux = 0
16110:              sCodSindAFV = ""
16115:              For iRet = 1 To 12
16120:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
16125:                      dAux = dAux + vtRaisGlo(iRet, 14)
16130:                      If vtRaisGlo(iRet, 14) Then
16135:                          If sCodSindAFV = "" Then
16140:                              sCodSindAFV = vtVincSind(iRet)
                                End If
                            End If
                        End If
                    Next
16165:              .ValorContrAssistencial = dAux

                    '* CNPJ Cont. Assistencial
16170:              If sCodSindAFV <> "" Then
16175:                  .CNPJContrAssistencial = CR77Lib.oModObj.CR_fGetCNPJSind(sCodSindAFV)
                    Else
16185:                  .CNPJContrAssistencial = String6(14, "0")
                    End If

                    '* Valor Contr. Confederativa
16195:              dAux = 0
16200:              sCodSindAFV = ""
16205:              For iRet = 1 To 12
16210:                  If vtVinc(iRet) = vtVincDifCod(iVincTemp) Then
16215:                      dAux = dAux + vtRaisGlo(iRet, 15)
16220:                      If vtRaisGlo(iRet, 15) Then
16225:                          If sCodSindAFV = "" Then
16230:                              sCodSindAFV = vtVincSind(iRet)
                                End If
                            End If
                        End If
                    Next
16255:              .ValorContrConfederativa = dAux

                    '* CNPJ Cont. Confederativa
16260:              If sCodSindAFV <> "" Then
16265:                  .CNPJContrConfederativa = CR77Lib.oModObj.CR_fGetCNPJSind(sCodSindAFV)
                    Else
16275:                  .CNPJContrConfederativa = String6(14, "0")
                    End If

                    '* Cod. Municipio Trabalho
16285:              .CodMunicipioTrabalho = String6(7, "0")

16290:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(28)
16295:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
16300:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
16305:                      If oEstCUs.VcuString <> "" Then
16310:                          .CodMunicipioTrabalho = oEstCUs.VcuString
                            End If
                        End If
                    End If

                    'Quantidade de horas trabalhadas janeiro
16330:              If vtVinc(1) = vtVincDifCod(iVincTemp) Then
16335:                  If Format6(vtRaisGlo(1, 16) - Int(vtRaisGlo(1, 16)), "#,##0.00") > 0.5 Then
16340:                      .HorasTrabJan = Int(vtRaisGlo(1, 16)) + 1
                        Else
16350:                      .HorasTrabJan = Int(vtRaisGlo(1, 16))
                        End If
                    Else
16365:                  .HorasTrabJan = 0
                    End If

                    'Quantidade de horas trabalhadas fevereiro
16375:              If vtVinc(2) = vtVincDifCod(iVincTemp) Then
16380:                  If Format6(vtRaisGlo(2, 16) - Int(vtRaisGlo(2, 16)), "#,##0.00") > 0.5 Then
16385:                      .HorasTrabFev = Int(vtRaisGlo(2, 16)) + 1
                        Else
16395:                      .HorasTrabFev = Int(vtRaisGlo(2, 16))
                        End If
                    Else
16410:                  .HorasTrabFev = 0
                    End If
                    'Quantidade de horas trabalhadas março
16420:              If vtVinc(3) = vtVincDifCod(iVincTemp) Then
16425:                  If Format6(vtRaisGlo(3, 16) - Int(vtRaisGlo(3, 16)), "#,##0.00") > 0.5 Then
16430:                      .HorasTrabMar = Int(vtRaisGlo(3, 16)) + 1
                        Else
16440:                      .HorasTrabMar = Int(vtRaisGlo(3, 16))
                        End If
                    Else
16455:                  .HorasTrabMar = 0
                    End If
                    'Quantidade de horas trabalhadas abril
16465:              If vtVinc(4) = vtVincDifCod(iVincTemp) Then
16470:                  If Format6(vtRaisGlo(4, 16) - Int(vtRaisGlo(4, 16)), "#,##0.00") > 0.5 Then
16475:                      .HorasTrabAbr = Int(vtRaisGlo(4, 16)) + 1
                        Else
16485:                      .HorasTrabAbr = Int(vtRaisGlo(4, 16))
                        End If
                    Else
16500:                  .HorasTrabAbr = 0
                    End If
                    'Quantidade de horas trabalhadas Maio
16510:              If vtVinc(5) = vtVincDifCod(iVincTemp) Then
16515:                  If Format6(vtRaisGlo(5, 16) - Int(vtRaisGlo(5, 16)), "#,##0.00") > 0.5 Then
16520:                      .HorasTrabMai = Int(vtRaisGlo(5, 16)) + 1
                        Else
16530:                      .HorasTrabMai = Int(vtRaisGlo(5, 16))
                        End If
                    Else
16545:                  .HorasTrabMai = 0
                    End If
                    'Quantidade de horas trabalhadas junho
16555:              If vtVinc(6) = vtVincDifCod(iVincTemp) Then
16560:                  If Format6(vtRaisGlo(6, 16) - Int(vtRaisGlo(6, 16)), "#,##0.00") > 0.5 Then
16565:                      .HorasTrabJun = Int(vtRaisGlo(6, 16)) + 1
                        Else
16575:                      .HorasTrabJun = Int(vtRaisGlo(6, 16))
                        End If
                    Else
16590:                  .HorasTrabJun = 0
                    End If
                    'Quantidade de horas trabalhadas julho
16600:              If vtVinc(7) = vtVincDifCod(iVincTemp) Then
16605:                  If Format6(vtRaisGlo(7, 16) - Int(vtRaisGlo(7, 16)), "#,##0.00") > 0.5 Then
16610:                      .HorasTrabJul = Int(vtRaisGlo(7, 16)) + 1
                        Else
16620:                      .HorasTrabJul = Int(vtRaisGlo(7, 16))
                        End If
                    Else
16635:                  .HorasTrabJul = 0
                    End If
                    'Quantidade de horas trabalhadas agosto
16645:              If vtVinc(8) = vtVincDifCod(iVincTemp) Then
16650:                  If Format6(vtRaisGlo(8, 16) - Int(vtRaisGlo(8, 16)), "#,##0.00") > 0.5 Then
16655:                      .HorasTrabAgo = Int(vtRaisGlo(8, 16)) + 1
                        Else
16665:                      .HorasTrabAgo = Int(vtRaisGlo(8, 16))
                        End If
                    Else
16680:                  .HorasTrabAgo = 0
                    End If
                    'Quantidade de horas trabalhadas setembro
16690:              If vtVinc(9) = vtVincDifCod(iVincTemp) Then
16695:                  If Format6(vtRaisGlo(9, 16) - Int(vtRaisGlo(9, 16)), "#,##0.00") > 0.5 Then
16700:                      .HorasTrabSet = Int(vtRaisGlo(9, 16)) + 1
                        Else
16710:                      .HorasTrabSet = Int(vtRaisGlo(9, 16))
                        End If
                    Else
16725:                  .HorasTrabSet = 0
                    End If
                    'Quantidade de horas trabalhadas Outubro
16735:              If vtVinc(10) = vtVincDifCod(iVincTemp) Then
16740:                  If Format6(vtRaisGlo(10, 16) - Int(vtRaisGlo(10, 16)), "#,##0.00") > 0.5 Then
16745:                      .HorasTrabOut = Int(vtRaisGlo(10, 16)) + 1
                        Else
16755:                      .HorasTrabOut = Int(vtRaisGlo(10, 16))
                        End If
                    Else
16770:                  .HorasTrabOut = 0
                    End If
                    'Quantidade de horas trabalhadas Novembro
16780:              If vtVinc(11) = vtVincDifCod(iVincTemp) Then
16785:                  If Format6(vtRaisGlo(11, 16) - Int(vtRaisGlo(11, 16)), "#,##0.00") > 0.5 Then
16790:                      .HorasTrabNov = Int(vtRaisGlo(11, 16)) + 1
                        Else
16800:                      .HorasTrabNov = Int(vtRaisGlo(11, 16))
                        End If
                    Else
16815:                  .HorasTrabNov = 0
                    End If
                    'Quantidade de horas trabalhadas Dezembro
16825:              If vtVinc(12) = vtVincDifCod(iVincTemp) Then
16830:                  If Format6(vtRaisGlo(12, 16) - Int(vtRaisGlo(12, 16)), "#,##0.00") > 0.5 Then
16835:                      .HorasTrabDez = Int(vtRaisGlo(12, 16)) + 1
                        Else
16845:                      .HorasTrabDez = Int(vtRaisGlo(12, 16))
                        End If
                    Else
16860:                  .HorasTrabDez = 0
                    End If

                    '* Indicador de sindicalizado
16870:              If opSindical(0).Value Then
16875:                  .IndSindicalizado = "1"
                    Else
16885:                  .IndSindicalizado = "2"
                    End If

16895:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(47)
16900:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
16905:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
16910:                      If UCase(oEstCUs.VcuString) = "S" Then
16915:                          .IndSindicalizado = "1"
                            Else
16925:                          .IndSindicalizado = "2"
                            End If
                        End If
                    End If

16945:              .VincAprGrav = "2"
16950:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(80)
16955:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
16960:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
16965:                      If UCase(oEstCUs.VcuString) = "S" Then
16970:                          .VincAprGrav = "1"
                            Else
16980:                          .VincAprGrav = "2"
                            End If
                        End If
                    End If

17000:              .IdTrabParcial = "2"
17005:              If opIndTrabParcial(0).Value Then
17010:                  sCodHorario = CR77Lib.oModObj.CR_f76GetCodHorario(dsetrat.Fields("ratCodPessoa").Value)
17015:                  iRetCR = CR77Lib.oModObj.CR_f77GetTipoJornada(CR77Lib.P_EmpHorar, sCodHorario)
17020:                  If iRetCR <> 0 Then
17025:                      .IdTrabParcial = "1"
                        End If
                    Else
17040:                  sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(81)
17045:                  If IsNumeric6(Trim(sVlrParamGlobal)) Then
17050:                      If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
17055:                          If UCase(oEstCUs.VcuString) = "S" Then
17060:                              .IdTrabParcial = "1"
                                Else
17070:                              .IdTrabParcial = "2"
                                End If
                            End If
                        End If

                    End If

17095:              .IdTeletrabalho = "2"
17100:              If opIndTeletrabalho(0).Value Then
17105:                  iRetCR = CR77Lib.oModObj.CR_f77GetTpRegJor(dsetrat.Fields("ratCodPessoa").Value)
17110:                  If iRetCR = 4 Then
17115:                      .IdTeletrabalho = "1"
                        End If
                    Else
17130:                  sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(82)
17135:                  If IsNumeric6(Trim(sVlrParamGlobal)) Then
17140:                      If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
17145:                          If UCase(oEstCUs.VcuString) = "S" Then
17150:                              .IdTeletrabalho = "1"
                                Else
17160:                              .IdTeletrabalho = "2"
                                End If
                            End If
                        End If

                    End If

17185:              .IdTrabInterm = "2"
17190:              sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(83)
17195:              If IsNumeric6(Trim(sVlrParamGlobal)) Then
17200:                  If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
17205:                      If UCase(oEstCUs.VcuString) = "S" Then
17210:                          .IdTrabInterm = "1"
                            Else
17220:                          .IdTrabInterm = "2"
                            End If
                        End If
                    End If

                    '* Matric.
17240:              .MATRIC = dsetrat.Fields("pesMatrExterna").Value

                    '* Vinculo Registro
17245:              .CodVinc = vtVincDifCod(iVincTemp)

                    '* Inscrição Principal
17250:              If dsetrat.Fields("empTipoEmpresa").Value = "1" Then
17255:                  .InscrPrinc = Format6(dsetrat.Fields("filCGCCompleto").Value, "00000000000000")
                    Else
17265:                  .InscrPrinc = Format6(dsetrat.Fields("filCEINumero").Value, "00000000000000")
                    End If

                    '* Inscrição Vinculada
17275:              .InscrVinc = vtVincDifInscr(iVincTemp)

                    '* Codigo do Syndicato
17280:              .CodGRPS = vtVincCodGRPS(iVincTemp)

                    '* Participa do PAT
17285:              If opPartPAT(0).Value Then
17290:                  bRes = False
17295:                  For iRet = 0 To UBound6(vtVincRais)
17300:                      If vtVincRais(iRet).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And _
                                   vtVincRais(iRet).InscrVinc = vtVincDifInscr(iVincTemp) Then
17305:                          bRes = True
17310:                          Exit For
                            End If
                        Next
17325:                  If Not bRes Then
17330:                      ReDim Preserve vtVincRais(iRet)
17335:                      vtVincRais(iRet).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
17340:                      vtVincRais(iRet).InscrVinc = vtVincDifInscr(iVincTemp)
                        End If

17350:                  If dSalContr > Lim5SM Then
17355:                      vtVincRais(iRet).VincAc5SM = vtVincRais(iRet).VincAc5SM + 1
17360:                      .IdVincAc5SM = 1
17365:                      .IdVinc5SM = 0
                        Else
17375:                      vtVincRais(iRet).Vinc5SM = vtVincRais(iRet).Vinc5SM + 1
17380:                      .IdVincAc5SM = 0
17385:                      .IdVinc5SM = 1
                        End If
                    Else
17400:                  sVlrParamGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(8)
17405:                  If IsNumeric6(Trim(sVlrParamGlobal)) Then
17410:                      If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sVlrParamGlobal))) Then
17415:                          If UCase(oEstCUs.VcuString) = "S" Then
17420:                              bRes = False
                                    'Achar vínculo
17425:                              For iRet = 0 To UBound6(vtVincRais)
17430:                                  If vtVincRais(iRet).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And _
                                               vtVincRais(iRet).InscrVinc = vtVincDifInscr(iVincTemp) Then
17435:                                      bRes = True
17440:                                      Exit For
                                        End If
                                    Next
17455:                              If Not bRes Then
17460:                                  ReDim Preserve vtVincRais(iRet)
17465:                                  vtVincRais(iRet).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
17470:                                  vtVincRais(iRet).InscrVinc = vtVincDifInscr(iVincTemp)
                                    End If

17480:                              If dSalContr > Lim5SM Then
17485:                                  vtVincRais(iRet).VincAc5SM = vtVincRais(iRet).VincAc5SM + 1
17490:                                  .IdVincAc5SM = 1
17495:                                  .IdVinc5SM = 0
                                    Else
17505:                                  vtVincRais(iRet).Vinc5SM = vtVincRais(iRet).Vinc5SM + 1
17510:                                  .IdVincAc5SM = 0
17515:                                  .IdVinc5SM = 1
                                    End If
                                End If
                            End If
                        End If
                    End If

17545:              iRetCR = .BuscaChave()
17550:              .Salva(1)
17555:              If .Retorno Then
17560:                  GoTo L72
                    End If
                End With
17575:          DoEvents6()
            End While
' Reached once per RAIS_TRAB row after all its vinculos are saved, so the progress bar advances
' per worker, not per vinculo.
L55:
17590:      lContReg = lContReg + 1
17595:      iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/4", lContReg * sngFator)
17600:      dsetrat.MoveNext()
        End While

        '* NEGATIVA DE MOVIMENTAÇÃO PARA FILIAIS SEM EVENTO
17610:  If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
17615:      For iRet = 1 To NroFil
17620:          If vtFilEx(vtFil(iRet)) = 0 Then
17625:              For iRet2 = 1 To NroFil
17630:                  If vtFil(iRet2) = iRet Then
17635:                      Exit For
                        End If
                    Next
17650:              If vtPrFil(iRet, 9) = "S" Then
17655:                  With oRais
17660:                      .CodEmpresa = sCodEmp
17665:                      .NroFilial = vtFil(iRet)
17670:                      .CodPessoa = 0
17675:                      .Negativa = 1
17680:                      .CodEmpresaAnt = sCodEmp
17685:                      .NroFilialAnt = vtFil(iRet)
17690:                      .CodVinc = 1
17695:                      .InscrPrinc = vtFil(iRet)
17700:                      .InscrVinc = String6(14, "0")
17705:                      .CodGRPS = 0
17710:                      .IdVinc5SM = 0
17715:                      .IdVincAc5SM = 0
17720:                      iRetCR = .BuscaChave()
17725:                      .Salva(1)
17730:                      If .Retorno Then
17735:                          GoTo L72
                            End If
                        End With
                    End If
                End If
17760:          DoEvents6()
            Next
        Else
17775:      For iRet = 1 To UBound6(tbEmp)
17780:          If vtFilEx(tbFilUni(iRet)) = 0 Then
17785:              For iRet2 = 1 To UBound6(tbEmp)
17790:                  If vtFil(iRet2) = iRet Then
17795:                      Exit For
                        End If
                    Next
17810:              If vtPrFil(iRet, 9) = "S" Then
17815:                  With oRais
17820:                      .CodEmpresa = sCodEmp
17825:                      .NroFilial = tbFilUni(iRet)
17830:                      .CodPessoa = 0
17835:                      .Negativa = 1
17840:                      .CodEmpresaAnt = sCodEmp
17845:                      .NroFilialAnt = tbFilUni(iRet)
17850:                      .CodVinc = 1
17855:                      .InscrPrinc = vtFil(iRet)
17860:                      .InscrVinc = String6(14, "0")
17865:                      .CodGRPS = 0
17870:                      .IdVinc5SM = 0
17875:                      .IdVincAc5SM = 0
17880:                      iRetCR = .BuscaChave()
17885:                      .Salva(1)
17890:                      If .Retorno Then
17895:                          GoTo L72
                            End If
                        End With
17910:                  vtFilEx(tbFilUni(iRet)) = 1
                    End If
                End If
17925:          DoEvents6()
            Next
        End If
17940:  If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
17945:      vr_Tp1_Tot = 0
17950:      vr_Tp2_Tot = 0
17955:      vrNrSeq = 0
17960:      vrRegDisq = 0
17965:      iContDisc = 0
        End If

17975:  sInstrucaoSQL = " FROM EMPRESA, FILIAL, RAIS"
17980:  sInstrucaoSQL = sInstrucaoSQL & " WHERE empCodEmpresa = '" & sCodEmp & "' AND"
17985:  sInstrucaoSQL = sInstrucaoSQL & " empCodEmpresa = filCodEmpresa"
17990:  sInstrucaoSQL = sInstrucaoSQL & " AND filCodEmpresa = raiCodEmpresa"
17995:  sInstrucaoSQL = sInstrucaoSQL & " AND filNroFilial = raiNroFilial"

18000:  iQtdTrab = 0
18005:  sQuery = "SELECT Count(raiCodPessoa) AS C" & sInstrucaoSQL
18010:  dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sQuery)
18015:  iQtdTrab = dsetrai.Fields("c").Value
18020:  If iQtdTrab = 0 Then
18025:      iResp = CR77Lib.oErr.CR_Msg(289, 64, "Crítica")
18030:      GoTo L68
        End If

18040:  If iQtdTrab > 0 Then
18045:      sngFator = (100 / iQtdTrab)
18050:      lContReg = 0
        End If

18060:  sQuery = "SELECT * " & sInstrucaoSQL
18065:  sQuery = sQuery & " ORDER BY raiCodEmpresa, raiNroFilial, "
18070:  sQuery = sQuery & " raiInscrVinc, raiPisPasep ASC"
18075:  dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sQuery)
18080:  iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "", 0)

18085:  iUltTipo = 0
18090:  iNroPrefixo = -1
18095:  sVincAnt = ""
18100:  filial_ant = 0
18115:  While Not dsetrai.EOF
18120:      If iUltTipo = 0 Then
18125:          iUltTipo = 1
18130:          If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
18135:              If IdReg0 = 0 Then
18140:                  iRetPsq = fGeraReg0()
18145:                  If iRetPsq = -1 Then GoTo L72
18150:                  IdReg0 = 1
                    End If
                Else
18165:              iRetPsq = fGeraReg0()
18170:              If iRetPsq = -1 Then GoTo L72
                End If

18180:          iRetPsq = fGeraReg1()
18185:          If iRetPsq = -1 Then GoTo L72

18190:          filial_ant = dsetrai.Fields("raiNroFilial").Value
18195:          sRASCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
18200:          sRASNroFilialAnt = dsetrai.Fields("raiNroFilialAnt").Value
18205:          sVincAnt = dsetrai.Fields("raiInscrVinc").Value

            Else
18215:          If dsetrai.Fields("raiNroFilial").Value <> filial_ant Then

18220:              iNroPrefixo = -1

18225:              iRetPsq = fGeraReg1()
18230:              If iRetPsq = -1 Then GoTo L72
18235:              filial_ant = dsetrai.Fields("raiNroFilial").Value
18240:              sRASCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
18245:              sRASNroFilialAnt = dsetrai.Fields("raiNroFilialAnt").Value
18250:              sVincAnt = dsetrai.Fields("raiInscrVinc").Value
                Else
18260:              If dsetrai.Fields("raiInscrVinc").Value <> sVincAnt Then
18265:                  iRetPsq = fGeraReg1()
18270:                  If iRetPsq = -1 Then GoTo L72
18275:                  sRASCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
18280:                  sRASNroFilialAnt = dsetrai.Fields("raiNroFilialAnt").Value
18285:                  sVincAnt = dsetrai.Fields("raiInscrVinc").Value
                    End If
                End If
            End If

18305:      If UltTipo = 2 Then
                '* só gera quando foi processado as três mídias ao mesmo tempo
18310:          If Not opMgDest(0).Value Then
18315:              If vrRegDisq > 4500 Then
18320:                  iRetPsq = fGeraReg9()
18325:                  If iRetPsq = -1 Then GoTo L72

18330:                  stkRetorno.Push(1)
                        ' The pushed 1 brings control back to L62 once L85 has opened the next
                        ' volume.
                        GoTo L85
' Return point after a volume change. iContDisc is -1 only when the disk change was cancelled; no
' file is open then, and L72 ends the run. Otherwise the new volume gets its own record 0 and
' record 1 before the current worker's record 2 is written, so every volume starts with the same
' header records as the first.
L62:
18335:                  If iContDisc = -1 Then
18340:                      GoTo L72
                        End If
18350:                  iRetPsq = fGeraReg0()
18355:                  If iRetPsq = -1 Then GoTo L72

18360:                  iRetPsq = fGeraReg1()
18365:                  If iRetPsq = -1 Then GoTo L72
                    End If
                End If

            End If
18385:      If dsetrai.Fields("raiNegativa").Value = 0 Then
18390:          iRetPsq = fGeraReg2()
18395:          If iRetPsq = -1 Then GoTo L72
            End If
18405:      lContReg = lContReg + 1
18410:      iRetCR = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "Fase 4/4", lContReg * sngFator)

18415:      dsetrai.MoveNext()
18420:      DoEvents6()
        End While

' End of one company. In global mode control returns to L29 for the next code, while record 0 and
' the counters stay shared, so all companies go into one file. A company with no RAIS rows also
' arrives here after message 289.
L68:
18435:  If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
18440:      GoTo L29
        End If

' Reached when the company list is used up, or after the single company. The record 9 written here
' closes the last volume.
L70:
18455:  iRetPsq = fGeraReg9()
18460:  If iRetPsq = -1 Then
            ' Failure and success both end at L72. Whatever was written before the failing record
            ' 9 stays in the file, which is closed there either way.
            GoTo L72
        End If
' Single exit for success, abort and a cancelled disk change. The file is closed only while
' iRegDest is -1, so paths that arrive after L85 closed it, or before it was opened, do not close
' it again.
L72:
18470:  CR77Lib.CR_sResetProgresso()
18475:  Me.Refresh()
18480:  If iRegDest = -1 Then FileClose6(ArqMagto)
18485:  MousePointer = VBRUN.MousePointerConstants.vbDefault
18490:  Exit Sub
' Error handler for the whole method. Erl returns the numeric label of the failing statement,
' which is shown in the message title.
L75:

18500:  If Err.Number = 32755 Then
            ' Cancel in the save dialog: no output file has been opened yet, so only the cursor is
            ' restored.
            MousePointer = VBRUN.MousePointerConstants.vbDefault
            ' Exit Sub inside the handler ends the method and clears the error. The dialog at L25
            ' is the one place in this method that sets CancelError, and the progress display is
            ' first set only after the file is open, so there is nothing else to reset.
            Exit Sub
        End If

18505:  If iNumLote > 1 Then
18510:      Select Case Err.Number
                ' After the first volume, errors 71 and 76 end the run through L72 instead of
                ' reprompting, because L25 would restart the volume number, the counters and the
                ' company loop.
                Case 71 'unidade não preparada
18515:              Call MsgBox6("Unidade não preparada!", vbCritical + vbOKOnly, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl))
18520:              GoTo L72
                ' When FileOpen6 inside L85 raises this error, the previous volume is already
                ' closed and iRegDest is 0, so L72 has no file to close. Erl in the title reports
                ' the last numbered statement executed before the error.
                Case 76 'caminho inexistente
18535:              Call MsgBox6("Caminho inexistente!", vbCritical + vbOKOnly, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl))
18540:              GoTo L72
            End Select
        Else
18555:      Select Case Err.Number
                ' On the first volume the user is sent back to the save dialog at L25; Resume also
                ' clears the error.
                Case 71 'unidade não preparada
18560:              Call MsgBox6("Unidade não preparada!", vbCritical + vbOKOnly, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl))
18565:              Resume L25
                ' On the first volume this error can come from FileOpen6 right after the dialog,
                ' while iRegDest is still 0. In that case Resume L25 runs the dialog again and
                ' repeats the volume number, the file open and the counter setup, so the new
                ' attempt starts from the same state as the first.
                Case 76 'caminho inexistente
18580:              Call MsgBox6("Caminho inexistente!", vbCritical + vbOKOnly, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl))
18585:              Resume L25
            End Select
        End If
18600:  iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl))
18605:  Select Case iResp
            ' CR_TrataErros decides what happens: 4 retries the failing statement, and 5 continues
            ' after it. Any other result resets the progress bar and leaves through L72.
            Case vbRetry ' Fica no mesmo erro
                ' Runs the failing statement again with every variable as it was. If the cause
                ' persists, the same error comes back here and CR_TrataErros is asked again.
                Resume
            ' Skipping a statement leaves its target unchanged. oRais and oRaisTrab are reused for
            ' every row, so a skipped property assignment in Phase 3 keeps the value from the
            ' previous worker or vinculo, and that value goes into Salva.
            Case vbIgnore 'Desvia para próximo comando
                ' Continues with the statement after the one that failed, inside the same loop or
                ' With block, with the error cleared.
                Resume Next
        End Select
18615:  CR77Lib.CR_sResetProgresso()
18620:  Resume L72
18625:  Resume Next

' Starts the next volume of a split file. The current file is closed first and iRegDest set to 0,
' so a cancel here leaves L72 nothing to close. In disk mode the user is asked for another disk;
' answering 2 (Cancel) sets iContDisc to -1 and skips to L87, which returns to L62 where -1 ends
' the run. In file mode the last three characters of the name are replaced by the new volume
' number, for example "RAIS2017.txt.001" becomes "RAIS2017.txt.002". This relies on the ".001"
' suffix added in the same mode when the first file was chosen. In disk mode the same name is
' reused on the new disk. The record count that Phase 4 compares with 4500 restarts at 0 for the
' new volume.
L85:
18635:  If iRegDest = -1 Then FileClose6(ArqMagto)
18640:  iRegDest = 0

18645:  If opMgDest(2).Value Then
18650:      iRet = MsgBox6("Coloque outro disquete na unidade!", vbOKCancel, "Troca de Disquete")
18655:      If iRet = 2 Then
18660:          iContDisc = -1
18665:          GoTo L87
            Else
18675:          iContDisc = 0
            End If
        Else
18690:      iContDisc = 0
        End If
18700:  iNumLote = iNumLote + 1
18705:  If opMgDest(1).Value Then
18710:      sArquivo = Mid(sArquivo, 1, Len6(sArquivo) - 3)
18715:      sArquivo = sArquivo & Format6(iNumLote, "000")
        End If
18725:  ArqMagto = FreeFile6()
18730:  Call FileOpen6(ArqMagto, sArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
18735:  iRegDest = -1
18740:  vrRegDisq = 0
' Return dispatcher for the jump into L85. Both the normal path and a cancelled disk change arrive
' here.
L87:
        ' An empty stack means L85 was entered without a pushed return code. Error 3 is raised and
        ' handled at L75 like any other error.
        If stkRetorno.Count = 0 Then
            ' 3 is the Visual Basic error number for Return without GoSub, which matches the GoSub
            ' emulation. The statements of L87 carry no numeric label, so Erl in the message at
            ' L75 reports the last numbered statement that ran before them.
            Err.Raise(3)
        End If
        ' Pop removes the code, so each push is matched by exactly one return.
        Select Case stkRetorno.Pop()
            ' The only GoTo L85 in this method comes right after Push(1), so 1 is the only code
            ' that reaches this Select. After Pop the stack is empty again, ready for the next
            ' volume change.
            Case 1
                ' Back into the Phase 4 loop, right after the volume change.
                GoTo L62
        End Select
    End Sub

End Class
