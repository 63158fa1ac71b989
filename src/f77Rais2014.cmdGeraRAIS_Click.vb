Option Strict Off
Option Explicit On

Imports ADODB
Imports CRErro80
Imports CREmpMgr80
Imports CRLib80
Imports VBLibrary
Imports VBLibrary.VBRUN
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6VariantMethods

Partial Friend Class f77Rais2014
	Inherits VB6Form

    ''' <summary>
    ''' Builds the whole RAIS file in one run: it checks the form, asks for the output path, fills
    ''' the work tables RAIS_TRAB and RAIS for each company, then writes records of types 0, 1, 2
    ''' and 9. Once the output file is open, every stop must go through L65 rather than Exit Sub.
    ''' L65 is the only place that resets progress, closes the open file and restores the cursor.
    ''' </summary>
    Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click
        ' Progress step per row, in percent: 100 divided by the row count of the current phase, so
        ' 400 rows give 0.25 per row. It is recomputed only when the count is above zero.
        ' Otherwise it keeps the previous value, and the loop it feeds has no rows to process.
        Dim vl_Meses As Single
        ' Rows handled in the current phase. Multiplied by vl_Meses, it gives the percentage sent
        ' to CR_fSetProgresso. It is reset together with vl_Meses at the start of each phase.
        Dim vl_Cont As Integer
        ' Return stack for the GoSub-style jump to L83_2012. The caller pushes the number of its
        ' return point, and L85_2012 pops it to jump back. Only value 1 (back to L150_2012)
        ' exists; a new caller needs its own value and a matching Case.
        Dim vl_Stck As New Stack(Of Integer)
        ' Previous company and branch (raiCodEmpresaAnt, raiNroFilialAnt) of the row that opened
        ' the current type 1 record. They are refreshed every time a new type 1 record is started
        ' in phase 4.
        Dim empresa_ant As String
        ' Unlike the form-level filial_ant, which holds raiNroFilial and decides when a branch
        ' change starts a new type 1 record, filial_ant2 holds raiNroFilialAnt. It is refreshed at
        ' the same points as empresa_ant. As a Short, it only takes values from -32768 to 32767. A
        ' raiNroFilialAnt outside that range raises an overflow error on assignment, and that
        ' error goes to the L73 handler.
        Dim filial_ant2 As Short
10000:  Dim vl_Ret, vl_Func, vl_Indice, vl_IndiceAux1, vl_IndFil As Short, vl_Letra As String = ""
10005:  Dim vl_PathArquivo As String = "", vl_Shell As Short, vl_Rem As Double, vl_CTPS As String = "", vl_Empresa As String = ""
10040:  Dim vl_Indice2, vl_NroFilEx, vl_Indice4 As Short, vl_Total As Integer, vl_sql As String = ""
10055:  Dim vl_Flag As Boolean, vl_COD As String = ""
10060:  Dim vl_Propaganda As String = ""
10075:  Dim vl_IndVinc, vl_MesVinc As Short, vl_Data1 As Object = Nothing
10085:  Dim vl_Ok As Boolean, vl_Vinc As String = ""
10090:  Dim vl_InscrVinc As String = ""
10095:  Dim vl_Data As Object = Nothing
10100:  Dim vl_TempAdm As String = ""
10115:  Dim vl_Indice8, vl_Indice7 As Short, vl_D1 As Object = Nothing
10140:  Dim vl_Afast As Boolean, vl_QtdDias, vl_IndAfast As Short, vl_Classificacao As Double, vl_Str As String = ""
10150:  Dim vl_Classificacao2 As Double, vl_Str2 As String = ""
10155:  Dim vl_Nome As New VB6FixedString(52)
10160:  Dim vl_NomeExt As String = ""
10165:  On Error GoTo L73

        'Validacao do Ano de Referencia
10170:  If HSIS.CustomID = "CST0090" Then
10175:      If Val(txeAnoRef.Text) < 2011 Or Val(txeAnoRef.Text) > 9999 Then
10180:          vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10185:          SSTab1.Tab = 0
10190:          txeAnoRef.SetFocus()
10195:          Exit Sub
10200:      End If
10205:  Else
10210:      If Val(txeAnoRef.Text) < 2012 Or Val(txeAnoRef.Text) > 9999 Then
10215:          vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10220:          SSTab1.Tab = 0
10225:          txeAnoRef.SetFocus()
10230:          Exit Sub
10235:      End If
10240:  End If

        'Validacao da Data de Retificacao
10245:  If opRaisRetif(1).Value = True Then
10250:      If IsDate6(txeDtRetif.Text) = False Then
10255:          vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10260:          SSTab1.Tab = 0
10265:          txeDtRetif.SetFocus()
10270:          Exit Sub
10275:      End If
10280:  End If

        'Validacao da forma de participacao PAT
10285:  If opPartPAT(0).Value = False And opPartPAT(1).Value = False Then
10290:      MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", MsgBoxStyle.Information, "Crítica")
10295:      SSTab1.Tab = 0
10300:      Exit Sub
10305:  End If

        'Verifica valor do salario minimo
10310:  If IsNumeric6(txVal.Text) = False Or Val(txVal.Text) = 0 Then
10315:      vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10320:      SSTab1.Tab = 0
10325:      txVal.SetFocus()
10330:      Exit Sub
10335:  End If

10340:  Lim5SM = CType(txVal.Text, Double) * 5
        'Verifica se foi informada a Denominacao do Grupo de Empresas
10345:  If opGrupo(1).Value = True Then
10350:      If Trim(txDenomGrupo.Text) = "" Then
10355:          vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10360:          SSTab1.Tab = 0
10365:          cmdPLst(4).SetFocus()
10370:          Exit Sub
10375:      End If
10380:  End If

10385:  If opGrupo(0).Value = True Then
10390:      vrCodGrupo = 8
10395:  End If

10400:  vl_IndFil = 0
10405:  For vl_Indice = 0 To lstTpPes.ListCount - 1
10410:      If lstTpPes.Selected(vl_Indice) Then
10415:          vl_Letra = lstTpPes.List(vl_Indice)
10420:          vl_IndiceAux1 = InStr(vl_Letra, "-")
10425:          vl_Letra = Strings.Left(vl_Letra, vl_IndiceAux1 - 1)
10430:          vl_IndFil = vl_IndFil + 1
10435:          vtTpPess(vl_IndFil) = vl_Letra
10440:      End If
10445:  Next

10450:  If vl_IndFil = 0 Then
10455:      vl_Ret = oErr.CR_Msg(264, 64, "Crítica")
10460:      SSTab1.Tab = 1
10465:      Exit Sub
10470:  End If

        'Validacao da Data de Geracao
10475:  If IsDate6(Trim(txeDtGeracao.Text)) = False Then
10480:      vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10485:      SSTab1.Tab = 1
10490:      txeDtGeracao.SetFocus()
10495:      Exit Sub
10500:  End If

        'Validacao do tipo de inscricao do responsavel
10505:  If opTpPess(0).Value = False And opTpPess(1).Value = False And opTpPess(2).Value = False Then
10510:      MsgBox6("Selecione o tipo de inscrição do responsável!", MsgBoxStyle.Information, "Crítica")
10515:      SSTab1.Tab = 2
10520:      Exit Sub
10525:  End If
10530:  If opTpPess(0).Value Then
10535:      If CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
10540:          vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10545:          SSTab1.Tab = 2
10550:          txeCGC.SetFocus()
10555:          Exit Sub
10560:      End If
10565:  ElseIf opTpPess(1).Value Then
10570:      If CRBiblioteca.GetTextBoxValue(txeCEI) = "" Then
10575:          vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10580:          SSTab1.Tab = 2
10585:          txeCEI.SetFocus()
10590:          Exit Sub
10595:      End If
10600:  Else
10605:      If CRBiblioteca.GetTextBoxValue(txeCPF) = "" Then
10610:          vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10615:          SSTab1.Tab = 2
10620:          txeCPF.SetFocus()
10625:          Exit Sub
10630:      End If
            '*-Validacao do digito do CPF
10635:      vl_COD = CType(CRBiblioteca.GetTextBoxValue(txeCPF), String)
10640:      If Len6(vl_COD) = 11 Then
10645:          If oLib.CR_fCalcDgCPF(vl_COD) = False Then
10650:              If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
10655:                  SSTab1.Tab = 2
10660:                  txeCPF.SetFocus()
10665:                  Exit Sub
10670:              End If
10675:          End If
10680:      Else
10685:          If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
10690:              SSTab1.Tab = 2
10695:              txeCPF.SetFocus()
10700:              Exit Sub
10705:          End If
10710:      End If
10715:  End If

        'Validacao da Denominacao do Responsavel da Empresa
10720:  If Trim(txNomeResp.Text) = "" Then
10725:      vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10730:      SSTab1.Tab = 2
10735:      txNomeResp.SetFocus()
10740:      Exit Sub
10745:  End If

        'Validacao do Endereco do Responsavel da Empresa
10750:  If Trim(txEndRua.Text) = "" Then
10755:      vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10760:      SSTab1.Tab = 2
10765:      txEndRua.SetFocus()
10770:      Exit Sub
10775:  End If

        'UF
10780:  If Trim(txEndEstado.Text) <> "" Then
10785:      txEndEstado.Text = UCase(txEndEstado.Text)
10790:      If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
10795:          vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10800:          SSTab1.Tab = 2
10805:          txEndEstado.SetFocus()
10810:          Exit Sub
10815:      End If
10820:  End If

        'Telefone / DDD
10825:  vl_Indice = InStr(txTelefone.Text, "-")
10830:  If vl_Indice = 0 Then
10835:      vl_Ret = oErr.CR_Msg(374, 64, "Crítica")
10840:      SSTab1.Tab = 2
10845:      txTelefone.SetFocus()
10850:      Exit Sub
10855:  End If
10860:  If IsNumeric6(Mid(txTelefone.Text, 1, vl_Indice - 1)) = False Then
10865:      vl_Ret = oErr.CR_Msg(374, 64, "Crítica")
10870:      SSTab1.Tab = 2
10875:      txTelefone.SetFocus()
10880:      Exit Sub
10885:  End If
10890:  If IsNumeric6(Mid(txTelefone.Text, vl_Indice + 1, Len6(txTelefone.Text))) = False Then
10895:      vl_Ret = oErr.CR_Msg(374, 64, "Crítica")
10900:      SSTab1.Tab = 2
10905:      txTelefone.SetFocus()
10910:      Exit Sub
10915:  End If
10920:  DDDTelefone = Mid(txTelefone.Text, 1, vl_Indice - 1)
10925:  NroTelefone = Mid(txTelefone.Text, vl_Indice + 1, Len6(txTelefone.Text))

        '*-Validacao do CPF do Responsavel
10930:  If CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega) = "" Then
10935:      vl_Ret = oErr.CR_Msg(24, 64, "Crítica")
10940:      SSTab1.Tab = 2
10945:      txeCpfRespEntrega.SetFocus()
10950:      Exit Sub
10955:  End If
        '*-Validacao do digito do CPF
10960:  vl_COD = CType(CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), String)
10965:  If Len6(vl_COD) = 11 Then
10970:      If oLib.CR_fCalcDgCPF(vl_COD) = False Then
10975:          If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
10980:              SSTab1.Tab = 2
10985:              txeCpfRespEntrega.SetFocus()
10990:              Exit Sub
10995:          End If
11000:      End If
11005:  Else
11010:      If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
11015:          SSTab1.Tab = 2
11020:          txeCpfRespEntrega.SetFocus()
11025:          Exit Sub
11030:      End If
11035:  End If

        'Validacao da Data de Nascimento do Responsavel
11040:  If IsDate6(txeDtNascResp.FormattedText) = False Then
11045:      vl_Ret = oErr.CR_Msg(22, 64, "Crítica")
11050:      SSTab1.Tab = 2
11055:      txeDtNascResp.SetFocus()
11060:      Exit Sub
11065:  End If

11070:  If chkGlobal.Value = CheckBoxConstants.vbChecked Then
11075:      sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.ESPECIFICOS)
11080:      sListaEmp = sListaEmp & ","
11085:  End If

' Restart point when error 71 or 76 occurs while the first output file is in use (vl_Indice4 = 1);
' the user picks the path again. The dialog has CancelError set, so cancelling it raises an error
' that is handled at L73.
L25_2012:
11095:  vl_Indice2 = 0
11100:  oCmDialog.DialogTitle = "Salva arquivo RAIS como"
11105:  oCmDialog.Filter = "RAIS" & CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
11110:  oCmDialog.FileName = "RAIS" & CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
11115:  oCmDialog.InitDir = ""
11120:  oCmDialog.CancelError = True
11125:  oCmDialog.Action = 2
11130:  DoEvents6()
11135:  Me.Refresh()

11140:  vl_PathArquivo = oCmDialog.FileName
11145:  vl_Letra = Strings.Left(vl_PathArquivo, 1)

11150:  If opMgDest(0).Value Or opMgDest(1).Value Then
11155:      If vl_Letra = "A" Or vl_Letra = "B" Then
11160:          vl_Ret = oErr.CR_Msg(279, 64, "Crítica")
11165:          Exit Sub
11170:      End If
11175:  End If
11180:  If opMgDest(2).Value Then
11185:      If vl_Letra <> "A" And vl_Letra <> "B" Then
11190:          vl_Ret = oErr.CR_Msg(279, 64, "Crítica")
11195:          Exit Sub
11200:      End If
11205:  End If

11210:  If vl_PathArquivo = "" Then
11215:      Exit Sub
11220:  End If

11225:  If opMgDest(1).Value Then
11230:      vl_PathArquivo = vl_PathArquivo & ".001"
11235:  End If

11240:  vl_Indice4 = 1
11245:  ArqMagto = FreeFile6(0)
11250:  FileOpen6(ArqMagto, vl_PathArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
11255:  vl_Indice2 = -1
11260:  Me.MousePointer = MousePointerConstants.vbHourglass

        'PREPARA ARQ. TEMP PARA CADASTRO DE FILIAIS DA PROCUR.CENTRAL
11265:  ReDim vtVincRais(0)
11270:  If chkProcUnif.Value = CheckBoxConstants.vbChecked Then
11275:      vl_Func = fMontaProcUnif()
11280:      If vl_Func = -1 Then GoTo L65
11285:  End If

        'Apaga tabela de trabalho
11290:  If chkGlobal.Value = CheckBoxConstants.vbChecked Then
11295:      oRaisTrab.Exclui(1)
11300:      oRais.Exclui(1)
11305:  End If

11310:  iIndEmp = 0
11315:  iNrEmpProc = 0
11320:  vr_Tp1_Tot = 0
11325:  vr_Tp2_Tot = 0
11330:  vrNrSeq = 0
11335:  vrRegDisq = 0
11340:  vl_NroFilEx = 0
11345:  IdReg0 = 0
11350:  IdReg9 = 0
' Start of the per-company loop. In global mode, iIndEmp walks through sListaEmp. For "001,002,",
' the first pass reads from position 1 up to the comma at 4 ("001"), and the second from 5 up to
' the comma at 8 ("002"). The third pass finds no comma from 9 on and goes to L180_2012 to write
' the closing type 9 record. In single mode the loop runs once for HSIS.CodEmpresa, because
' L170_2012 returns here only in global mode.
L30_2012:
11360:  If chkGlobal.Value = CheckBoxConstants.vbChecked Then
11365:      iIndEmp = iIndEmp + 1
11370:      vl_Indice = InStr(iIndEmp, sListaEmp, ",")
11375:      If vl_Indice = 0 Then
11380:          GoTo L180_2012
11385:      End If
11390:      sCodEmp = Mid(sListaEmp, iIndEmp, vl_Indice - iIndEmp)
11395:      iNrEmpProc = iNrEmpProc + 1
11400:      iIndEmp = vl_Indice
11405:  Else
11410:      iNrEmpProc = iNrEmpProc + 1
11415:      sCodEmp = HSIS.CodEmpresa
11420:  End If

11425:  vl_Ret = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        'Apaga tabela de trabalho
11430:  If chkGlobal.Value = CheckBoxConstants.vbUnchecked Then
11435:      With oRaisTrab
11440:          .CodEmpresa = sCodEmp
11445:          .Exclui(0)
11450:      End With
11455:  End If

11460:  If chkGlobal.Value = CheckBoxConstants.vbUnchecked Then
11465:      With oRais
11470:          .CodEmpresa = sCodEmp
11475:          .Exclui(0)
11480:      End With
11485:  End If

        '*-Prepara Tabela de Parametros Filial
11490:  vl_Func = fPesqPrRaisFil()
11495:  If vl_Func = -1 Then GoTo L65

        '*-Analisa Historico de Colaboradores Rescindidos com Verbas Rescisorias e Multa FGTS
11500:  vl_sql = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC, PESSOA_PESS"
11505:  If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
11510:      vl_sql = vl_sql & " WHERE mteCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
11515:  Else
11520:      For vl_Indice = 1 To UBound6(tbEmpUnif, 1)
11525:          If vl_Indice = 1 Then
11530:              vl_sql = vl_sql & " WHERE (mteCodEmpresa = '" & Replace(tbEmpUnif(vl_Indice), "'", "''") & "'"
11535:          Else
11540:              vl_sql = vl_sql & " OR mteCodEmpresa = '" & Replace(tbEmpUnif(vl_Indice), "'", "''") & "'"
11545:          End If
11550:      Next
11555:      vl_sql = vl_sql & ")"
11560:  End If
11565:  vl_sql = vl_sql & " AND mteCodPessoa = pesCodPessoa"
11570:  vl_sql = vl_sql & " AND pesCodPessoa = pfuCodPessoa"
11575:  vl_sql = vl_sql & " AND pfuCodPessoa = pffCodPessoa"
11580:  vl_sql = vl_sql & " AND pffRAISPartcipa = 1"
11585:  vl_sql = vl_sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
11590:  vl_sql = vl_sql & " AND (pffDtRescisao >= " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
11595:  vl_sql = vl_sql & " OR  pffDtRescisao is Null)"
11600:  For vl_Indice = 1 To vl_IndFil
11605:      If vl_Indice = 1 Then
11610:          vl_sql = vl_sql & " AND (pesTipoPessoa = '" & Replace(vtTpPess(vl_Indice), "'", "''") & "'"
11615:      Else
11620:          vl_sql = vl_sql & " OR pesTipoPessoa = '" & Replace(vtTpPess(vl_Indice), "'", "''") & "'"
11625:      End If
11630:  Next
11635:  vl_sql = vl_sql & ")"

11640:  vl_Total = 0
11645:  vl_Empresa = "SELECT Count(*) AS C" & vl_sql
11650:  dset = HSIS.BDConexao.Execute(vl_Empresa, , 0)
11655:  vl_Total = dset.Fields("c").Value
11660:  If vl_Total > 0 Then
11665:      vl_Meses = 100 / vl_Total
11670:      vl_Cont = 0
11675:  End If

11680:  vl_Empresa = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno" & vl_sql
11685:  vl_Empresa = vl_Empresa & " ORDER BY mteNroFilial, mteCodPessoa ASC"
11690:  dset = HSIS.BDConexao.Execute(vl_Empresa, , 0)
11695:  vl_Ret = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        '*-Analisa cada um dos Colaboradores para este Historico
11700:  Do While dset.EOF = False
            '*- Caso a Filial Nao exista no Cadastro de Visao de Empresas
11705:      If opSitEst(1).Value Then
11710:          If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
11715:              For vl_Indice = 1 To NroFil
11720:                  If vtFil(vl_Indice) = dset.Fields("mteNroFilial").Value Then
11725:                      Exit For
11730:                  End If
11735:              Next
11740:              If vl_Indice > NroFil Then
11745:                  MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
11750:                  GoTo L65
11755:              End If
11760:              If vtPrFil(vl_Indice, 9) = "N" Then
11765:                  GoTo L40
11770:              End If
11775:          Else
11780:              For vl_Indice = 1 To UBound6(tbEmp, 1)
11785:                  If dset.Fields("MteCodEmpresa").Value = tbEmp(vl_Indice) And dset.Fields("mteNroFilial").Value = tbFil(vl_Indice) Then
11790:                      Exit For
11795:                  End If
11800:              Next
11805:              If vl_Indice > UBound6(tbEmp, 1) Then
11810:                  MsgBox6("Filial Inexistente! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
11815:                  GoTo L65
11820:              End If
11825:              If vtPrFil(vl_Indice, 9) = "N" Then
11830:                  GoTo L40
11835:              End If
11840:          End If
11845:      End If
            '*- Verifica se o Colaborador teve Demissao
11850:      vl_sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value
11855:      If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
11860:          vl_sql = vl_sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
11865:      Else
11870:          vl_sql = vl_sql & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
11875:          vl_Flag = False
11880:          For vl_Indice = 1 To UBound6(tbEmp, 1)
11885:              If dset.Fields("MteCodEmpresa").Value = tbEmp(vl_Indice) And dset.Fields("mteNroFilial").Value = tbFil(vl_Indice) Then
11890:                  vl_sql = vl_sql & " AND hmvNroFilial = " & CStr(tbFilUni(vl_Indice))
11895:                  vl_Flag = True
11900:              End If
11905:          Next
11910:          If vl_Flag = False Then
11915:              MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
11920:              GoTo L65
11925:          End If
11930:      End If
11935:      vl_sql = vl_sql & " AND hmvDataMovimentacao > " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
11940:      vl_sql = vl_sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
11945:      vl_sql = vl_sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
11950:      vl_sql = vl_sql & " ORDER BY hmvDataMovimentacao DESC"
11955:      dsetvt = HSIS.BDConexao.Execute(vl_sql, , 0)
11960:      If dsetvt.EOF = False Then
11965:          GoTo L40
11970:      End If
            '*- Colaborador admitido antes da data limite da RAIS
11975:      With oRaisTrab
11980:          .CodEmpresa = sCodEmp
11985:          If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
11990:              .NroFilial = dset.Fields("mteNroFilial").Value
11995:          Else
12000:              vl_Flag = False
12005:              For vl_Indice = 1 To UBound6(tbEmp, 1)
12010:                  If dset.Fields("MteCodEmpresa").Value = tbEmp(vl_Indice) And dset.Fields("mteNroFilial").Value = tbFil(vl_Indice) Then
12015:                      .NroFilial = tbFilUni(vl_Indice)
12020:                      vl_Flag = True
12025:                  End If
12030:              Next
12035:              If vl_Flag = False Then
12040:                  MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
12045:                  GoTo L65
12050:              End If
12055:          End If
12060:          .CodPessoa = dset.Fields("mteCodPessoa").Value
12065:          .Origem = "C"
12070:          .Salva()
12075:          If .Retorno <> 0 Then
12080:              GoTo L65
12085:          End If
12090:      End With
' Shared continuation for both saved and skipped rows, so the phase 1 progress counts every row
' read.
L40:
12100:      vl_Cont = vl_Cont + 1
12105:      vl_Ret = CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/4", vl_Cont * vl_Meses)
12110:      dset.MoveNext()
12115:      DoEvents6()
12120:  Loop

        '*- Analisa Historico e Pessoa-Func-PessoaFis-PessoaPess sem distincao da dtInicioContrato
12125:  vl_sql = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
12130:  vl_sql = vl_sql & " PESSOA_PESS"
12135:  If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
12140:      vl_sql = vl_sql & " WHERE hmvCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
12145:  Else
12150:      vl_sql = vl_sql & " WHERE hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
12155:  End If
12160:  vl_sql = vl_sql & " AND hmvCodPessoa = pesCodPessoa"
12165:  vl_sql = vl_sql & " AND pesCodPessoa = pfuCodPessoa"
12170:  vl_sql = vl_sql & " AND pfuCodPessoa = pffCodPessoa"
12175:  vl_sql = vl_sql & " AND pffRAISPartcipa = 1"
12180:  vl_sql = vl_sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
12185:  vl_sql = vl_sql & " AND (pffDtRescisao >= " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
12190:  vl_sql = vl_sql & " OR  pffDtRescisao is Null)"
12195:  vl_sql = vl_sql & " AND ((hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
12200:  vl_sql = vl_sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12205:  vl_sql = vl_sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"
12210:  vl_sql = vl_sql & " OR (hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
12215:  vl_sql = vl_sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
12220:  vl_sql = vl_sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"
12225:  For vl_Indice = 1 To vl_IndFil
12230:      If vl_Indice = 1 Then
12235:          vl_sql = vl_sql & " AND (pesTipoPessoa = '" & Replace(vtTpPess(vl_Indice), "'", "''") & "'"
12240:      Else
12245:          vl_sql = vl_sql & " OR pesTipoPessoa = '" & Replace(vtTpPess(vl_Indice), "'", "''") & "'"
12250:      End If
12255:  Next
12260:  vl_sql = vl_sql & ")"

12265:  vl_Total = 0
12270:  vl_Empresa = "SELECT Count(*) AS C" & vl_sql
12275:  dset = HSIS.BDConexao.Execute(vl_Empresa, , 0)
12280:  vl_Total = dset.Fields("c").Value
12285:  If vl_Total > 0 Then
12290:      vl_Meses = 100 / vl_Total
12295:      vl_Cont = 0
12300:  End If

12305:  vl_Empresa = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna" & vl_sql
12310:  vl_Empresa = vl_Empresa & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"
12315:  dset = HSIS.BDConexao.Execute(vl_Empresa, , 0)
12320:  vl_Ret = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        '*-Analisa cada um dos Colaboradores com Historico
12325:  Do While dset.EOF = False
            '*- Caso a Filial Nao exista no Cadastro de Visao de Empresas
12330:      If opSitEst(1).Value Then
12335:          For vl_Indice = 1 To NroFil
12340:              If vtFil(vl_Indice) = dset.Fields("hmvNroFilial").Value Then
12345:                  Exit For
12350:              End If
12355:          Next
12360:          If vl_Indice > NroFil Then
12365:              MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields("hmvNroFilial").Value & " (Matr." & dset.Fields("pesMatrExterna").Value & ")", MsgBoxStyle.Critical, "RAIS")
12370:              GoTo L65
12375:          End If
12380:          If vtPrFil(vl_Indice, 9) = "N" Then
12385:              GoTo L46
12390:          End If
12395:      End If
12400:      If Format6(dset.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
12405:          vl_sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value
12410:          If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
12415:              vl_sql = vl_sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
12420:          Else
12425:              vl_sql = vl_sql & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
12430:          End If
12435:          vl_sql = vl_sql & " AND hmvDataMovimentacao > " & oLib.CR_FormatData(dset.Fields("hmvDataMovimentacao").Value, HSIS.BDClasse)
12440:          vl_sql = vl_sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12445:          vl_sql = vl_sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
12450:          vl_sql = vl_sql & " ORDER BY hmvDataMovimentacao DESC"
12455:          dsetvt = HSIS.BDConexao.Execute(vl_sql, , 0)
12460:          If dsetvt.EOF = False Then
12465:              GoTo L46
12470:          End If
12475:      End If
            '*- Atualiza tabela de trabalho das primeiras admissoes
12480:      With oRaisTrab
12485:          .CodEmpresa = sCodEmp
12490:          .NroFilial = dset.Fields("hmvNroFilial").Value
12495:          .CodPessoa = dset.Fields("hmvCodPessoa").Value
12500:          If .RegJaExiste() = False Then
12505:              .Origem = "H"
12510:              .Salva()
12515:              If .Retorno <> 0 Then
12520:                  GoTo L65
12525:              End If
12530:          End If
12535:      End With
' Shared continuation of phase 2. Phase 2 adds people found through movement history: entries up
' to DtFinal, or exits from dtInicio on. A row dated before dtInicio is skipped when a later entry
' movement exists, so an older admission never stands in for a newer one.
L46:
12545:      vl_Cont = vl_Cont + 1
12550:      vl_Ret = CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/4", vl_Cont * vl_Meses)
12555:      dset.MoveNext()
12560:  Loop

        '*- Acessa empresas com parametros de rais definidos
12565:  vl_sql = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
12570:  vl_sql = vl_sql & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
12575:  vl_sql = vl_sql & " WHERE  ratCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
12580:  vl_sql = vl_sql & " AND ratCodPessoa = pesCodPessoa"
12585:  vl_sql = vl_sql & " AND pesCodPessoa = pfuCodPessoa"
12590:  vl_sql = vl_sql & " AND pfuCodPessoa = pffCodPessoa"
12595:  vl_sql = vl_sql & " AND pffCodPessoa = pfiCodPessoa"
12600:  vl_sql = vl_sql & " AND pffCodHorario = H.CodHorario"
12605:  vl_sql = vl_sql & " AND H.CodEmpresa = '000'"
12610:  vl_sql = vl_sql & " AND H.CodEmpresa = GH.CodEmpresa"
12615:  vl_sql = vl_sql & " AND H.CodGrupo = GH.CodGrupo"
12620:  vl_sql = vl_sql & " AND ratCodEmpresa = empCodEmpresa"
12625:  vl_sql = vl_sql & " AND ratCodEmpresa = filCodEmpresa"
12630:  vl_sql = vl_sql & " AND ratNroFilial = filNroFilial"

12635:  vl_Total = 0
12640:  vl_Empresa = "SELECT Count(*) AS C" & vl_sql
12645:  dsetrat = HSIS.BDConexao.Execute(vl_Empresa, , 0)
12650:  vl_Total = dsetrat.Fields("c").Value
12655:  If vl_Total > 0 Then
12660:      vl_Meses = 100 / vl_Total
12665:      vl_Cont = 0
12670:  End If

12675:  vl_Empresa = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
12680:  vl_Empresa = vl_Empresa & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
12685:  vl_Empresa = vl_Empresa & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
12690:  vl_Empresa = vl_Empresa & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
12695:  vl_Empresa = vl_Empresa & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
12700:  vl_Empresa = vl_Empresa & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
12705:  vl_Empresa = vl_Empresa & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
12710:  vl_Empresa = vl_Empresa & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
12715:  vl_Empresa = vl_Empresa & " pffRacaCor,"
12720:  vl_Empresa = vl_Empresa & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
12725:  vl_Empresa = vl_Empresa & vl_sql
12730:  vl_Empresa = vl_Empresa & " ORDER BY ratNroFilial, ratCodPessoa ASC"
12735:  dsetrat = HSIS.BDConexao.Execute(vl_Empresa, , 0)

        '*- Marca Vetor de Filiais com Movimento
12740:  For vl_Indice = 1 To 9999
12745:      vtFilEx(vl_Indice) = 0
12750:  Next

12755:  vl_Ret = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

12760:  Do While dsetrat.EOF = False
            '*- Obtem Remuneracao
12765:      vl_Func = fGetRemun()
12770:      If vl_Func = -1 Then GoTo L65
            '*- Marca Vetor de Filiais com Movimento
12775:      vtFilEx(dsetrat.Fields("ratNroFilial").Value) = 1
            '*- Verifica todos os vinculos
12780:      vl_IndVinc = 0
' One pass for each distinct bond of the current employee, with vl_IndVinc running from 1 to
' iNroVincDif. With iNroVincDif at zero, the employee writes nothing and goes straight to L75.
L60:
12790:      vl_IndVinc = vl_IndVinc + 1
12795:      If vl_IndVinc > iNroVincDif Then
12800:          GoTo L75
12805:      End If
            '*- Atualiza Arquivo de Vinculos
12810:      With oRais
12815:          .CodEmpresa = sCodEmp
12820:          .NroFilial = dsetrat.Fields("ratNroFilial").Value
12825:          .CodPessoa = dsetrat.Fields("ratCodPessoa").Value
12830:          .Negativa = 0
12835:          .PisPasep = If(IsDBNull(dsetrat.Fields("pfiPISNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiPISNumeroDigito").Value, "00000000000"))
12840:          vl_Nome.Value = Trim(dsetrat.Fields("pesNomeExtenso").Value)
12845:          vl_NomeExt = oLib.CR_fEliminaAcentos(vl_Nome.Value, False)
12850:          .Nome = Mid(Trim(vl_NomeExt), 1, 52)
12855:          .DtNasc = Format6(Day(dsetrat.Fields("pfiDataNascim").Value), "00") & Format6(Month(dsetrat.Fields("pfiDataNascim").Value), "00") & Format6(Year(dsetrat.Fields("pfiDataNascim").Value), "0000")
12860:          .Nacion = CStr(If(IsDBNull(dsetrat.Fields("pfiNacionalidade").Value), "00", dsetrat.Fields("pfiNacionalidade").Value))
12865:          If IsDBNull(dsetrat.Fields("pfiNacionalidade").Value) OrElse Trim(dsetrat.Fields("pfiNacionalidade").Value) <> "10" Then
12870:              If Not IsDBNull(dsetrat.Fields("pfiDtChegada").Value) Then
12875:                  .AnoCheg = Format6(Year(dsetrat.Fields("pfiDtChegada").Value), "0000")
12880:              Else
12885:                  .AnoCheg = "0000"
12890:              End If
12895:          Else
12900:              .AnoCheg = "0000"
12905:          End If
12910:          If Not IsDBNull(dsetrat.Fields("pfiGrauInstrucao").Value) Then
12915:              vrCodRAIS = fGetCodRAIS("GRAUINST", dsetrat.Fields("pfiGrauInstrucao").Value)
12920:              If Trim(vrCodRAIS) = "" Then
12925:                  .GrauInstr = "0"
12930:              Else
12935:                  .GrauInstr = vrCodRAIS
12940:              End If
12945:          Else
12950:              .GrauInstr = "0"
12955:          End If
12960:          .CPF = If(IsDBNull(dsetrat.Fields("pfiCPFNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiCPFNumeroDigito").Value, "00000000000"))
12965:          If Not IsDBNull(dsetrat.Fields("pfiCTPSNumero").Value) Then
12970:              vl_CTPS = Val(dsetrat.Fields("pfiCTPSNumero").Value)
12975:              vl_Ret = Len6(vl_CTPS)
12980:              If vl_Ret > 8 Then
12985:                  .NumCart = Strings.Left(vl_CTPS, 8)
12990:              Else
12995:                  .NumCart = Strings.Right("00000000" & vl_CTPS, 8)
13000:              End If
13005:          Else
13010:              .NumCart = "00000000"
13015:          End If
13020:          If Not IsDBNull(dsetrat.Fields("pfiCTPSSerie").Value) Then
13025:              vl_CTPS = Val(dsetrat.Fields("pfiCTPSSerie").Value)
13030:              vl_Ret = Len6(vl_CTPS)
13035:              If vl_Ret > 5 Then
13040:                  .SerieCart = Strings.Left(vl_CTPS, 5)
13045:              Else
13050:                  .SerieCart = Strings.Right("00000" & vl_CTPS, 5)
13055:              End If
13060:          Else
13065:              .SerieCart = "00000"
13070:          End If
13075:          If vtVincDifInscr(vl_IndVinc) = String6(14, "0") Then
13080:              vl_Func = fGetDtEntr()
13085:          Else
13090:              If vl_IndVinc = 1 Then
13095:                  vl_Func = fGetDtEntr()
13100:              Else
                        '*- Verifica situacao para o Tipo de Vinculo
13105:                  vl_MesVinc = 0
13110:                  For vl_Indice = 1 To 12
13115:                      If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
13120:                          vl_MesVinc = vl_Indice
13125:                          Exit For
13130:                      End If
13135:                  Next
13140:                  If vl_MesVinc <> 0 Then
13145:                      vl_Data1 = Format6(CStr(oLib.CR_fUltimoDiaMes(vl_MesVinc, txeAnoRef.Text)) & "/" & Format6(vl_MesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                            'Verifica se transferido na Filial Principal
13150:                      vl_Ok = oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vl_Data1, vl_Vinc, vl_InscrVinc, vl_Data)
13155:                      If vl_Ok And vl_Data <> "" Then
13160:                          vl_Data1 = Format6("01/" & Format6(vl_MesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13165:                          If Format6(vl_Data, "yyyy/mm/dd") >= Format6(vl_Data1, "yyyy/mm/dd") Then
13170:                              .dtAdm = Format6(Day(vl_Data), "00") & Format6(Month(vl_Data), "00") & Format6(Year(vl_Data), "0000")
13175:                              .TpAdm = "04"
13180:                              .CodEmpresaAnt = sCodEmp
13185:                              .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
13190:                          Else
13195:                              .dtAdm = "01" & Format6(Month(vl_Data1), "00") & Format6(Year(vl_Data1), "0000")
13200:                              .TpAdm = "04"
13205:                              .CodEmpresaAnt = sCodEmp
13210:                              .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
13215:                          End If
13220:                      Else
13225:                          .dtAdm = "01" & Format6(Month(vl_Data1), "00") & Format6(Year(vl_Data1), "0000")
13230:                          .TpAdm = "04"
13235:                          .CodEmpresaAnt = sCodEmp
13240:                          .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
13245:                      End If
13250:                  Else
13255:                      vl_Func = fGetDtEntr()
13260:                  End If
13265:              End If
13270:          End If
13275:          If vl_Func = -1 Then GoTo L65
13280:          If Not IsDBNull(dsetrat.Fields("pffRAISTpSalario").Value) Then
13285:              vrCodRAIS = fGetCodRAIS("TPSLRAIS", dsetrat.Fields("pffRAISTpSalario").Value)
13290:              If Trim(vrCodRAIS) = "" Then
13295:                  .TipoSal = "0"
13300:              Else
13305:                  .TipoSal = vrCodRAIS
13310:              End If
13315:          Else
13320:              .TipoSal = "0"
13325:          End If
13330:          If IsDBNull(dsetrat.Fields("CHSemanal").Value) Then
13335:              .Horas = "00"
13340:          Else
13345:              .Horas = Format6(oLib.CR_fFormataValor(dsetrat.Fields("CHSemanal").Value), "00")
13350:          End If
13355:          If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
13360:              vrCodRAIS = fGetCodRAIS("VINCRAIS", dsetrat.Fields("pffRAISTpVinculo").Value)
13365:              If Trim(vrCodRAIS) = "" Then
13370:                  .VincEmpr = "00"
13375:              Else
13380:                  .VincEmpr = Format6(vrCodRAIS, "00")
13385:              End If
13390:          Else
13395:              .VincEmpr = "00"
13400:          End If
13405:          If Not IsDBNull(dsetrat.Fields("pffFGTSDtOpcao").Value) Then
13410:              .Opcao = "1"
13415:              .MesOpcao = Format6(Month(dsetrat.Fields("pffFGTSDtOpcao").Value), "00")
13420:              .AnoOpcao = Format6(Year(dsetrat.Fields("pffFGTSDtOpcao").Value), "0000")
13425:          Else
13430:              .Opcao = "2"
13435:              .MesOpcao = "00"
13440:              .AnoOpcao = "0000"
13445:          End If

13450:          If vtVincDifInscr(vl_IndVinc) = String6(14, "0") Then
13455:              vl_Func = fGetDtDeslg()
13460:          Else
13465:              If vl_IndVinc = iNroVincDif Then
13470:                  vl_Func = fGetDtDeslg()
13475:              Else
                        '*- Verifica situacao para o Tipo de Vinculo
13480:                  vl_MesVinc = 0
13485:                  For vl_Indice = 1 To 12
13490:                      If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
13495:                          vl_MesVinc = vl_Indice
13500:                      End If
13505:                  Next
13510:                  If vl_MesVinc <> 0 Then
                            '*- Colaborador deixou o vinculo neste mes (mudanca de filial na mesma empresa)
13515:                      vl_Data1 = Format6(CStr(oLib.CR_fUltimoDiaMes(vl_MesVinc, txeAnoRef.Text)) & "/" & Format6(vl_MesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13520:                      vl_Data1 = DateAdd6("d", 1, vl_Data1)
                            'Verifica se transferido na Filial Principal
13525:                      vl_Ok = oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vl_Data1, vl_Vinc, vl_InscrVinc, vl_Data)
13530:                      If vl_Ok And vl_Data <> "" Then
13535:                          vl_Data1 = Format6("01/" & Format6(vl_MesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13540:                          If Format6(vl_Data, "yyyy/mm/dd") > Format6(vl_Data1, "yyyy/mm/dd") Then
                                    'Troca de filial no mes: subtrai 1 dia da data de saida
13545:                              vl_Data = DateAdd6("d", -1, vl_Data)
13550:                              .DtDeslig = Format6(Day(vl_Data), "00") & Format6(Month(vl_Data), "00")
13555:                              .CausaDeslig = "31"
13560:                          Else
13565:                              .DtDeslig = Format6(oLib.CR_fUltimoDiaMes(vl_MesVinc, txeAnoRef.Text), "00") & Format6(Month(vl_Data1), "00")
13570:                              .CausaDeslig = "31"
13575:                          End If
13580:                      Else
13585:                          .DtDeslig = Format6(oLib.CR_fUltimoDiaMes(vl_MesVinc, txeAnoRef.Text), "00") & Format6(vl_MesVinc, "00")
13590:                          .CausaDeslig = "31"
13595:                      End If
13600:                  Else
13605:                      vl_Func = fGetDtDeslg()
13610:                  End If
13615:              End If
13620:          End If
13625:          If vl_Func = -1 Then GoTo L65

                ' Verifica salario contratual
13630:          If vtVincDifInscr(vl_IndVinc) = String6(14, "0") Then
13635:              vl_Func = fGetSalContr(dtSaida)
13640:          Else
13645:              If vl_IndVinc = iNroVincDif Then
13650:                  vl_Func = fGetSalContr(dtSaida)
13655:              Else
13660:                  vl_MesVinc = 0
13665:                  For vl_Indice = 1 To 12
13670:                      If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
13675:                          vl_MesVinc = vl_Indice
13680:                      End If
13685:                  Next
13690:                  If vl_MesVinc <> 0 Then
13695:                      vl_Data1 = Format6(CStr(oLib.CR_fUltimoDiaMes(vl_MesVinc, txeAnoRef.Text)) & "/" & Format6(vl_MesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13700:                      vl_Func = fGetSalContr(vl_Data1)
13705:                  Else
13710:                      vl_Func = fGetSalContr(dtSaida)
13715:                  End If
13720:              End If
13725:          End If
13730:          If vl_Func = -1 Then GoTo L65

                ' Verifica Afastamento dentro do vinculo e dentro do ANO-BASE
13735:          If vtVincDifInscr(vl_IndVinc) = String6(14, "0") Then
13740:              If Format6(dtEntrada, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
13745:                  vl_Afast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, dtSaida)
13750:              Else
13755:                  vl_Afast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtEntrada, dtSaida)
13760:              End If
13765:          Else
13770:              vl_Indice7 = 0
13775:              vl_Indice8 = 0
13780:              For vl_Indice = 1 To 12
13785:                  If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
13790:                      If vl_Indice7 = 0 Then
13795:                          vl_Indice7 = vl_Indice
13800:                      End If
13805:                      vl_Indice8 = vl_Indice
13810:                  End If
13815:              Next
13820:              If vl_Indice7 <> 0 And vl_Indice8 <> 0 Then
13825:                  vl_D1 = Format6("01/" & Format6(vl_Indice7, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13830:                  vl_Data1 = Format6(CStr(oLib.CR_fUltimoDiaMes(vl_Indice8, txeAnoRef.Text)) & "/" & Format6(vl_Indice8, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13835:                  vl_Afast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, vl_D1, vl_Data1)
13840:              Else
13845:                  vl_Afast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, DtFinal)
13850:              End If
13855:          End If

13860:          .MotAf1 = "00"
13865:          .DtIniAf1 = "0000"
13870:          .DtFimAf1 = "0000"
13875:          .MotAf2 = "00"
13880:          .DtIniAf2 = "0000"
13885:          .DtFimAf2 = "0000"
13890:          .MotAf3 = "00"
13895:          .DtIniAf3 = "0000"
13900:          .DtFimAf3 = "0000"
13905:          .QtdeDiasAf = 0
13910:          If vl_Afast Then
13915:              If UBound6(vt_RaisAfast, 1) < 4 Then
13920:                  For vl_Indice = 1 To UBound6(vt_RaisAfast, 1)
13925:                      If vl_Indice = 1 Then
13930:                          .MotAf1 = vt_RaisAfast(vl_Indice).MotvoAfa
13935:                          .DtIniAf1 = Format6(Day(vt_RaisAfast(vl_Indice).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(vl_Indice).DtIniAfa), "00")
13940:                          .DtFimAf1 = Format6(Day(vt_RaisAfast(vl_Indice).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(vl_Indice).DtFimAfa), "00")
13945:                      ElseIf vl_Indice = 2 Then
13950:                          .MotAf2 = vt_RaisAfast(vl_Indice).MotvoAfa
13955:                          .DtIniAf2 = Format6(Day(vt_RaisAfast(vl_Indice).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(vl_Indice).DtIniAfa), "00")
13960:                          .DtFimAf2 = Format6(Day(vt_RaisAfast(vl_Indice).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(vl_Indice).DtFimAfa), "00")
13965:                      ElseIf vl_Indice = 3 Then
13970:                          .MotAf3 = vt_RaisAfast(vl_Indice).MotvoAfa
13975:                          .DtIniAf3 = Format6(Day(vt_RaisAfast(vl_Indice).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(vl_Indice).DtIniAfa), "00")
13980:                          .DtFimAf3 = Format6(Day(vt_RaisAfast(vl_Indice).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(vl_Indice).DtFimAfa), "00")
13985:                      End If
13990:                  Next
13995:              Else
14000:                  For vl_Indice = 1 To 3
14005:                      vl_QtdDias = 0
14010:                      vl_IndAfast = 0
14015:                      For vl_IndiceAux1 = 1 To UBound6(vt_RaisAfast, 1)
14020:                          If vt_RaisAfast(vl_IndiceAux1).SituaAfa = "" Then
14025:                              If vt_RaisAfast(vl_IndiceAux1).QtDiaAfa > vl_QtdDias Then
14030:                                  vl_QtdDias = vt_RaisAfast(vl_IndiceAux1).QtDiaAfa
14035:                                  vl_IndAfast = vl_IndiceAux1
14040:                              End If
14045:                          End If
14050:                      Next
14055:                      vt_RaisAfast(vl_IndAfast).SituaAfa = "1"
14060:                  Next
14065:                  vl_Indice = 0
14070:                  For vl_IndiceAux1 = 1 To UBound6(vt_RaisAfast, 1)
14075:                      If vt_RaisAfast(vl_IndiceAux1).SituaAfa = "1" Then
14080:                          vl_Indice = vl_Indice + 1
14085:                          If vl_Indice = 1 Then
14090:                              .MotAf1 = vt_RaisAfast(vl_IndiceAux1).MotvoAfa
14095:                              .DtIniAf1 = Format6(Day(vt_RaisAfast(vl_IndiceAux1).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(vl_IndiceAux1).DtIniAfa), "00")
14100:                              .DtFimAf1 = Format6(Day(vt_RaisAfast(vl_IndiceAux1).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(vl_IndiceAux1).DtFimAfa), "00")
14105:                          ElseIf vl_Indice = 2 Then
14110:                              .MotAf2 = vt_RaisAfast(vl_IndiceAux1).MotvoAfa
14115:                              .DtIniAf2 = Format6(Day(vt_RaisAfast(vl_IndiceAux1).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(vl_IndiceAux1).DtIniAfa), "00")
14120:                              .DtFimAf2 = Format6(Day(vt_RaisAfast(vl_IndiceAux1).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(vl_IndiceAux1).DtFimAfa), "00")
14125:                          ElseIf vl_Indice = 3 Then
14130:                              .MotAf3 = vt_RaisAfast(vl_IndiceAux1).MotvoAfa
14135:                              .DtIniAf3 = Format6(Day(vt_RaisAfast(vl_IndiceAux1).DtIniAfa), "00") & Format6(Month(vt_RaisAfast(vl_IndiceAux1).DtIniAfa), "00")
14140:                              .DtFimAf3 = Format6(Day(vt_RaisAfast(vl_IndiceAux1).DtFimAfa), "00") & Format6(Month(vt_RaisAfast(vl_IndiceAux1).DtFimAfa), "00")
14145:                          End If
14150:                      End If
14155:                  Next
14160:              End If
14165:              .QtdeDiasAf = iTotDiasAfast
14170:          End If
14175:          .CBO = If(IsDBNull(cboColab), "000000", Strings.Right(Format6(cboColab, "000000"), 6))
14180:          vl_Rem = 0
14185:          vl_Rem = salContr
14190:          If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
14195:              If dsetrat.Fields("pffRAISTpVinculo").Value = "80" Then
14200:                  vl_Rem = vl_Rem + vlrDiretor
14205:              End If
14210:          End If
14215:          If dsetrat.Fields("pffRAISComissao").Value = 1 Or dsetrat.Fields("pffRAISComissao").Value = 2 Then
14220:              vl_Rem = vl_Rem + totComis
14225:          End If
14230:          .salContr = vl_Rem

                ' REMUNERACOES
14235:          If vtVinc(1) = vtVincDifCod(vl_IndVinc) Then
14240:              .RemJan = vtRaisGlo(1, 1)
14245:          Else
14250:              .RemJan = 0
14255:          End If
14260:          If vtVinc(2) = vtVincDifCod(vl_IndVinc) Then
14265:              .RemFev = vtRaisGlo(2, 1)
14270:          Else
14275:              .RemFev = 0
14280:          End If
14285:          If vtVinc(3) = vtVincDifCod(vl_IndVinc) Then
14290:              .RemMar = vtRaisGlo(3, 1)
14295:          Else
14300:              .RemMar = 0
14305:          End If
14310:          If vtVinc(4) = vtVincDifCod(vl_IndVinc) Then
14315:              .RemAbr = vtRaisGlo(4, 1)
14320:          Else
14325:              .RemAbr = 0
14330:          End If
14335:          If vtVinc(5) = vtVincDifCod(vl_IndVinc) Then
14340:              .RemMai = vtRaisGlo(5, 1)
14345:          Else
14350:              .RemMai = 0
14355:          End If
14360:          If vtVinc(6) = vtVincDifCod(vl_IndVinc) Then
14365:              .RemJun = vtRaisGlo(6, 1)
14370:          Else
14375:              .RemJun = 0
14380:          End If
14385:          If vtVinc(7) = vtVincDifCod(vl_IndVinc) Then
14390:              .RemJul = vtRaisGlo(7, 1)
14395:          Else
14400:              .RemJul = 0
14405:          End If
14410:          If vtVinc(8) = vtVincDifCod(vl_IndVinc) Then
14415:              .RemAgo = vtRaisGlo(8, 1)
14420:          Else
14425:              .RemAgo = 0
14430:          End If
14435:          If vtVinc(9) = vtVincDifCod(vl_IndVinc) Then
14440:              .RemSet = vtRaisGlo(9, 1)
14445:          Else
14450:              .RemSet = 0
14455:          End If
14460:          If vtVinc(10) = vtVincDifCod(vl_IndVinc) Then
14465:              .RemOut = vtRaisGlo(10, 1)
14470:          Else
14475:              .RemOut = 0
14480:          End If
14485:          If vtVinc(11) = vtVincDifCod(vl_IndVinc) Then
14490:              .RemNov = vtRaisGlo(11, 1)
14495:          Else
14500:              .RemNov = 0
14505:          End If
14510:          If vtVinc(12) = vtVincDifCod(vl_IndVinc) Then
14515:              .RemDez = vtRaisGlo(12, 1)
14520:          Else
14525:              .RemDez = 0
14530:          End If
14535:          totAdt13 = 0
14540:          tot13Sal = 0
14545:          For vl_Indice = 1 To 12
14550:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
14555:                  totAdt13 = totAdt13 + vtRaisGlo(vl_Indice, 2)
14560:                  tot13Sal = tot13Sal + vtRaisGlo(vl_Indice, 3)
14565:              End If
14570:          Next
14575:          .RemAd13 = totAdt13
14580:          .Rem13Sal = tot13Sal

14585:          If totAdt13 <> 0 Then
14590:              If Not IsDBNull(dsetrat.Fields("pffRAISMesAdt13Sal").Value) Then
14595:                  If dsetrat.Fields("pffRAISMesAdt13Sal").Value <> 0 Then
14600:                      .MesAd13 = Format6(Trim(dsetrat.Fields("pffRAISMesAdt13Sal").Value), "00")
14605:                  Else
14610:                      .MesAd13 = Format6(mesAdt13, "00")
14615:                  End If
14620:              Else
14625:                  .MesAd13 = Format6(mesAdt13, "00")
14630:              End If
14635:          Else
14640:              .MesAd13 = String6(2, "0")
14645:          End If

14650:          If vtVincDifInscr(vl_IndVinc) = String6(14, "0") Then
14655:              oModObj.CR_CodEmpresa = sCodEmp
14660:              vl_TempAdm = oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
14665:          Else
14670:              oModObj.CR_CodEmpresa = sCodEmp
14675:              vl_TempAdm = oModObj.CR_fPesqPrGrp(vtVincCodGRPS(vl_IndVinc), 24)
14680:              If Trim(vl_TempAdm) = "" Then
14685:                  vl_TempAdm = oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
14690:              End If
14695:          End If

14700:          If tot13Sal <> 0 Then
14705:              If Not IsDBNull(dsetrat.Fields("pffRAISMes13Sal").Value) Then
14710:                  If dsetrat.Fields("pffRAISMes13Sal").Value <> 0 Then
14715:                      .mes13Sal = Format6(Trim(dsetrat.Fields("pffRAISMes13Sal").Value), "00")
14720:                  Else
14725:                      If UCase(vl_TempAdm) = "S" Then
14730:                          .mes13Sal = "99"
14735:                      Else
14740:                          .mes13Sal = Format6(mes13Sal, "00")
14745:                          If HSIS.CustomID = "CST0027" Then
14750:                              If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
14755:                                  .MesAd13 = Val(.MesAd13) - 1
14760:                                  If .MesAd13 < 0 Then
14765:                                      .MesAd13 = 0
14770:                                  End If
14775:                              End If
14780:                          End If
14785:                      End If
14790:                  End If
14795:              Else
14800:                  If UCase(vl_TempAdm) = "S" Then
14805:                      .mes13Sal = "99"
14810:                  Else
14815:                      .mes13Sal = Format6(mes13Sal, "00")
14820:                      If HSIS.CustomID = "CST0027" Then
14825:                          If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
14830:                              .MesAd13 = Val(.MesAd13) - 1
14835:                              If .MesAd13 < 0 Then
14840:                                  .MesAd13 = 0
14845:                              End If
14850:                          End If
14855:                      End If
14860:                  End If
14865:              End If
14870:          Else
14875:              .mes13Sal = String6(2, "0")
14880:          End If
14885:          If Not IsDBNull(dsetrat.Fields("pffRacaCor").Value) Then
14890:              If Trim(dsetrat.Fields("pffRacaCor").Value) = "0" Then
14895:                  .RacaCor = "1"
14900:              Else
14905:                  .RacaCor = Strings.Right(Trim(dsetrat.Fields("pffRacaCor").Value), 1)
14910:              End If
14915:          Else
14920:              If txRacaCor.Text <> "" Then
14925:                  .RacaCor = Strings.Right(Trim(txRacaCor.Text), 1)
14930:              Else
14935:                  .RacaCor = Space(1)
14940:              End If
14945:          End If

14950:          If Not IsDBNull(dsetrat.Fields("pfiDeficFisico").Value) Then
14955:              Select Case dsetrat.Fields("pfiDeficFisico").Value
                        ' Values 2 and 5 are written as 6 without reading pfiTipoDeficiencia.
                        Case 2, 5
14960:                      .DeficFisico = 6
                        ' Values 0, 3 and 4 write 0; a null pfiDeficFisico writes "0" as well.
                        Case 0, 3, 4
14965:                      .DeficFisico = 0
                        ' Any other value is translated through TPDEFIC. An empty translation, or
                        ' a null pfiTipoDeficiencia, writes one space.
                        Case Else
14970:                      If Not IsDBNull(dsetrat.Fields("pfiTipoDeficiencia").Value) Then
14975:                          vrTipoDefic = fGetCodRAIS("TPDEFIC", dsetrat.Fields("pfiTipoDeficiencia").Value)
14980:                          If Trim(vrTipoDefic) = "" Then
14985:                              .DeficFisico = Space(1)
14990:                          Else
14995:                              .DeficFisico = vrTipoDefic
15000:                          End If
15005:                      Else
15010:                          .DeficFisico = Space(1)
15015:                      End If
15020:              End Select
15025:          Else
15030:              .DeficFisico = "0"
15035:          End If

15040:          vl_Propaganda = oModObj.CR_fGetParamGlobal(9)
15045:          If Not IsNumeric6(Trim(vl_Propaganda)) Then
15050:              .IndAlvara = "2"
15055:          Else
15060:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15065:                  If UCase(oEstCUs.VcuString) = "S" Then
15070:                      .IndAlvara = "1"
15075:                  Else
15080:                      .IndAlvara = "2"
15085:                  End If
15090:              Else
15095:                  .IndAlvara = "2"
15100:              End If
15105:          End If

15110:          If dsetrat.Fields("pfiSexo").Value = 0 Then
15115:              .Sexo = "2"
15120:          Else
15125:              .Sexo = "1"
15130:          End If

15135:          AvisoPrevio = 0
15140:          For vl_Indice = 1 To 12
15145:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15150:                  AvisoPrevio = AvisoPrevio + vtRaisGlo(vl_Indice, 6)
15155:              End If
15160:          Next
15165:          .AvPrevioInd = AvisoPrevio

15170:          vl_Classificacao = 0
15175:          For vl_Indice = 1 To 12
15180:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15185:                  vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 7)
15190:              End If
15195:          Next
15200:          vl_Propaganda = oModObj.CR_fGetParamGlobal(20)
15205:          If IsNumeric6(Trim(vl_Propaganda)) Then
15210:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15215:                  vl_Classificacao = oEstCUs.VcuValorDbl
15220:              End If
15225:          End If
15230:          .ResFerias = vl_Classificacao

15235:          vl_Classificacao = 0
15240:          For vl_Indice = 1 To 12
15245:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15250:                  vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 8)
15255:              End If
15260:          Next
15265:          vl_Propaganda = oModObj.CR_fGetParamGlobal(21)
15270:          If IsNumeric6(Trim(vl_Propaganda)) Then
15275:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15280:                  vl_Classificacao = oEstCUs.VcuValorDbl
15285:              End If
15290:          End If
15295:          .ResHorExtras = vl_Classificacao

15300:          vl_Classificacao = 0
15305:          vl_Propaganda = oModObj.CR_fGetParamGlobal(22)
15310:          If IsNumeric6(Trim(vl_Propaganda)) Then
15315:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15320:                  vl_Classificacao = oEstCUs.VcuValorInt
15325:              End If
15330:          End If
15335:          .ResHorExtrasM = vl_Classificacao

15340:          vl_Classificacao = 0
15345:          For vl_Indice = 1 To 12
15350:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15355:                  vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 9)
15360:              End If
15365:          Next
15370:          vl_Propaganda = oModObj.CR_fGetParamGlobal(23)
15375:          If IsNumeric6(Trim(vl_Propaganda)) Then
15380:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15385:                  vl_Classificacao = oEstCUs.VcuValorDbl
15390:              End If
15395:          End If
15400:          .ResAcrSalar = vl_Classificacao

15405:          vl_Classificacao = 0
15410:          vl_Propaganda = oModObj.CR_fGetParamGlobal(24)
15415:          If IsNumeric6(Trim(vl_Propaganda)) Then
15420:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15425:                  vl_Classificacao = oEstCUs.VcuValorInt
15430:              End If
15435:          End If
15440:          .ResAcrSalarM = vl_Classificacao

15445:          vl_Classificacao = 0
15450:          For vl_Indice = 1 To 12
15455:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15460:                  vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 10)
15465:              End If
15470:          Next
15475:          vl_Propaganda = oModObj.CR_fGetParamGlobal(25)
15480:          If IsNumeric6(Trim(vl_Propaganda)) Then
15485:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15490:                  vl_Classificacao = oEstCUs.VcuValorDbl
15495:              End If
15500:          End If
15505:          .ResOutrAcrSalar = vl_Classificacao

15510:          vl_Classificacao = 0
15515:          vl_Propaganda = oModObj.CR_fGetParamGlobal(26)
15520:          If IsNumeric6(Trim(vl_Propaganda)) Then
15525:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15530:                  vl_Classificacao = oEstCUs.VcuValorInt
15535:              End If
15540:          End If
15545:          .ResOutrAcrSalarM = vl_Classificacao

15550:          vl_Classificacao = 0
15555:          For vl_Indice = 1 To 12
15560:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15565:                  vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 11)
15570:              End If
15575:          Next
15580:          vl_Propaganda = oModObj.CR_fGetParamGlobal(27)
15585:          If IsNumeric6(Trim(vl_Propaganda)) Then
15590:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
15595:                  vl_Classificacao = oEstCUs.VcuValorDbl
15600:              End If
15605:          End If
15610:          .ResMultaFGTS = vl_Classificacao

15615:          vl_Classificacao = 0
15620:          vl_Classificacao2 = 0
15625:          vl_Str = ""
15630:          vl_Str2 = ""
15635:          For vl_Indice = 1 To 12
15640:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15645:                  If vtRaisGlo(vl_Indice, 12) <> 0 Then
15650:                      If vl_Str = "" Then
15655:                          vl_Str = vtVincSind(vl_Indice)
15660:                          vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 12)
15665:                      Else
15670:                          If vl_Str = vtVincSind(vl_Indice) Then
15675:                              vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 12)
15680:                          Else
15685:                              If vl_Str2 = "" Then
15690:                                  vl_Str2 = vtVincSind(vl_Indice)
15695:                                  vl_Classificacao2 = vl_Classificacao2 + vtRaisGlo(vl_Indice, 12)
15700:                              Else
15705:                                  vl_Classificacao2 = vl_Classificacao2 + vtRaisGlo(vl_Indice, 12)
15710:                              End If
15715:                          End If
15720:                      End If
15725:                  End If
15730:              End If
15735:          Next
15740:          .ValorContrAssociativa1 = vl_Classificacao
15745:          If vl_Str <> "" Then
15750:              .CNPJContrAssociativa1 = oModObj.CR_fGetCNPJSind(vl_Str)
15755:          Else
15760:              .CNPJContrAssociativa1 = String6(14, "0")
15765:          End If
15770:          .ValorContrAssociativa2 = vl_Classificacao2
15775:          If vl_Str2 <> "" Then
15780:              .CNPJContrAssociativa2 = oModObj.CR_fGetCNPJSind(vl_Str2)
15785:          Else
15790:              .CNPJContrAssociativa2 = String6(14, "0")
15795:          End If

15800:          vl_Classificacao = 0
15805:          vl_Str = ""
15810:          For vl_Indice = 1 To 12
15815:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15820:                  vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 13)
15825:                  If vtRaisGlo(vl_Indice, 13) <> 0 Then
15830:                      If vl_Str = "" Then
15835:                          vl_Str = vtVincSind(vl_Indice)
15840:                      End If
15845:                  End If
15850:              End If
15855:          Next
15860:          .ValorContrSindical = vl_Classificacao
15865:          If vl_Str <> "" Then
15870:              .CNPJContrSindical = oModObj.CR_fGetCNPJSind(vl_Str)
15875:          Else
15880:              .CNPJContrSindical = String6(14, "0")
15885:          End If

15890:          vl_Classificacao = 0
15895:          vl_Str = ""
15900:          For vl_Indice = 1 To 12
15905:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
15910:                  vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 14)
15915:                  If vtRaisGlo(vl_Indice, 14) <> 0 Then
15920:                      If vl_Str = "" Then
15925:                          vl_Str = vtVincSind(vl_Indice)
15930:                      End If
15935:                  End If
15940:              End If
15945:          Next
15950:          .ValorContrAssistencial = vl_Classificacao
15955:          If vl_Str <> "" Then
15960:              .CNPJContrAssistencial = oModObj.CR_fGetCNPJSind(vl_Str)
15965:          Else
15970:              .CNPJContrAssistencial = String6(14, "0")
15975:          End If

15980:          vl_Classificacao = 0
15985:          vl_Str = ""
15990:          For vl_Indice = 1 To 12
15995:              If vtVinc(vl_Indice) = vtVincDifCod(vl_IndVinc) Then
16000:                  vl_Classificacao = vl_Classificacao + vtRaisGlo(vl_Indice, 15)
16005:                  If vtRaisGlo(vl_Indice, 15) <> 0 Then
16010:                      If vl_Str = "" Then
16015:                          vl_Str = vtVincSind(vl_Indice)
16020:                      End If
16025:                  End If
16030:              End If
16035:          Next
16040:          .ValorContrConfederativa = vl_Classificacao
16045:          If vl_Str <> "" Then
16050:              .CNPJContrConfederativa = oModObj.CR_fGetCNPJSind(vl_Str)
16055:          Else
16060:              .CNPJContrConfederativa = String6(14, "0")
16065:          End If

16070:          .CodMunicipioTrabalho = String6(7, "0")
16075:          vl_Propaganda = oModObj.CR_fGetParamGlobal(28)
16080:          If IsNumeric6(Trim(vl_Propaganda)) Then
16085:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
16090:                  If oEstCUs.VcuString <> "" Then
16095:                      .CodMunicipioTrabalho = oEstCUs.VcuString
16100:                  End If
16105:              End If
16110:          End If

                ' Horas trabalhadas por mes
16115:          If vtVinc(1) = vtVincDifCod(vl_IndVinc) Then
16120:              If Format6(vtRaisGlo(1, 16) - Int(vtRaisGlo(1, 16)), "#,##0.00") > 0.5 Then
16125:                  .HorasTrabJan = Int(vtRaisGlo(1, 16)) + 1
16130:              Else
16135:                  .HorasTrabJan = Int(vtRaisGlo(1, 16))
16140:              End If
16145:          Else
16150:              .HorasTrabJan = 0
16155:          End If
16160:          If vtVinc(2) = vtVincDifCod(vl_IndVinc) Then
16165:              If Format6(vtRaisGlo(2, 16) - Int(vtRaisGlo(2, 16)), "#,##0.00") > 0.5 Then
16170:                  .HorasTrabFev = Int(vtRaisGlo(2, 16)) + 1
16175:              Else
16180:                  .HorasTrabFev = Int(vtRaisGlo(2, 16))
16185:              End If
16190:          Else
16195:              .HorasTrabFev = 0
16200:          End If
16205:          If vtVinc(3) = vtVincDifCod(vl_IndVinc) Then
16210:              If Format6(vtRaisGlo(3, 16) - Int(vtRaisGlo(3, 16)), "#,##0.00") > 0.5 Then
16215:                  .HorasTrabMar = Int(vtRaisGlo(3, 16)) + 1
16220:              Else
16225:                  .HorasTrabMar = Int(vtRaisGlo(3, 16))
16230:              End If
16235:          Else
16240:              .HorasTrabMar = 0
16245:          End If
16250:          If vtVinc(4) = vtVincDifCod(vl_IndVinc) Then
16255:              If Format6(vtRaisGlo(4, 16) - Int(vtRaisGlo(4, 16)), "#,##0.00") > 0.5 Then
16260:                  .HorasTrabAbr = Int(vtRaisGlo(4, 16)) + 1
16265:              Else
16270:                  .HorasTrabAbr = Int(vtRaisGlo(4, 16))
16275:              End If
16280:          Else
16285:              .HorasTrabAbr = 0
16290:          End If
16295:          If vtVinc(5) = vtVincDifCod(vl_IndVinc) Then
16300:              If Format6(vtRaisGlo(5, 16) - Int(vtRaisGlo(5, 16)), "#,##0.00") > 0.5 Then
16305:                  .HorasTrabMai = Int(vtRaisGlo(5, 16)) + 1
16310:              Else
16315:                  .HorasTrabMai = Int(vtRaisGlo(5, 16))
16320:              End If
16325:          Else
16330:              .HorasTrabMai = 0
16335:          End If
16340:          If vtVinc(6) = vtVincDifCod(vl_IndVinc) Then
16345:              If Format6(vtRaisGlo(6, 16) - Int(vtRaisGlo(6, 16)), "#,##0.00") > 0.5 Then
16350:                  .HorasTrabJun = Int(vtRaisGlo(6, 16)) + 1
16355:              Else
16360:                  .HorasTrabJun = Int(vtRaisGlo(6, 16))
16365:              End If
16370:          Else
16375:              .HorasTrabJun = 0
16380:          End If
16385:          If vtVinc(7) = vtVincDifCod(vl_IndVinc) Then
16390:              If Format6(vtRaisGlo(7, 16) - Int(vtRaisGlo(7, 16)), "#,##0.00") > 0.5 Then
16395:                  .HorasTrabJul = Int(vtRaisGlo(7, 16)) + 1
16400:              Else
16405:                  .HorasTrabJul = Int(vtRaisGlo(7, 16))
16410:              End If
16415:          Else
16420:              .HorasTrabJul = 0
16425:          End If
16430:          If vtVinc(8) = vtVincDifCod(vl_IndVinc) Then
16435:              If Format6(vtRaisGlo(8, 16) - Int(vtRaisGlo(8, 16)), "#,##0.00") > 0.5 Then
16440:                  .HorasTrabAgo = Int(vtRaisGlo(8, 16)) + 1
16445:              Else
16450:                  .HorasTrabAgo = Int(vtRaisGlo(8, 16))
16455:              End If
16460:          Else
16465:              .HorasTrabAgo = 0
16470:          End If
16475:          If vtVinc(9) = vtVincDifCod(vl_IndVinc) Then
16480:              If Format6(vtRaisGlo(9, 16) - Int(vtRaisGlo(9, 16)), "#,##0.00") > 0.5 Then
16485:                  .HorasTrabSet = Int(vtRaisGlo(9, 16)) + 1
16490:              Else
16495:                  .HorasTrabSet = Int(vtRaisGlo(9, 16))
16500:              End If
16505:          Else
16510:              .HorasTrabSet = 0
16515:          End If
16520:          If vtVinc(10) = vtVincDifCod(vl_IndVinc) Then
16525:              If Format6(vtRaisGlo(10, 16) - Int(vtRaisGlo(10, 16)), "#,##0.00") > 0.5 Then
16530:                  .HorasTrabOut = Int(vtRaisGlo(10, 16)) + 1
16535:              Else
16540:                  .HorasTrabOut = Int(vtRaisGlo(10, 16))
16545:              End If
16550:          Else
16555:              .HorasTrabOut = 0
16560:          End If
16565:          If vtVinc(11) = vtVincDifCod(vl_IndVinc) Then
16570:              If Format6(vtRaisGlo(11, 16) - Int(vtRaisGlo(11, 16)), "#,##0.00") > 0.5 Then
16575:                  .HorasTrabNov = Int(vtRaisGlo(11, 16)) + 1
16580:              Else
16585:                  .HorasTrabNov = Int(vtRaisGlo(11, 16))
16590:              End If
16595:          Else
16600:              .HorasTrabNov = 0
16605:          End If
16610:          If vtVinc(12) = vtVincDifCod(vl_IndVinc) Then
16615:              If Format6(vtRaisGlo(12, 16) - Int(vtRaisGlo(12, 16)), "#,##0.00") > 0.5 Then
16620:                  .HorasTrabDez = Int(vtRaisGlo(12, 16)) + 1
16625:              Else
16630:                  .HorasTrabDez = Int(vtRaisGlo(12, 16))
16635:              End If
16640:          Else
16645:              .HorasTrabDez = 0
16650:          End If

16655:          If opSindical(0).Value = True Then
16660:              .IndSindicalizado = "1"
16665:          Else
16670:              .IndSindicalizado = "2"
16675:          End If
16680:          vl_Propaganda = oModObj.CR_fGetParamGlobal(47)
16685:          If IsNumeric6(Trim(vl_Propaganda)) Then
16690:              If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
16695:                  If UCase(oEstCUs.VcuString) = "S" Then
16700:                      .IndSindicalizado = "1"
16705:                  Else
16710:                      .IndSindicalizado = "2"
16715:                  End If
16720:              End If
16725:          End If

16730:          .MATRIC = dsetrat.Fields("pesMatrExterna").Value
16735:          .CodVinc = vtVincDifCod(vl_IndVinc)
16740:          If dsetrat.Fields("empTipoEmpresa").Value = "1" Then
16745:              .InscrPrinc = Format6(dsetrat.Fields("filCGCCompleto").Value, "00000000000000")
16750:          Else
16755:              .InscrPrinc = Format6(dsetrat.Fields("filCEINumero").Value, "00000000000000")
16760:          End If
16765:          .InscrVinc = vtVincDifInscr(vl_IndVinc)
16770:          .CodGRPS = vtVincCodGRPS(vl_IndVinc)
16775:          If opPartPAT(0).Value = True Then
16780:              vl_Ok = False
16785:              For vl_Indice = 0 To UBound6(vtVincRais, 1)
16790:                  If vtVincRais(vl_Indice).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(vl_Indice).InscrVinc = vtVincDifInscr(vl_IndVinc) Then
16795:                      vl_Ok = True
16800:                      Exit For
16805:                  End If
16810:              Next
16815:              If vl_Ok = False Then
16820:                  ReDim Preserve vtVincRais(vl_Indice)
16825:                  vtVincRais(vl_Indice).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
16830:                  vtVincRais(vl_Indice).InscrVinc = vtVincDifInscr(vl_IndVinc)
16835:              End If
16840:              If vl_Rem > Lim5SM Then
16845:                  vtVincRais(vl_Indice).VincAc5SM = vtVincRais(vl_Indice).VincAc5SM + 1
16850:                  .IdVincAc5SM = 1
16855:                  .IdVinc5SM = 0
16860:              Else
16865:                  vtVincRais(vl_Indice).Vinc5SM = vtVincRais(vl_Indice).Vinc5SM + 1
16870:                  .IdVincAc5SM = 0
16875:                  .IdVinc5SM = 1
16880:              End If
16885:          Else
16890:              vl_Propaganda = oModObj.CR_fGetParamGlobal(8)
16895:              If IsNumeric6(Trim(vl_Propaganda)) Then
16900:                  If oEstCUs.BuscaValorCmpUsr(CType(dsetrat.Fields("ratCodPessoa").Value, Integer), CType(Val(Trim(vl_Propaganda)), Short)) Then
16905:                      If UCase(oEstCUs.VcuString) = "S" Then
16910:                          vl_Ok = False
16915:                          For vl_Indice = 0 To UBound6(vtVincRais, 1)
16920:                              If vtVincRais(vl_Indice).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(vl_Indice).InscrVinc = vtVincDifInscr(vl_IndVinc) Then
16925:                                  vl_Ok = True
16930:                                  Exit For
16935:                              End If
16940:                          Next
16945:                          If vl_Ok = False Then
16950:                              ReDim Preserve vtVincRais(vl_Indice)
16955:                              vtVincRais(vl_Indice).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
16960:                              vtVincRais(vl_Indice).InscrVinc = vtVincDifInscr(vl_IndVinc)
16965:                          End If
16970:                          If vl_Rem > Lim5SM Then
16975:                              vtVincRais(vl_Indice).VincAc5SM = vtVincRais(vl_Indice).VincAc5SM + 1
16980:                              .IdVincAc5SM = 1
16985:                              .IdVinc5SM = 0
16990:                          Else
16995:                              vtVincRais(vl_Indice).Vinc5SM = vtVincRais(vl_Indice).Vinc5SM + 1
17000:                              .IdVincAc5SM = 0
17005:                              .IdVinc5SM = 1
17010:                          End If
17015:                      End If
17020:                  End If
17025:              End If
17030:          End If
17035:          vl_Ret = .BuscaChave()
17040:          .Salva(1)
17045:          If .Retorno <> 0 Then
17050:              GoTo L65
17055:          End If
17060:      End With
17065:      DoEvents6()
17070:      GoTo L60
' Reached once per employee after all of the employee's bonds, so phase 3 progress counts
' RAIS_TRAB rows, not bonds.
L75:
17080:      vl_Cont = vl_Cont + 1
17085:      vl_Ret = CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/4", vl_Cont * vl_Meses)
17090:      dsetrat.MoveNext()
17095:  Loop

        ' NECESSITA VERIFICAR SE SERA GERADA UMA PESSOA NEGATIVA POR FILIAL
17100:  If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
17105:      For vl_Indice = 1 To NroFil
17110:          If vtFilEx(vtFil(vl_Indice)) = 0 Then
17115:              For vl_IndiceAux1 = 1 To NroFil
17120:                  If vtFil(vl_IndiceAux1) = vl_Indice Then
17125:                      Exit For
17130:                  End If
17135:              Next
17140:              If vtPrFil(vl_Indice, 9) = "S" Then
17145:                  With oRais
17150:                      .CodEmpresa = sCodEmp
17155:                      .NroFilial = vtFil(vl_Indice)
17160:                      .CodPessoa = 0
17165:                      .Negativa = 1
17170:                      .CodEmpresaAnt = sCodEmp
17175:                      .NroFilialAnt = vtFil(vl_Indice)
17180:                      .CodVinc = 1
17185:                      .InscrPrinc = CStr(vtFil(vl_Indice))
17190:                      .InscrVinc = String6(14, "0")
17195:                      .CodGRPS = 0
17200:                      .IdVinc5SM = 0
17205:                      .IdVincAc5SM = 0
17210:                      vl_Ret = .BuscaChave()
17215:                      .Salva(1)
17220:                      If .Retorno <> 0 Then
17225:                          GoTo L65
17230:                      End If
17235:                  End With
17240:              End If
17245:          End If
17250:          DoEvents6()
17255:      Next
17260:  Else
17265:      For vl_Indice = 1 To UBound6(tbEmp, 1)
17270:          If vtFilEx(tbFilUni(vl_Indice)) = 0 Then
17275:              For vl_IndiceAux1 = 1 To UBound6(tbEmp, 1)
17280:                  If vtFil(vl_IndiceAux1) = vl_Indice Then
17285:                      Exit For
17290:                  End If
17295:              Next
17300:              If vtPrFil(vl_Indice, 9) = "S" Then
17305:                  With oRais
17310:                      .CodEmpresa = sCodEmp
17315:                      .NroFilial = tbFilUni(vl_Indice)
17320:                      .CodPessoa = 0
17325:                      .Negativa = 1
17330:                      .CodEmpresaAnt = sCodEmp
17335:                      .NroFilialAnt = tbFilUni(vl_Indice)
17340:                      .CodVinc = 1
17345:                      .InscrPrinc = CStr(vtFil(vl_Indice))
17350:                      .InscrVinc = String6(14, "0")
17355:                      .CodGRPS = 0
17360:                      .IdVinc5SM = 0
17365:                      .IdVincAc5SM = 0
17370:                      vl_Ret = .BuscaChave()
17375:                      .Salva(1)
17380:                      If .Retorno <> 0 Then
17385:                          GoTo L65
17390:                      End If
17395:                  End With
17400:                  vtFilEx(tbFilUni(vl_Indice)) = 1
17405:              End If
17410:          End If
17415:          DoEvents6()
17420:      Next
17425:  End If

        '*- Acessa todos os colaboradores registrados
17430:  If chkGlobal.Value = CheckBoxConstants.vbUnchecked Then
17435:      vr_Tp1_Tot = 0
17440:      vr_Tp2_Tot = 0
17445:      vrNrSeq = 0
17450:      vrRegDisq = 0
17455:      vl_NroFilEx = 0
17460:  End If

        '*- Calcula quantidade de registros para a barra de status
17465:  vl_sql = " FROM EMPRESA, FILIAL, RAIS"
17470:  vl_sql = vl_sql & " WHERE empCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "' AND"
17475:  vl_sql = vl_sql & " empCodEmpresa = filCodEmpresa"
17480:  vl_sql = vl_sql & " AND filCodEmpresa = raiCodEmpresa"
17485:  vl_sql = vl_sql & " AND filNroFilial = raiNroFilial"
17490:  vl_Total = 0
17495:  vl_Empresa = "SELECT Count(raiCodPessoa) AS C" & vl_sql
17500:  dsetrai = HSIS.BDConexao.Execute(vl_Empresa, , 0)
17505:  vl_Total = dsetrai.Fields("c").Value

17510:  If vl_Total = 0 Then
17515:      vl_Ret = oErr.CR_Msg(289, 64, "Crítica")
17520:      GoTo L170_2012
17525:  End If

17530:  If vl_Total > 0 Then
17535:      vl_Meses = 100 / vl_Total
17540:      vl_Cont = 0
17545:  End If
17550:  vl_Empresa = "SELECT * " & vl_sql
17555:  vl_Empresa = vl_Empresa & " ORDER BY raiCodEmpresa, raiNroFilial, "
17560:  vl_Empresa = vl_Empresa & " raiInscrVinc, raiPisPasep ASC"
17565:  dsetrai = HSIS.BDConexao.Execute(vl_Empresa, , 0)

17570:  vl_Ret = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "", 0)

17575:  vl_Shell = 0
17580:  iNroPrefixo = -1
17585:  sVincAnt = ""
17590:  filial_ant = 0

17605:  Do While dsetrai.EOF = False
17610:      If vl_Shell = 0 Then
17615:          vl_Shell = 1
17620:          If chkGlobal.Value = CheckBoxConstants.vbChecked Then
17625:              If IdReg0 = 0 Then
17630:                  vl_Func = fGeraReg0()
17635:                  If vl_Func = -1 Then GoTo L65
17640:                  IdReg0 = 1
17645:              End If
17650:          Else
17655:              vl_Func = fGeraReg0()
17660:              If vl_Func = -1 Then GoTo L65
17665:          End If
17670:          vl_Func = fGeraReg1()
17675:          If vl_Func = -1 Then GoTo L65
17680:          filial_ant = dsetrai.Fields("raiNroFilial").Value
17685:          empresa_ant = dsetrai.Fields("raiCodEmpresaAnt").Value
17690:          filial_ant2 = dsetrai.Fields("raiNroFilialAnt").Value
17695:          sVincAnt = dsetrai.Fields("raiInscrVinc").Value
17700:      Else
17705:          If dsetrai.Fields("raiNroFilial").Value <> filial_ant Then
17710:              iNroPrefixo = -1
17715:              vl_Func = fGeraReg1()
17720:              If vl_Func = -1 Then GoTo L65
17725:              filial_ant = dsetrai.Fields("raiNroFilial").Value
17730:              empresa_ant = dsetrai.Fields("raiCodEmpresaAnt").Value
17735:              filial_ant2 = dsetrai.Fields("raiNroFilialAnt").Value
17740:              sVincAnt = dsetrai.Fields("raiInscrVinc").Value
17745:          Else
17750:              If dsetrai.Fields("raiInscrVinc").Value <> sVincAnt Then
17755:                  vl_Func = fGeraReg1()
17760:                  If vl_Func = -1 Then GoTo L65
17765:                  empresa_ant = dsetrai.Fields("raiCodEmpresaAnt").Value
17770:                  filial_ant2 = dsetrai.Fields("raiNroFilialAnt").Value
17775:                  sVincAnt = dsetrai.Fields("raiInscrVinc").Value
17780:              End If
17785:          End If
17790:      End If
17795:      If UltTipo = 2 Then
17800:          If opMgDest(0).Value = False Then
17805:              If vrRegDisq > 4500 Then
17810:                  vl_Func = fGeraReg9()
17815:                  If vl_Func = -1 Then GoTo L65
17820:                  vl_Stck.Push(1) : GoTo L83_2012
' Phase 4 reads RAIS ordered by company, branch, bond inscription and PIS. A type 1 record starts
' at the first row, at every branch change and at every inscription change, and iNroPrefixo is
' reset only on a branch change. A company with no RAIS rows shows message 289 and moves on to the
' next company without writing any header.
L150_2012:
17825:                  If vl_NroFilEx = -1 Then
17830:                      GoTo L65
17835:                  End If
17840:                  vl_Func = fGeraReg0()
17845:                  If vl_Func = -1 Then GoTo L65
17850:                  vl_Func = fGeraReg1()
17855:                  If vl_Func = -1 Then GoTo L65
17860:              End If
17865:          End If
17870:      End If
17875:      If dsetrai.Fields("raiNegativa").Value = 0 Then
17880:          vl_Func = fGeraReg2()
17885:          If vl_Func = -1 Then GoTo L65
17890:      End If
17895:      vl_Cont = vl_Cont + 1
17900:      vl_Ret = CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "Fase 4/4", vl_Cont * vl_Meses)
17905:      dsetrai.MoveNext()
17910:      DoEvents6()
17915:  Loop

        '*- Encerra Empresa
L170_2012:
17925:  If chkGlobal.Value = CheckBoxConstants.vbChecked Then
17930:      GoTo L30_2012
17935:  End If

        '*- Geracao do Registro Tipo 9 (Fixo)
L180_2012:
17945:  vl_Func = fGeraReg9()
17950:  If vl_Func = -1 Then
            'ARQUIVO RAIS REJEITADO
        Else
            'ARQUIVO RAIS OK
17955:  End If
' Single exit for a normal end and for every stop. It resets progress, closes the output file only
' when vl_Indice2 = -1, and restores the cursor. The result of the final fGeraReg9 does not change
' this path. Rows already saved stay in RAIS_TRAB and RAIS.
L65:
17960:  CR77Lib.CR_sResetProgresso()
17965:  Me.Refresh()
17970:  If vl_Indice2 = -1 Then FileClose6(ArqMagto)
17975:  Me.MousePointer = MousePointerConstants.vbDefault
17980:  Exit Sub

' Error 32755 returns at once, restoring only the cursor.
L73:
17990:  If Err.Number = 32755 Then Me.MousePointer = MousePointerConstants.vbDefault : Exit Sub
17995:  If vl_Indice4 > 1 Then
18000:      If Err.Number = 71 Then
18005:          MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl()))
18010:          GoTo L65
18015:      End If
18020:      If Err.Number = 76 Then
18025:          MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl()))
18030:          GoTo L65
18035:      End If
18040:  Else
18045:      If Err.Number = 71 Then
18050:          MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl()))
18055:          Resume L25_2012
18060:      End If
18065:      If Err.Number = 76 Then
18070:          MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl()))
18075:          Resume L25_2012
18080:      End If
18085:  End If

        '*- Trata Erros -*
18090:  vl_Ret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Rotina Principal  Ln.: " & CStr(Erl()))
18095:  Select Case vl_Ret
            ' Retries the statement that raised the error.
            Case 4
                ' If the retried statement fails again, control comes back to L73 and
                ' CR_TrataErros is asked again. The repeat therefore ends only when the statement
                ' succeeds or the handler returns a value other than 4. Errors 71 and 76 never get
                ' here: L73 handles them first, either by restarting at the file dialog or by
                ' stopping at L65.
                Resume
            ' Skips the statement that raised the error, so whatever it was to assign keeps its
            ' earlier value.
            Case 5
                ' Execution continues in the same phase, with the same output file, recordsets and
                ' counters as before the error. For example, a skipped MoveNext leaves the
                ' recordset on the current row, and a skipped progress call only delays the bar
                ' until the next row.
                Resume Next
18100:  End Select
18105:  CR77Lib.CR_sResetProgresso()
18110:  Resume L65
18115:  Resume

' File change, entered only through the stack push in phase 4. It closes the current file and,
' under opMgDest(2), asks for another disk. Cancel sets vl_NroFilEx to -1 and skips the opening,
' which the caller then treats as a stop.
L83_2012:
18125:  If vl_Indice2 = -1 Then FileClose6(ArqMagto)
18130:  vl_Indice2 = 0
        '*- Apresenta mensagem para colocar outro disquete
18135:  If opMgDest(2).Value = True Then
18140:      vl_Ret = MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
18145:      If vl_Ret = MsgBoxResult.Cancel Then
18150:          vl_NroFilEx = -1
18155:          GoTo L85_2012
18160:      Else
18165:          vl_NroFilEx = 0
18170:      End If
18175:  Else
18180:      vl_NroFilEx = 0
18185:  End If
18190:  vl_Indice4 = vl_Indice4 + 1
18195:  If opMgDest(1).Value = True Then
18200:      vl_PathArquivo = Mid(vl_PathArquivo, 1, Len6(vl_PathArquivo) - 3)
18205:      vl_PathArquivo = vl_PathArquivo & Format6(vl_Indice4, "000")
18210:  End If
18215:  ArqMagto = FreeFile6(0)
18220:  FileOpen6(ArqMagto, vl_PathArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
18225:  vl_Indice2 = -1
18230:  vrRegDisq = 0
' Return point of the file change. It is also reached after Cancel, so the caller always gets to
' check vl_NroFilEx.
L85_2012:
        ' Arriving here without a pushed caller raises error 3, which the L73 handler takes,
        ' instead of jumping to an arbitrary point.
        If vl_Stck.Count = 0 Then Err.Raise(3)
        ' Pop removes the number that the caller pushed before jumping to L83_2012, so each file
        ' change leaves the stack as it found it. In phase 4, one push of 1 followed by this pop
        ' brings Count back to 0. A later file change in the same run then pushes again, and the
        ' stack never grows across rows.
        Select Case vl_Stck.Pop()
            ' Every value pushed before the jump needs a Case here. A popped value without one
            ' falls out of the Select and reaches End Sub without passing through L65, so progress
            ' is not reset, the file opened by L83_2012 is not closed and the cursor stays as an
            ' hourglass.
            Case 1
                ' Back into the phase 4 loop, to write the headers of the new file before the
                ' current row.
                GoTo L150_2012
        End Select
    End Sub

End Class
