' Validates the generation form, asks for an output file and writes the DIRF text file company by
' company, then opens an occurrence report when one was flagged. For each company, four passes
' (individuals, legal entities, external individuals, external legal entities) fill the per-month
' grid vtDirf for every record and hand it to fGrvDirfCol or fGrvDirfExt, after seeding form-level
' fields such as filialAnt, codRetAnt and codPesAnt from the pass's first row. The stored
' declaration rows are then read through oDrf and written as header, retention-code, summary and
' branch-closing records, split into numbered volumes when asked. Health-plan records can follow.
' Helpers report failure as -1 (or the text "-1" for the CNPJ lookups), which sends control to
' L14, where the progress bar is reset and the open file is closed.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Imports CR_URLCheck
Imports CRCalUnv80
Imports CRCustom80
Imports CRCfgMgr80
Imports CRSegMgr80
Imports CRCnxMgr80
Imports CREmpMgr80
Imports CRAudit80
Imports CRToolBar80
Imports CRPLst80
Imports CRLib80
Imports CRErro80
Imports CRRelMgr80
Imports CRLgnMgr80
Imports CRLibFAD80

Partial Friend Class f76Dirf2018ES
	Inherits VBLibrary.VB6Form
	
	Private Sub cmdGera_Click() Handles cmdGera.Click
		
		Dim PilhaDisq As New Stack(Of Integer)
		Dim ArqSaida As String
		' ArqDisq is -1 only while the output file is open; L14 and the error handler close
		' ArqMagto only in that state, so a failed open is never closed.
		Dim ArqDisq As Short
		Dim prCancel As Short
		' nrDisq counts output volumes from 1; the error handler uses it to decide whether a drive
		' error may restart at the save dialog or must end generation.
		Dim nrDisq As Short
		Dim P_Result As Short
		' baa is reused throughout: loop index, position of "-" in the phone and fax, position of
		' the next comma in sListaEmp, and the row of vtDirf a value lands in.
		Dim baa As Short
		Dim nroregs As Integer
		' Share of the progress bar per record, 100 divided by the row count of the current pass:
		' 400 rows give 0.25 per row.
		Dim vr_prog_linhas As Single
		' iFlag receives helper results; every check treats -1 as failure and goes to L14.
		Dim iFlag As Short
		Dim aux_col As Short
		Dim Deducao_n2 As Double
		Dim iGrupRub As Short
		Dim unid_grav As String
		Dim Deducao_n3 As Double
		' Month of the previous external-beneficiary detail row, used to reset Deducao_n2 when the
		' month changes.
		Dim aux_baas_ben As Short
		Dim iQuebra As Short
		Dim wind_prog_itens As Integer
		Dim login_cpf As String
		Dim ProcSQL As String
		Dim nValorCpo As Double
		Dim aux_montcnpj As String
		Dim aux_montcpf As String
		Dim aux_conta As Short
		Dim aux_idade As Short
		Dim CPFBenef As String
		Dim DataNascBenef As Object
		Dim aux_flag As Boolean
		Dim NomeDep As String
		Dim Texto As String

        ' Any runtime error from here on goes to L16. Depending on the error it resumes at L3,
        ' retries the statement, skips it, or ends at L14.
        On Error GoTo L16

		' Val returns 0 for empty or non-numeric text, so such a year falls below 2010 and is
		' rejected. The tab is switched before SetFocus so that the field is visible when it gets
		' focus.
		If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            P_Result = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 0
			txeAnoRef.SetFocus()
			Exit Sub
		End If
		
		' With opGrupo(1) selected, a group denomination is mandatory. Focus goes to the list
		' button cmdPLst(4) rather than to the text box.
		If opGrupo(1).Value Then
			If Trim(txDenomGrupo.Text) = "" Then
                P_Result = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 2
				cmdPLst(4).SetFocus()
				Exit Sub
			End If
		End If
		
		' opGrupo(0) fixes the grouping code at 7; otherwise vrCodGrupo keeps the value it already
		' has. Every GRUPAMENTO_RUBRICA query below filters on it.
		If opGrupo(0).Value = True Then 'Produtiva
			vrCodGrupo = 7
		End If
		
		' The death date is optional, but when filled it must parse as a date.
		If Trim(CRBiblioteca.GetTextBoxValue(txeDtObito)) <> "" Then
			If Not VB6Methods.IsDate6(txeDtObito.FormattedText) Then
                P_Result = CR77Lib.oErr.CR_Msg(22, 16, "Crítica")
				SSTab1.Tab = 1
				txeDtObito.SetFocus()
				Exit Sub
			End If
		End If
		
		' This CPF is optional. When filled, a length other than 11 or a failed check digit raises
		' a confirmation. Only a reply of 6 lets generation go on with the value as typed; any
		' other reply returns to the field.
		login_cpf = CRBiblioteca.GetTextBoxValue(txeCPfInvent)
		If Trim(login_cpf) <> "" Then
			If VB6Methods.Len6(login_cpf) = 11 Then
				If Not oLib.CR_fCalcDgCPF(login_cpf) Then
					If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
						SSTab1.Tab = 1
						txeCPfInvent.SetFocus()
						Exit Sub
					End If
				End If
			Else
				If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
					SSTab1.Tab = 1
					txeCPfInvent.SetFocus()
					Exit Sub
				End If
			End If
		End If
		
		If Trim(txNomeResp.Text) = "" Then 
            P_Result = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
			SSTab1.Tab = 3
			txNomeResp.SetFocus()
			Exit Sub
		End If
		
		' Unlike the previous CPF, this one is checked even when empty. An empty field fails the
		' length test and needs the same confirmation to continue.
		login_cpf = CRBiblioteca.GetTextBoxValue(txeCPF)
		If VB6Methods.Len6(login_cpf) = 11 Then
			If Not oLib.CR_fCalcDgCPF(login_cpf) Then
				If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
					SSTab1.Tab = 3
					txeCPF.SetFocus()
					Exit Sub
				End If
			End If
		Else
			If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
				SSTab1.Tab = 3
				txeCPF.SetFocus()
				Exit Sub
			End If
		End If
		' The phone must be written as prefix-number with both parts numeric. For "11-5555", baa
		' is 3, the prefix is Mid(1, 2) = "11" and the number is everything after the dash,
		' "5555". Without a dash, message 374 is shown.
		baa = InStr(txTel.Text, "-")
		
		If baa = 0 Then 
            P_Result = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
			SSTab1.Tab = 3
			txTel.SetFocus()
			Exit Sub
		End If
		If Not VB6Methods.IsNumeric6(Mid(txTel.Text, 1, baa - 1)) Then 
            P_Result = CR77Lib.oErr.CR_Msg(374, 16, "DIRf")
			SSTab1.Tab = 3
			txTel.SetFocus()
			Exit Sub
		End If
		If Not VB6Methods.IsNumeric6(Mid(txTel.Text, baa + 1, VB6Methods.Len6(txTel.Text))) Then 
            P_Result = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
			txTel.SetFocus()
			Exit Sub
		End If
		' Passing the whole text length as the Mid count takes the rest of the string, so the two
		' validated parts go to dddTelefResp and nroTelefResp.
		dddTelefResp = Mid(txTel.Text, 1, baa - 1)
		nroTelefResp = Mid(txTel.Text, baa + 1, VB6Methods.Len6(txTel.Text))
		
		' The extension is optional but must be numeric when present.
		If Trim(txRamalResp.Text) <> "" Then
			If Not VB6Methods.IsNumeric6(Trim(txRamalResp.Text)) Then 
                P_Result = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 3
				txRamalResp.SetFocus()
				Exit Sub
			End If
		End If
		
		' An empty fax clears nrofaxResp. Otherwise the same prefix-number layout is validated,
		' but only the part after the dash is stored.
		If Trim(txFax.Text) = "" Then 
			nrofaxResp = ""
		Else 
			baa = InStr(txFax.Text, "-")
			If baa = 0 Then 
                P_Result = CR77Lib.oErr.CR_Msg(375, 16, "DIRF")
				SSTab1.Tab = 3
				txFax.SetFocus()
				Exit Sub
			End If
			If Not VB6Methods.IsNumeric6(Mid(txFax.Text, 1, baa - 1)) Then 
                P_Result = CR77Lib.oErr.CR_Msg(375, 16, "RAIS")
				SSTab1.Tab = 3
				txFax.SetFocus()
				Exit Sub
			End If
			If Not VB6Methods.IsNumeric6(Mid(txFax.Text, baa + 1, VB6Methods.Len6(txFax.Text))) Then 
                P_Result = CR77Lib.oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
			nrofaxResp = Mid(txFax.Text, baa + 1, VB6Methods.Len6(txFax.Text))
		End If
		
		' When opSitDecl(0) is not selected, the event date on tab 4 must be a valid date.
		If (opSitDecl(0).Value = False) Then
			If Not VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                P_Result = CR77Lib.oErr.CR_Msg(22, 16, "Crítica")
				SSTab1.Tab = 4
				txeDataEvento.SetFocus()
				Exit Sub
			End If
		End If
		
        ' Same rule as txeCPF, for the CPF on tab 4: an empty value also needs the confirmation
        ' before generation goes on.
        login_cpf = CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
		If VB6Methods.Len6(login_cpf) = 11 Then
			If Not oLib.CR_fCalcDgCPF(login_cpf) Then
				If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
					SSTab1.Tab = 4
					txeCpfRespEst.SetFocus()
					Exit Sub
				End If
			End If
		Else
			If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
				SSTab1.Tab = 4
				txeCpfRespEst.SetFocus()
				Exit Sub
			End If
		End If
		
        ' Both values on tab 0 must be numeric before anything is opened or deleted.
        If Not VB6Methods.IsNumeric6(txVal.Text) Then
            P_Result = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            P_Result = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If

        ' A non-numeric txNRegistros becomes 0. That disables the monitoring message boxes in the
        ' health-plan pass, which fire only for a threshold above 0.
        If Not VB6Methods.IsNumeric6(txNRegistros.Text) Then
            txNRegistros.Text = 0
        End If

1:
        ' With the abono treatment checked, the user must confirm the choice. Any answer other
        ' than Yes returns to tab 1 without generating.
        If chkTratamAbono.Value = 1 Then

            Texto = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            Texto = Texto & " limites e exigências estabelecidos para declaração na DIRF."
            Texto = Texto & " Você confirma a escolha?"

            If VB6Methods.MsgBox6(Texto, MsgBoxStyle.YesNo, "Abono Pecuniário") <> MsgBoxResult.Yes Then
                SSTab1.Tab = 1
                Exit Sub
            End If

        End If

        'Rotina para pegar o subgrupo 508 "Outros Rendimentos Isentos"
		SSTab1.Tab = 0
        ' Subgroup 508 of the current grouping must exist, even with no rubrics, or generation
        ' stops here. sExSG108 receives the name of subgroup 108; an empty name later stops
        ' Deducao_n3 from being derived from the dependent count.
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)
		If Trim(sDenomOutrRend) = "" Then 
            VB6Methods.MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", MsgBoxStyle.Critical, "Geração DIRF")
			Exit Sub
		End If
		
        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)

        ' In all-companies mode the restriction list gets a trailing comma, so the loop at L4
        ' finds a comma after the last code: "001,002" becomes "001,002,".
        If chkGlobal.Value = 1 Then
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, crEnumTipoRestricao.cr0RestricaoEmpresa)
            sListaEmp = sListaEmp & ","
        End If
		
2:
' Drive errors on the first volume resume here, after the file is closed, so the user can choose
' the file again.
L3:
		ArqDisq = 0
		
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = ""
        ' With CancelError set, cancelling the dialog raises an error instead of returning. The
        ' handler recognises it as 32755 and only restores the cursor.
        oCmDialog.CancelError = True
        ' Action 2 shows the Save As dialog; DoEvents6 and Refresh repaint the form once it
        ' closes.
        oCmDialog.Action = 2
        VB6Methods.DoEvents6()
        Me.Refresh()

		ArqSaida = oCmDialog.FileName
		' unid_grav is the first character of the chosen path, used as the drive letter.
		' opMgDest(0) and opMgDest(1) refuse drives A and B, and opMgDest(2) requires one of them;
		' either mismatch ends with message 279.
		unid_grav = Microsoft.VisualBasic.Left(ArqSaida, 1)
		
        If opMgDest(0).Value = True Or opMgDest(1).Value = True Then
            If unid_grav = "A" Or unid_grav = "B" Then
                P_Result = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If
        If opMgDest(2).Value = True Then
            If Not (unid_grav = "A" Or unid_grav = "B") Then
                P_Result = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

3:
        ' An empty file name ends generation before any file is opened or table cleared.
        If ArqSaida = "" Then Exit Sub
		
        ' Split output starts with a ".001" volume; nrDisq counts the volumes.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            ArqSaida = ArqSaida & ".001"
        End If
		nrDisq = 1
        ' ArqMagto is a form-level file number; it stays open across all companies and volumes
        ' until L14 closes it.
        ArqMagto = VB6FileMethods.FreeFile6(0)
		
		VB6FileMethods.FileOpen6(ArqMagto, ArqSaida, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 1000)
		
		' Marked open only after FileOpen6 returns, so the cleanup never closes a file that failed
		' to open.
		ArqDisq = -1
		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
		
4:
		' fCargaDedDep must succeed before anything is processed. On -1 the whole block below is
		' skipped and control falls through to L14.
		iFlag = fCargaDedDep()
		If iFlag <> -1 Then
5:
			' DIRF UNIFICADO
			If chkProcUnif.Value = System.Windows.Forms.CheckState.Checked Then
				' In unified mode each query below filters on every company code in
				' tbEmpUnif(1..UBound) instead of on sCodEmp alone. A -1 from fMontaProcUnif
				' abandons generation.
				iFlag = fMontaProcUnif()
				If iFlag = -1 Then GoTo L14
			End If
			
6:
            'Inicializar arquivos de ocorrencia / consolidacao
            If (chkGlobal.Value = 1) Then

                ' In all-companies mode the occurrence, declaration and detail tables are emptied
                ' once for everyone before the loop. Single-company mode deletes only the current
                ' company's rows, inside the loop.
                With oDrfOcor
                    .ExcluiGeral()
                End With
                With oDrf
                    .ExcluiGeral()
                End With
                With oDrfDet
                    .ExcluiGeral()
                End With

            End If

			' These counters are reset only once here. In all-companies mode vrRegDisq and vrNrSeq
			' carry over from one company to the next. Single-company mode resets them again
			' before writing its records.
			iIndEmp = 0
			iNrEmpProc = 0
			lgOcorr = 0
			vrRegDisq = 0
			prCancel = 0
			vrNrSeq = 0
			
7:
L4:
            ' Head of the company loop. With "001,002," the first pass finds the comma at 4, takes
            ' "001" and moves iIndEmp to 4. The second finds 8 and takes "002". The third starts
            ' at 9, finds no comma and jumps to L11. In single-company mode the logged company is
            ' used and L4 is passed once.
            If chkGlobal.Value = 1 Then
				iIndEmp = iIndEmp + 1
				baa = InStr(iIndEmp, sListaEmp, ",")
				If baa = 0 Then GoTo L11
				sCodEmp = Mid(sListaEmp, iIndEmp, baa - iIndEmp)
				iNrEmpProc = iNrEmpProc + 1
				iIndEmp = baa
			Else
				iNrEmpProc = iNrEmpProc + 1
                sCodEmp = CR77LibLogin.HSIS.CodEmpresa
			End If
			
8:
            P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
			
            'Pesquisa Parametros de Pessoa Juridica
            iFlag = fPesqPrDirfEmp()
            If iFlag = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo L14
            End If

9:
            'Pesquisa Parametros da Filial
            iFlag = fPesqPrDirfFil()
            If iFlag = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo L14
            End If
            
10:
            'Apaga ocorrencias da empresa
            If (chkGlobal.Value = 0) Then
                With oDrfOcor
                    .CodEmpresa = sCodEmp
                    .Exclui()
                End With
                
                With oDrf
                    .CodEmpresa = sCodEmp
                    .Exclui(0)
                End With
                With oDrfDet
                    .CodEmpresa = sCodEmp
                    .Exclui(0)
                End With
                lgOcorr = 0
            End If

11:
            ' Pass 1, individuals. It reads payroll headers whose person type has a retention code
            ' and tppTipoFisJur 1, whose contract started by DtFinal, and whose payment date lies
            ' between dtInicio and DtFinal. Payroll types with tflESTpFolhaESocial equal to 5 are
            ' left out. Under custom ID CST0071 a fixed list of secondary payroll types is
            ' excluded as well.
            Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
            Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
            If chkProcUnif.Value = System.Windows.Forms.CheckState.Unchecked Then
                Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
            Else
                ' Builds "WHERE (fihCodEmpresa = 'a' OR fihCodEmpresa = 'b')" from tbEmpUnif. The
                ' closing parenthesis keeps the OR group apart from the ANDs appended next.
                For baa = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    If baa = 1 Then
                        Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(baa) & "'"
                    Else
                        Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(baa) & "'"
                    End If
                Next
                Sql = Sql & ")"
            End If
            Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
            Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
            Sql = Sql & " AND tflCodEmpresa = '" & P_EmpTpFolha & "'"
            Sql = Sql & " AND (tflESTpFolhaESocial Is Null "
            Sql = Sql & " OR  (tflESTpFolhaESocial Is Not Null AND tflESTpFolhaESocial <> 5))"
            Sql = Sql & " AND tppCodRetencao is Not Null"
            Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pfiCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
            Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
            Sql = Sql & " AND tppTipoFisJur = 1"
            Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
            If CR77LibLogin.HSIS.CustomID = "CST0071" Then
                Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
            End If
        
			nroregs = 0
			' The count shares the FROM/WHERE text in Sql with the data query, so the progress
			' scale matches the rows read next. A count of 0 skips straight to the legal-entity
			' pass.
			ProcSQL = "SELECT Count(*) AS C" & Sql
            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)
12:
            If Not dsethea.EOF Then
                ' Concatenating with "0" makes a null count read as 0. A count of 57 becomes
                ' "057", which the assignment converts to 57.
                nroregs = 0 & dsethea.Fields("c").Value
            End If
            If nroregs = 0 Then
                GoTo Proc_Depend
            End If

13:
            vr_prog_linhas = 100 / nroregs
            wind_prog_itens = 0

            ProcSQL = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
            ProcSQL = ProcSQL & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
            ProcSQL = ProcSQL & " PESSOA_FISICA.pfiCPFNumeroDigito"
            ProcSQL = ProcSQL & Sql
            ' This ordering keeps each person's payments together, grouped by company, retention
            ' code and CPF and sorted by payment date, so fGrvDirfCol receives one person's
            ' headers in a row.
            ProcSQL = ProcSQL & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
            ProcSQL = ProcSQL & " fihCodPessoa, fihDataPagto ASC"
            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)

14:
            P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

15:
            ' With opRegRec(0) the stored branch number is used; otherwise it is translated
            ' through vtRegRec.
            If (opRegRec(0).Value) Then
                ' Regulamentar
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                ' Recuperacao
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If

16:
            ' The previous-row fields are seeded from the first row, which exists because the
            ' count was not zero. The loop below does not change them itself.
            filialAnt = filialAtu
            codRetAnt = dsethea.Fields("tppCodRetencao").Value
            codPesAnt = dsethea.Fields("fihCodPessoa").Value
            nomeAnt = dsethea.Fields("mteNomeExtenso").Value
            matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If

            identifAtu = identifAnt

            ' vtDirfGlo (14 by 260) and the INSS table are cleared at the start of each pass, so
            ' nothing carries over from the previous pass or company.
            For baa = 1 To 14
                For aux_col = 1 To 260
                    vtDirfGlo(baa, aux_col) = 0
                Next aux_col
            Next baa
            For baa = 1 To 12
                vtDedINSS(1, baa) = 0
                vtDedINSS(2, baa) = 0
            Next baa
            DedTotINSS = 0
            DedParcINSS = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0

            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

17:
            While dsethea.EOF <> True
                ' A header without CPF is logged through fGravaOccor(1) and skipped, but it still
                ' advances the progress bar.
                If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    'Gerar ocorrencia e processar o proximo registro
                    iFlag = fGravaOccor(1)
                    If iFlag = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo L14
                    End If
                    GoTo Proximo_Reg_Fixos
                End If
18:
                ' With opSitEst(3), headers from branches marked "N" in vtSitEst are skipped.
                If opSitEst(3).Value = True Then
                    If (vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N") Then
                        GoTo Proximo_Reg_Fixos
                    End If
                End If

19:
                ' Sums this one header's detail amounts by subgroup, each scaled by
                ' grrFatorMultipl / grrFatorDivisao: 1000 with factors 1 and 2 adds 500. Database
                ' class 4 casts the amount to double first. Ascending order puts the 1xx subgroups
                ' before the grid values.
                Sql = "SELECT grrCodSubGrupo,"
                If CR77LibLogin.HSIS.BDClasse = 4 Then
                    Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
                Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
                Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
                Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
                Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
                Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
                Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
                Sql = Sql & " GROUP BY grrCodSubGrupo"
                Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
                dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

                ' vtDirf is rebuilt for each header. Rows 1 to 12 are months, row 13 gathers
                ' 13th-salary values, and there are 260 columns.
                For baa = 1 To 13
                    For aux_col = 1 To 260
                        vtDirf(baa, aux_col) = 0
                    Next aux_col
                Next baa

                ' These values hold per header, so fGrvDirfCol only ever sees the amounts of the
                ' current header.
                Deducao_n2 = 0
                Deducao_n3 = 0
                DedTotINSS = 0
                DedParcINSS = 0

                RendSal = 0
                RendFer = 0
                RendPL = 0

20:
                ' Processar Relacao de Bases do Funcionario / Condomino / Socio
                While dsetdet.EOF <> True
                    nValorCpo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    ' Subgroups 101 to 108 fill scalars. 101 and 108 are the two deductions and
                    ' 102 and 103 the INSS amounts. 104 to 106 are incomes with negatives clamped
                    ' to 0, and 106 counts only before reference year 2013. Any other code is
                    ' split into its hundreds digit and its last two digits.
                    If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                        Deducao_n2 = nValorCpo
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                        DedTotINSS = nValorCpo
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                        DedParcINSS = nValorCpo
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                        RendSal = If(nValorCpo > 0, nValorCpo, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                        RendFer = If(nValorCpo > 0, nValorCpo, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                        If Val(txeAnoRef.Text) < 2013 Then
                            RendPL = If(nValorCpo > 0, nValorCpo, 0)
                        Else
                            RendPL = 0
                        End If
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                        Deducao_n3 = nValorCpo

                    Else
                        ' Subgroup 215 paid in March gives iGrupRub 2 and aux_col 15, so the value
                        ' goes to vtDirf(3, 15). 3xx codes go to row 13 and 5xx codes to column
                        ' aux_col + 20 (505 to 25). 4xx codes outside 451 to 480 go to aux_col +
                        ' 30 (404 to 34).
                        baa = Month(dsethea.Fields("fihDataPagto").Value)
                        aux_col = Microsoft.VisualBasic.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                        iGrupRub = Microsoft.VisualBasic.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)

                        If iGrupRub = 2 Then
                            vtDirf(baa, aux_col) = nValorCpo
                        ElseIf iGrupRub = 3 Then ' 13oSALAR
                            vtDirf(13, aux_col) = nValorCpo
                        ElseIf iGrupRub = 4 Then

                            ' Subgroups 451 to 480 map to columns 131 to 160. The listed codes go
                            ' to row 13, one column to the left: 452 gives 52 − 1 − 50 + 130 =
                            ' 131, the same column that 451 fills in the payment-month row.
                            If dsetdet.Fields("grrCodSubGrupo").Value >= 451 And dsetdet.Fields("grrCodSubGrupo").Value <= 480 Then
                                Select Case (dsetdet.Fields("grrCodSubGrupo").Value)
                                    Case 452, 455, 458, 461, 464, 467, 470, 473, 476, 479
                                        vtDirf(13, aux_col - 1 - 50 + 130) = nValorCpo
                                    Case Else
                                        vtDirf(baa, aux_col - 50 + 130) = nValorCpo
                                End Select
                            Else
                                vtDirf(baa, aux_col + 30) = nValorCpo
                            End If

                        ElseIf iGrupRub = 5 Then
                            vtDirf(baa, aux_col + 20) = nValorCpo
                        End If

                    End If

21:
                    dsetdet.MoveNext()
                End While

22:
                ' When only 1xx subgroups were read, baa still holds 14 from the clearing loop. It
                ' is therefore set to the payment month again before the rows are indexed.
                baa = Month(dsethea.Fields("fihDataPagto").Value)

23:
                ' For payroll type 4, columns 1 to 3 and 5 to 7 of the month row are added into
                ' row 13 and then zeroed, and the income scalars are cleared. Column 4 is left for
                ' the deduction step below.
                If dsethea.Fields("tflTipoFolha").Value = 4 Then
                    vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(baa, 1)
                    vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(baa, 2)
                    vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(baa, 3)
                    vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(baa, 5)
                    vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(baa, 6)
                    vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(baa, 7)
                    vtDirf(baa, 1) = 0
                    vtDirf(baa, 2) = 0
                    vtDirf(baa, 3) = 0
                    vtDirf(baa, 5) = 0
                    vtDirf(baa, 6) = 0
                    vtDirf(baa, 7) = 0
                    RendSal = 0
                    RendFer = 0
                    RendPL = 0
                End If

24:
                ' Without a 101 subgroup but with IRRF dependents, the deduction is the dependent
                ' count times vtDedDep for the payment month: 2 dependents at 100 give 200.
                ' Deducao_n3 follows the same rule only when subgroup 108 exists.
                If (Deducao_n2 = 0) And (dsethea.Fields("fihDepIRRF").Value <> 0) Then
                    Deducao_n2 = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
                End If

                If ((Deducao_n3 = 0) And (dsethea.Fields("fihDepIRRF").Value <> 0) And (Trim(sExSG108) <> "")) Then
                    Deducao_n3 = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
                End If

25:
                ' Deductions go only where there is a positive base: column 4 of the month row and
                ' of row 13 when their column 1 is above 0, and column 34 when column 31 is above
                ' 0.
                If (vtDirf(baa, 1) > 0) Then
                    vtDirf(baa, 4) = Deducao_n2
                End If

                If (vtDirf(13, 1) > 0) Then
                    vtDirf(13, 4) = Deducao_n2
                End If

                If (vtDirf(baa, 31) > 0) Then
                    vtDirf(baa, 34) = Deducao_n3
                End If

26:
                ' fGrvDirfCol(0, 1) receives the grid of each processed header. After the last row
                ' it is called once more with (1, 1); both return -1 on failure.
                iFlag = fGrvDirfCol(0, 1)
                If iFlag = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo L14
                End If

' Skipped headers also jump here, so progress advances for every counted row and reaches 100 at
' the end of the pass.
Proximo_Reg_Fixos:
                wind_prog_itens = wind_prog_itens + 1
                P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/6", wind_prog_itens * vr_prog_linhas)

27:
                dsethea.MoveNext()
            End While

            iFlag = fGrvDirfCol(1, 1)
            If (iFlag = -1) Then
                CR77Lib.CR_sResetProgresso()
                GoTo L14
            End If

' Pass 2, legal entities. It uses the same filters with tppTipoFisJur 2 and takes the CNPJ from
' PESSOA_JURIDICA. TIPOFOLHA is not joined, so no payroll-type filter applies. An empty result
' jumps to the external passes at L24.
Proc_Depend:
            Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
            Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
            If chkProcUnif.Value = System.Windows.Forms.CheckState.Unchecked Then
                Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
            Else
                For baa = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    If (baa = 1) Then
                        Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(baa) & "'"
                    Else
                        Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(baa) & "'"
                    End If
                Next
                Sql = Sql & ")"
            End If
            Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
            Sql = Sql & " AND tppCodRetencao is Not Null"
            Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pjuCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
            Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
            Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
            Sql = Sql & " AND tppTipoFisJur = 2"
            Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
            If CR77LibLogin.HSIS.CustomID = "CST0071" Then
                Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
            End If

            nroregs = 0
            ProcSQL = "SELECT Count(*) AS C" & Sql
            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)
            If Not dsethea.EOF Then nroregs = 0 & dsethea.Fields("c").Value
            If nroregs = 0 Then
                GoTo L24
            End If
            vr_prog_linhas = 100 / nroregs
            wind_prog_itens = 0

            ProcSQL = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
            ProcSQL = ProcSQL & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
            ProcSQL = ProcSQL & " PESSOA_JURIDICA.pjuCGCCompleto"
            ProcSQL = ProcSQL & Sql
            ProcSQL = ProcSQL & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
            ProcSQL = ProcSQL & " fihCodPessoa, fihDataPagto ASC"
            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)

            P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            If opRegRec(0).Value Then
                ' Regulamentar
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                ' Recuperacao
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If

            filialAnt = filialAtu
            codRetAnt = dsethea.Fields("tppCodRetencao").Value
            codPesAnt = dsethea.Fields("fihCodPessoa").Value
            nomeAnt = dsethea.Fields("mteNomeExtenso").Value
            matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
            ' Rows without a CNPJ get an empty identifier here and are logged as occurrences in
            ' the loop below.
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pjuCGCCompleto").Value
            End If

            identifAtu = identifAnt

            For baa = 1 To 14
                For aux_col = 1 To 260
                    vtDirfGlo(baa, aux_col) = 0
                Next aux_col
            Next baa

            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

            While dsethea.EOF <> True
                ' A header without CNPJ is logged through fGravaOccor(1) and skipped, like a
                ' header without CPF in pass 1.
                If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                    'Gerar ocorrencia e processar o proximo registro
                    iFlag = fGravaOccor(1)
                    If iFlag = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo L14
                    End If
                    GoTo L22
                End If

                If opSitEst(3).Value = True Then
                    If (vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N") Then
                        GoTo L22
                    End If
                End If

                Sql = "SELECT grrCodSubGrupo,"
                If CR77LibLogin.HSIS.BDClasse = 4 Then
                    Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
                Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
                Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
                Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
                Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
                Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
                Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
                Sql = Sql & " GROUP BY grrCodSubGrupo"
                Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
                dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

                ' Here, unlike pass 1, no 1xx or 3xx subgroup and no deduction is handled. Of the
                ' 2xx range only 201 and 203 are kept, while 4xx and 5xx use the same column
                ' offsets.
                For baa = 1 To 13
                    For aux_col = 1 To 260
                        vtDirf(baa, aux_col) = 0
                    Next aux_col
                Next baa

                While dsetdet.EOF <> True

                    nValorCpo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    baa = Month(dsethea.Fields("fihDataPagto").Value)

                    aux_col = Microsoft.VisualBasic.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                    iGrupRub = Microsoft.VisualBasic.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)

                    If iGrupRub = 2 Then
                        ' aux_col is numeric, so the "01" taken from subgroup 201 compares equal
                        ' to 1.
                        If (aux_col = 1) Then
                            vtDirf(baa, aux_col) = nValorCpo
                        ElseIf (aux_col = 3) Then
                            vtDirf(baa, aux_col) = nValorCpo
                        End If

                    ElseIf iGrupRub = 4 Then
                        vtDirf(baa, aux_col + 30) = nValorCpo
                    ElseIf iGrupRub = 5 Then
                        vtDirf(baa, aux_col + 20) = nValorCpo
                    End If

                    dsetdet.MoveNext()

                End While

                ' Legal-entity grids go to fGrvDirfCol with 2 as the second argument, once per
                ' header and once more with (1, 2) after the loop.
                iFlag = fGrvDirfCol(0, 2)
                If iFlag = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo L14
                End If

L22:
                wind_prog_itens = wind_prog_itens + 1
                P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/6", wind_prog_itens * vr_prog_linhas)

                dsethea.MoveNext()
            End While

            iFlag = fGrvDirfCol(1, 2)
            If iFlag = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo L14
            End If

' Pass 3, external individual beneficiaries, read from BENEF_EXT_HEADER for the reference year
' with behTipoPessoa 1. An empty result jumps to L32.
L24:
            ' * Inicio Beneficiarios Externos
            Sql = " FROM BENEF_EXT_HEADER"
            If chkProcUnif.Value = System.Windows.Forms.CheckState.Unchecked Then
                Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
            Else
                For baa = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    If baa = 1 Then
                        Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(baa) & "'"
                    Else
                        Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(baa) & "'"
                    End If
                Next
                Sql = Sql & ")"
            End If

            Sql = Sql & " AND behAnoRef = " & CStr(Val(CRBiblioteca.GetTextBoxValue(txeAnoRef)))
            Sql = Sql & " AND behTipoPessoa = 1"

            nroregs = 0
            ProcSQL = "SELECT Count(*) AS C" & Sql

            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)

            If Not dsethea.EOF Then
                nroregs = 0 & dsethea.Fields("c").Value
            End If

            If nroregs = 0 Then
                GoTo L32
            End If

            vr_prog_linhas = 100 / nroregs
            wind_prog_itens = 0

            ProcSQL = "SELECT * "
            ProcSQL = ProcSQL & Sql
            ' Ordering by branch, retention code and CPF keeps each beneficiary's header rows
            ' together for fGrvDirfExt.
            ProcSQL = ProcSQL & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
            ProcSQL = ProcSQL & " behCodBenefExt ASC"

            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)

            P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            If opRegRec(0).Value Then
                ' Regulamentar
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else
                ' Recuperacao
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If

            filialAnt = filialAtu
            codRetAnt = dsethea.Fields("behCodRetencao").Value
            codPesAnt = dsethea.Fields("behCodBenefExt").Value
            nomeAnt = dsethea.Fields("behNomeBenef").Value
            ' External beneficiaries have no separate registration, so behCodBenefExt fills both
            ' codPesAnt and matrExtAnt.
            matrExtAnt = codPesAnt
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If

            identifAtu = identifAnt

            For baa = 1 To 14
                For aux_col = 1 To 260
                    vtDirfGlo(baa, aux_col) = 0
                Next aux_col
            Next baa

            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0

            While dsethea.EOF <> True
                ' A beneficiary without CPF is logged through fGravaOccor(2) and skipped.
                If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                    'Gerar ocorrencia e processar o proximo registro
                    iFlag = fGravaOccor(2)
                    If iFlag = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo L14
                    End If
                    GoTo L28
                End If
                If opSitEst(3).Value = True Then
                    If (vtSitEst(dsethea.Fields("behNroFilial").Value) = "N") Then
                        GoTo L28
                    End If
                End If

                ' Amounts are summed per month (bedMesRef) and subgroup, with the same factor
                ' scaling as the payroll passes. Month-then-subgroup order keeps each month's rows
                ' together.
                Sql = "SELECT bedMesRef, grrCodSubGrupo,"
                If CR77LibLogin.HSIS.BDClasse = 4 Then
                    Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
                Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
                Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
                Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
                Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
                Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
                Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
                Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
                dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

                ' Processar Relacao de Bases do Benef/dep Extern.
                For baa = 1 To 13
                    For aux_col = 1 To 260
                        vtDirf(baa, aux_col) = 0
                    Next aux_col
                Next baa

                Deducao_n2 = 0
                Deducao_n3 = 0
                aux_baas_ben = 0

                RendSal = 0
                RendFer = 0
                RendPL = 0

                ' iMesBE starts at the first detail month, or 0 when the beneficiary has no detail
                ' rows.
                If dsetdet.EOF <> True Then
                    iMesBE = dsetdet.Fields("bedMesRef").Value
                Else
                    iMesBE = 0
                End If

                Do While dsetdet.EOF <> True
                    ' When the month changes, fGrvDirfExt(0, 1) is called before the new month's
                    ' first row is applied. vtDirf is not cleared in between, so earlier months
                    ' stay in the grid.
                    If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                        iFlag = fGrvDirfExt(0, 1)
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If
                        iMesBE = dsetdet.Fields("bedMesRef").Value
                    End If

                    ' Deducao_n2 restarts at 0 for each new month. Deducao_n3 keeps its value for
                    ' the whole beneficiary.
                    If (dsetdet.Fields("bedMesRef").Value <> aux_baas_ben) Then
                        Deducao_n2 = 0
                    End If

                    ' bedMesRef is used directly as the vtDirf row, so it must fall within rows 1
                    ' to 13, the range the array is cleared over.
                    baa = dsetdet.Fields("bedMesRef").Value
                    aux_baas_ben = baa

                    nValorCpo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                        Deducao_n2 = nValorCpo
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                        RendSal = If(nValorCpo > 0, nValorCpo, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                        RendFer = If(nValorCpo > 0, nValorCpo, 0)
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                        If Val(txeAnoRef.Text) < 2013 Then
                            RendPL = If(nValorCpo > 0, nValorCpo, 0)
                        Else
                            RendPL = 0
                        End If
                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                        Deducao_n3 = nValorCpo
                    Else
                        aux_col = Microsoft.VisualBasic.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                        iGrupRub = Microsoft.VisualBasic.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)

                        If iGrupRub = 2 Then
                            vtDirf(baa, aux_col) = nValorCpo
                        ElseIf iGrupRub = 3 Then ' 13oSALAR
                            vtDirf(13, aux_col) = nValorCpo
                        ElseIf iGrupRub = 4 Then
                            vtDirf(baa, aux_col + 30) = nValorCpo
                        ElseIf iGrupRub = 5 Then
                            vtDirf(baa, aux_col + 20) = nValorCpo
                        End If

                    End If

                    ' Deductions are reapplied after every row. In a month with rows 101 then 201,
                    ' the 101 row sets Deducao_n2 while column 1 is still 0. After the 201 row
                    ' column 1 is positive, so column 4 receives the deduction.
                    If aux_baas_ben <> 0 Then
                        baa = aux_baas_ben
                        If (vtDirf(baa, 1) > 0) Then
                            vtDirf(baa, 4) = Deducao_n2
                        End If
                        If (vtDirf(13, 1) > 0) Then
                            vtDirf(13, 4) = Deducao_n2
                        End If
                        If (vtDirf(baa, 31) > 0) Then
                            vtDirf(baa, 34) = Deducao_n3
                        End If
                    End If

                    dsetdet.MoveNext()
                Loop

                ' Flushes the last month; it also runs when the beneficiary had no detail rows at
                ' all.
                iFlag = fGrvDirfExt(0, 1)
                If iFlag = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo L14
                End If

L28:
                wind_prog_itens = wind_prog_itens + 1
                P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/6", wind_prog_itens * vr_prog_linhas)

                dsethea.MoveNext()

                ' DoEvents6 keeps the form responsive during this pass.
                VB6Methods.DoEvents6()
            End While

            ' After the last beneficiary, fGrvDirfExt(1, 1) is called once more.
            iFlag = fGrvDirfExt(1, 1)
            If iFlag = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo L14
            End If
            ' * Final Beneficiarios Externos

L32:
            ' * Inicio Beneficiarios Externos PJ
            Sql = " FROM BENEF_EXT_HEADER"
            If chkProcUnif.Value = System.Windows.Forms.CheckState.Unchecked Then
                Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
            Else
                For baa = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    If baa = 1 Then
                        Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(baa) & "'"
                    Else
                        Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(baa) & "'"
                    End If
                Next
                Sql = Sql & ")"
            End If

            Sql = Sql & " AND behAnoRef = " & CStr(Val(CRBiblioteca.GetTextBoxValue(txeAnoRef)))
            ' Pass 4, external legal entities (behTipoPessoa 2), identified by behCGC. An empty
            ' result jumps to L36.
            Sql = Sql & " AND behTipoPessoa = 2"

            nroregs = 0
            ProcSQL = "SELECT Count(*) AS C" & Sql
            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)

            If Not dsethea.EOF Then
                nroregs = 0 & dsethea.Fields("c").Value
            End If

            If nroregs = 0 Then
                GoTo L36
            End If
            vr_prog_linhas = 100 / nroregs
            wind_prog_itens = 0

            ProcSQL = "SELECT * "
            ProcSQL = ProcSQL & Sql
            ProcSQL = ProcSQL & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
            ProcSQL = ProcSQL & " behCodBenefExt ASC"

            dsethea = CR77LibLogin.HSIS.BDConexao.Execute(ProcSQL)

            P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            If opRegRec(0).Value Then
                ' Regulamentar
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else
                ' Recuperacao
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If

            filialAnt = filialAtu
            codRetAnt = dsethea.Fields("behCodRetencao").Value
            codPesAnt = dsethea.Fields("behCodBenefExt").Value
            nomeAnt = dsethea.Fields("behNomeBenef").Value
            matrExtAnt = codPesAnt
            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If

            identifAtu = identifAnt

            For baa = 1 To 14
                For aux_col = 1 To 260
                    vtDirfGlo(baa, aux_col) = 0
                Next aux_col
            Next baa

            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

            ' Processar Relacao de Beneficiarios Externos - PJ
            While dsethea.EOF <> True
                ' A beneficiary without CNPJ is logged through fGravaOccor(2) and skipped.
                If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                    'Gerar ocorrencia e processar o proximo registro
                    iFlag = fGravaOccor(2)
                    If iFlag = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo L14
                    End If
                    GoTo L35
                End If
                If opSitEst(3).Value = True Then
                    If (vtSitEst(dsethea.Fields("behNroFilial").Value) = "N") Then
                        GoTo L35
                    End If
                End If

                Sql = "SELECT bedMesRef, grrCodSubGrupo,"
                If CR77LibLogin.HSIS.BDClasse = 4 Then
                    Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
                Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
                Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
                Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
                Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
                Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
                Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
                Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
                dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

                ' Processar Relacao de Bases do Benef Extern - PJ
                For baa = 1 To 13
                    For aux_col = 1 To 260
                        vtDirf(baa, aux_col) = 0
                    Next aux_col
                Next baa

                While dsetdet.EOF <> True

                    nValorCpo = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    ' Row comes from bedMesRef, with only 201, 203, 4xx and 5xx kept. Unlike pass
                    ' 3 there is no flush on month change: fGrvDirfExt(0, 2) runs once per
                    ' beneficiary, with all months in one grid.
                    baa = dsetdet.Fields("bedMesRef").Value
                    aux_col = Microsoft.VisualBasic.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                    iGrupRub = Microsoft.VisualBasic.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)

                    If iGrupRub = 2 Then
                        If aux_col = 1 Then
                            vtDirf(baa, aux_col) = nValorCpo
                        ElseIf (aux_col = 3) Then
                            vtDirf(baa, aux_col) = nValorCpo
                        End If
                    ElseIf iGrupRub = 4 Then
                        vtDirf(baa, aux_col + 30) = nValorCpo
                    ElseIf iGrupRub = 5 Then
                        vtDirf(baa, aux_col + 20) = nValorCpo
                    End If

                    dsetdet.MoveNext()
                    VB6Methods.DoEvents6()

                End While

                iFlag = fGrvDirfExt(0, 2)
                If iFlag = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo L14
                End If

L35:
                wind_prog_itens = wind_prog_itens + 1
                P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/6", wind_prog_itens * vr_prog_linhas)

                dsethea.MoveNext()
            End While

            iFlag = fGrvDirfExt(1, 2)
            If iFlag = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo L14
            End If

L36:
            ' * Final Beneficiarios Externos PJ

            If Not dsethea Is Nothing Then dsethea = Nothing
            ' Both recordsets are released before the declaration rows are read back through oDrf.
            If Not dsetdet Is Nothing Then dsetdet = Nothing

            ' The company type and the responsible branch's CNPJ are looked up before any record
            ' is written. A "-1" CNPJ abandons generation.
            sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)
            cgcResp = fPesqCgcCompl(filial_resp)
            If Trim(cgcResp) = "-1" Then GoTo L14

            ' In single-company mode the volume line count and sequence restart for each company.
            ' In all-companies mode they continue across companies in the same file.
            If chkGlobal.Value = 0 Then
                vrRegDisq = 0
                prCancel = 0
                vrNrSeq = 0
            End If

            ' The grid and vr_Tp2_Tot are cleared before the record writers run.
            For baa = 1 To 13
                For aux_col = 1 To 260
                    vtDirf(baa, aux_col) = 0
                Next aux_col
            Next baa
            vr_Tp2_Tot = 0

            nroregs = 0
            With oDrf

                ' Each pass, in all-companies mode too, reads only the declaration rows of the company
                ' being processed.
                .CodEmpresa = sCodEmp

                .TotalSet = True

                ' When the company has no declaration rows, message 289 is shown and control jumps
                ' to L10, skipping the health-plan records. In single-company mode L10 then falls
                ' into L11, which writes the final record.
                nroregs = .CalcNroRegs()

                If nroregs = 0 Then
                    P_Result = CR77Lib.oErr.CR_Msg(289, 16, "Crítica")
                    GoTo L10
                End If

                vr_prog_linhas = 100 / nroregs
                wind_prog_itens = 0

                ' MontaSet opens the row set; the loop runs while Retorno is 0 and advances with
                ' LeProximo.
                .MontaSet()

                P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

                iQuebra = 0
                ' Processar Relacao de DIRF->DIRFDET->DIRFOCOR->TABDEPR->BENEFNAC
                While .Retorno = 0
                    ' iQuebra 0 means nothing has been written yet. The first record opens its
                    ' branch with the header and its first retention code, then jumps to L9 to
                    ' write its own summary.
                    If iQuebra = 0 Then
                        iQuebra = 1
                        filial_ant = .NroFilial
                        cdret_ant = .CodRetencao
                        ' fPesqCgcCompl returns the text "-1" on failure. Otherwise the result
                        ' becomes the current branch's CNPJ for the records written next.
                        cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(.NroFilial))
                        If Trim(cgcDecl) = "-1" Then CR77Lib.CR_sResetProgresso() : GoTo L14
                        filialCGCCompleto = cgcDecl
                        iFlag = fPesqFil(VB6SpecialMethods.ByVal6(.NroFilial))
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If

                        iFlag = fGeraReg1()
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If

                        iFlag = fGeraRegCodReceita(.CodRetencao)
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If
                        GoTo L9
                    End If

                    ' A new branch first closes the previous one with fGeraReg3, then reopens with
                    ' a header and a retention record, as the first row did. Rows (1,A), (1,A),
                    ' (1,B), (2,B) give: Reg1, code A, Reg2; Reg2; Reg3, code B, Reg2; Reg3, Reg1,
                    ' code B, Reg2; then Reg3 after the loop.
                    If .NroFilial <> filial_ant Then
                        'Grava tabelas sem movim nos meses
                        iFlag = fGeraReg3()
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If
                        ' With opTpProc(1) each branch change also ends the current volume with a
                        ' final record and opens the next through TrocaDisq, restarting vrNrSeq.
                        If opTpProc(1).Value = True Then
                            iFlag = fGeraRegFimDirf()
                            If iFlag = -1 Then
                                CR77Lib.CR_sResetProgresso()
                                GoTo L14
                            End If

                            vrNrSeq = 0
                            TrocaDisq(ArqDisq, P_Result, prCancel, nrDisq, ArqSaida)
                            If prCancel = -1 Then
                                GoTo L12
                            End If
                        End If

                        filial_ant = .NroFilial
                        cdret_ant = .CodRetencao
                        cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(.NroFilial))
                        If Trim(cgcDecl) = "-1" Then CR77Lib.CR_sResetProgresso() : GoTo L14
                        filialCGCCompleto = cgcDecl
                        iFlag = fPesqFil(VB6SpecialMethods.ByVal6(.NroFilial))
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If

                        iFlag = fGeraReg1()
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If

                        iFlag = fGeraRegCodReceita(.CodRetencao)
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If
                        GoTo L9
                    End If

                    ' A retention-code change within the same branch closes the previous code with
                    ' fGeraReg3 and opens the new one without writing a new header.
                    If .CodRetencao <> cdret_ant Then
                        'Grava tabelas sem movim nos meses
                        iFlag = fGeraReg3()
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If

                        iFlag = fGeraRegCodReceita(.CodRetencao)
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If
                        cdret_ant = .CodRetencao
                    End If

' Each declaration row, including the first of a branch, ends with its summary record from
' fGeraReg2.
L9:
                    'Gera resumo das Bases IR
                    iFlag = fGeraReg2()
                    If iFlag = -1 Then
                        CR77Lib.CR_sResetProgresso()
                        GoTo L14
                    End If

                    'Controle de linhas no disquete
                    If Not opMgDest(0).Value Then
                        ' Except with opMgDest(0), once more than 1900 records are in the current
                        ' volume it is closed with a final record and the next is opened. A
                        ' prCancel of -1 from TrocaDisq stops generation and goes straight to
                        ' the report.
                        If vrRegDisq > 1900 Then
                            iFlag = fGeraRegFimDirf()
                            If iFlag = -1 Then
                                CR77Lib.CR_sResetProgresso()
                                GoTo L14
                            End If
                            TrocaDisq(ArqDisq, P_Result, prCancel, nrDisq, ArqSaida)
                            If prCancel = -1 Then
                                GoTo L12
                            End If
                        End If
                    End If
                    'Atualiza ProgressBar
                    wind_prog_itens = wind_prog_itens + 1
                    ' Progress uses the row count from CalcNroRegs, so it reaches 100 at the last
                    ' declaration row.
                    P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/6", wind_prog_itens * vr_prog_linhas)

                    'Le proximo registro
                    .LeProximo()
                End While
            End With

            'Grava filial sem movim
            iFlag = fGeraReg3()
            If iFlag = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo L14
            End If

            ' Health-plan records are written only when chkIdPlanoPrivAssistSaude is checked.
            If chkIdPlanoPrivAssistSaude.Value <> System.Windows.Forms.CheckState.Unchecked Then

                ' Sums amount and copayment per provider, holder CPF, beneficiary CPF, birth date,
                ' person and dependent. Only payments in the period for person types with
                ' retention code '0561' are included.
                Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
                Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR,"
                Sql = Sql & " sum(finVlrCoparticipacao) AS VLRCO"
                Sql = Sql & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
                ' Under custom ID CST0004 only rubrics with rubTipo 'D' are counted, which needs
                ' the RUBRICA join.
                If CR77LibLogin.HSIS.CustomID = "CST0004" Then
                    Sql = Sql & " RUBRICA,"
                End If
                If chkDeclPlanoSaudeGeral.Value = System.Windows.Forms.CheckState.Unchecked Then
                    Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
                Else
                    Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
                End If
                If chkProcUnif.Value = System.Windows.Forms.CheckState.Unchecked Then
                    Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
                Else
                    For baa = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                        If baa = 1 Then
                            Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(baa) & "'"
                        Else
                            Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(baa) & "'"
                        End If
                    Next
                    Sql = Sql & ")"
                End If

                Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"

                Sql = Sql & " AND tppCodRetencao ='0561'"
                Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
                Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
                Sql = Sql & " AND fihCodPessoa = finCodPessoa"
                Sql = Sql & " AND fihDataCompet = finDataCompet"
                Sql = Sql & " AND fihTipoFolha = finTipoFolha"
                Sql = Sql & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
                Sql = Sql & " AND fihDtInicVigencia = finDtInicVigencia"
                Sql = Sql & " AND fihCaracFolha = finCaracFolha"
                Sql = Sql & " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
                Sql = Sql & " AND " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
                Sql = Sql & " AND finCodFornecedor = prsCodPrestador"
                ' Providers are looked up under the current company unless P_EmpPrest is "000", in
                ' which case that code is used.
                If P_EmpPrest <> "000" Then
                    Sql = Sql & " AND prsCodEmpresa = '" & sCodEmp & "'"
                Else
                    Sql = Sql & " AND prsCodEmpresa = '" & P_EmpPrest & "'"
                End If
                ' Unless the general option is checked, only holders whose CPF is already a stored
                ' declaration identifier for this company with code '0561' are included.
                If chkDeclPlanoSaudeGeral.Value = System.Windows.Forms.CheckState.Unchecked Then
                    Sql = Sql & " AND drfCodEmpresa = '" & sCodEmp & "'"
                    Sql = Sql & " AND finBenefCPFTitular = drfIdentificacao"
                    Sql = Sql & " AND drfCodRetencao = '0561'"
                End If

                If CR77LibLogin.HSIS.CustomID = "CST0071" Then
                    Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
                End If

                If (CR77LibLogin.HSIS.CustomID = "CST0004") Then
                    Sql = Sql & " AND finCodigoRubrica = rubCodigoRubrica"
                    Sql = Sql & " AND rubTipo = 'D'"
                End If
                Sql = Sql & " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
                Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"
                Sql = Sql & " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
                Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"

                dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                ' No health-plan rows jumps to L10 without writing the indicator record.
                If dsethea.EOF Then
                    GoTo L10
                End If

                P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

                ' Counting reads the recordset to EOF, so the query is executed again to start
                ' over from the first row.
                nroregs = 0
                Do While dsethea.EOF <> True
                    nroregs = nroregs + 1         'CONTA TAMANHO DA TABELA
                    dsethea.MoveNext()
                Loop
                vr_prog_linhas = 100 / nroregs
                wind_prog_itens = 0

                dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                ' The indicator record is written once, then the provider record for the first
                ' row's provider.
                iFlag = fGeraRegIndPagPlanoPrivAssMed()
                If iFlag = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo L14
                End If

                iFlag = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                If (iFlag = -1) Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo L14
                End If

                ' aux_montcnpj and aux_montcpf mark the provider and holder of the group being
                ' gathered. ReDim to 0 and then to 1 leaves slots 0 and 1 at default values. Slot
                ' 1 is the holder and dependents start at 2; aux_conta 0 means no dependent slot
                ' is used yet.
                aux_montcnpj = dsethea.Fields("prsCGCCompleto").Value
                aux_montcpf = dsethea.Fields("finBenefCPFTitular").Value
                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)
                aux_conta = 0
                Do While dsethea.EOF <> True
                    ' When txNRegistros is above 0 and the processed count has reached it, each
                    ' branch below shows a numbered "Display" message with person, holder CPF and
                    ' provider CNPJ, for following the grouping.
                    If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                        VB6Methods.MsgBox6("Display 1 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    ' Rows of the same holder and provider are added to the current group; any
                    ' other row first closes the group in the Else branch.
                    If dsethea.Fields("finBenefCPFTitular").Value = aux_montcpf And aux_montcnpj = dsethea.Fields("prsCGCCompleto").Value Then
                        ' The "" & prefix makes a null beneficiary CPF compare as an empty string.
                        ' A match means the row is the holder's own.
                        If dsethea.Fields("finBenefCPFTitular").Value = "" & dsethea.Fields("finBenefCPF").Value Then
                            If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                                VB6Methods.MsgBox6("Display 2 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                            End If
                            'TITULAR E DEPENDENTES
                            vtRegBenef(1).CPF = dsethea.Fields("finBenefCPF").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                            vtRegBenef(1).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value)))
                            vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            vtRegBenef(1).RelDepend = ""
                            vtRegBenef(1).Proc = 0
                            vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                            vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        ElseIf Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then
                            If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                                VB6Methods.MsgBox6("Display 3 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                            End If
                            ' DateDiff6 on years counts calendar years only. If the birthday in
                            ' DtFinal's year is still ahead of DtFinal, the yyyy/mm/dd text
                            ' comparison is greater and one year is taken off. The texts compare
                            ' correctly because that layout sorts like the dates. Negative ages
                            ' become 0.
                            aux_idade = VB6VariantMethods.DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                            If VB6Methods.Format6(VB6VariantMethods.DateAdd6("yyyy", aux_idade, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
                                aux_idade = aux_idade - 1
                            End If
                            If aux_idade < 0 Then
                                aux_idade = 0
                            End If
                            If aux_idade < 18 Then
                                ' The first dependent of a group takes slot 2 directly. Later ones
                                ' are searched in slots 2 to UBound by CPF, birth date and
                                ' dependent name. A match reuses its slot; otherwise a new slot is
                                ' appended (e.g. 3), with ReDim Preserve keeping the earlier
                                ' slots.
                                If aux_conta < 2 Then
                                    aux_conta = 2
                                    ReDim Preserve vtRegBenef(aux_conta)
                                Else
                                    aux_flag = False
                                    For baa = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                        CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                        DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value

                                        NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                        If CPFBenef = vtRegBenef(baa).CPF And DataNascBenef = vtRegBenef(baa).DataNasc And NomeDep = vtRegBenef(baa).Nome Then
                                            aux_conta = baa
                                            aux_flag = True
                                            Exit For
                                        End If
                                    Next baa
                                    If Not aux_flag Then
                                        aux_conta = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                        ReDim Preserve vtRegBenef(aux_conta)
                                    End If
                                End If
                                'DEPENDENTES < 18 ANOS             CPF/NOME/VALOR/DATANASC/REL_DEPEND/PROC./PrestadorCNPJ/CPFTitular
                                vtRegBenef(aux_conta).CPF = "" & dsethea.Fields("finBenefCPF").Value
                                vtRegBenef(aux_conta).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                ' Valor accumulates, so every row matching the same slot adds its
                                ' amount plus copayment to it.
                                vtRegBenef(aux_conta).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value)))
                                vtRegBenef(aux_conta).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                vtRegBenef(aux_conta).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                vtRegBenef(aux_conta).Proc = 0
                                vtRegBenef(aux_conta).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                                vtRegBenef(aux_conta).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                                ' Slot 1 is filled with the holder's CPF and name on every
                                ' dependent row, so the holder is named even when no holder row
                                ' was read.
                                vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                                vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                            ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                                If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                                    VB6Methods.MsgBox6("Display 4 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                                End If
                                If aux_conta < 2 Then
                                    aux_conta = 2
                                    ReDim Preserve vtRegBenef(aux_conta)
                                Else
                                    aux_flag = False
                                    For baa = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                        CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                        DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value

                                        NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                        If CPFBenef = vtRegBenef(baa).CPF And DataNascBenef = vtRegBenef(baa).DataNasc And NomeDep = vtRegBenef(baa).Nome Then
                                            aux_conta = baa
                                            aux_flag = True
                                            Exit For
                                        End If
                                    Next baa
                                    If Not aux_flag Then
                                        aux_conta = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                        ReDim Preserve vtRegBenef(aux_conta)
                                    End If
                                End If
                                vtRegBenef(aux_conta).CPF = "" & dsethea.Fields("finBenefCPF").Value
                                vtRegBenef(aux_conta).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                vtRegBenef(aux_conta).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value)))
                                vtRegBenef(aux_conta).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                vtRegBenef(aux_conta).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                vtRegBenef(aux_conta).Proc = 0
                                vtRegBenef(aux_conta).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                                vtRegBenef(aux_conta).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                                vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                                vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                            Else
                                If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                                    VB6Methods.MsgBox6("Display 5 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                                End If
                                vtRegBenef(1).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value)))
                                vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                                vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                                vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                                vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                            End If
                        ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                            If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                                VB6Methods.MsgBox6("Display 6 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                            End If
                            If aux_conta < 2 Then
                                aux_conta = 2
                                ReDim Preserve vtRegBenef(aux_conta)
                            Else
                                aux_flag = False
                                For baa = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                    CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                    DataNascBenef = "" & dsethea.Fields("finBenefDataNascimento").Value

                                    NomeDep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                    If CPFBenef = vtRegBenef(baa).CPF And DataNascBenef = vtRegBenef(baa).DataNasc And NomeDep = vtRegBenef(baa).Nome Then
                                        aux_conta = baa
                                        aux_flag = True
                                        Exit For
                                    End If
                                Next baa
                                If Not aux_flag Then
                                    aux_conta = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                    ReDim Preserve vtRegBenef(aux_conta)
                                End If
                            End If
                            vtRegBenef(aux_conta).CPF = "" & dsethea.Fields("finBenefCPF").Value
                            vtRegBenef(aux_conta).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(aux_conta).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value)))
                            vtRegBenef(aux_conta).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            vtRegBenef(aux_conta).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(aux_conta).Proc = 0
                            vtRegBenef(aux_conta).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                            vtRegBenef(aux_conta).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        Else
                            If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                                VB6Methods.MsgBox6("Display 7 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                            End If
                            vtRegBenef(1).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value)))
                            vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                            vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        End If
                    Else
                        If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                            VB6Methods.MsgBox6("Display 8 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                        End If
                        iFlag = fGeraRegBenefAssMed()
                        If iFlag = -1 Then
                            CR77Lib.CR_sResetProgresso()
                            GoTo L14
                        End If
                        aux_montcpf = dsethea.Fields("finBenefCPFTitular").Value
                        If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                            VB6Methods.MsgBox6("Display 9 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                        End If
                        If dsethea.Fields("prsCGCCompleto").Value <> aux_montcnpj Then
                            If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                                VB6Methods.MsgBox6("Display 10 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                            End If
                            If CDbl(txNRegistros.Text) > 0 And wind_prog_itens >= CDbl(txNRegistros.Text) Then
                                VB6Methods.MsgBox6("Display 11 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & aux_montcpf & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & aux_montcnpj, MsgBoxStyle.Critical, "Monitoramento")
                            End If
                            iFlag = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                            If iFlag = -1 Then
                                CR77Lib.CR_sResetProgresso()
                                GoTo L14
                            End If
                            aux_montcnpj = "" & dsethea.Fields("prsCGCCompleto").Value
                        End If
                        ReDim vtRegBenef(0)
                        ReDim vtRegBenef(1)
                        aux_conta = 0
                        Continue Do
                    End If
                    wind_prog_itens = wind_prog_itens + 1
                    P_Result = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 7/7 Reg.: " & wind_prog_itens, wind_prog_itens * vr_prog_linhas)
                    dsethea.MoveNext()
                Loop
                ' The last group is written after the loop, since no following row triggers its
                ' flush.
                iFlag = fGeraRegBenefAssMed()
                If iFlag = -1 Then
                    CR77Lib.CR_sResetProgresso()
                    GoTo L14
                End If
            End If

L10:
            ' In all-companies mode control returns to L4 for the next company in sListaEmp.
            If chkGlobal.Value = 1 Then ' Processar todos os empregados de todas as empresas.
                GoTo L4
            End If

L11:
            ' The final record is written once for the whole file, after the last company.
            iFlag = fGeraRegFimDirf()
            If iFlag = -1 Then
                CR77Lib.CR_sResetProgresso()
                GoTo L14
            End If

L12:
            ' Cancelling a volume change in TrocaDisq also jumps here, so the report step runs
            ' without the final record.
            CR77Lib.CR_sResetProgresso()
            Me.Refresh()

            CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

            ' The occurrence report is shown only when lgOcorr was set to 1 during generation.
            If (lgOcorr = 1) Then

                Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)

                ' In all-companies mode the report has no company filter. Otherwise it is limited
                ' to this company's occurrence rows.
                If chkGlobal.Value = 1 Then
                    Report1.SelectionFormula = ""
                Else
                    Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
                End If

                ' Single quotes in the company name are doubled for the report formula: A'B
                ' becomes A''B.
                Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 1)

                Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrocdf", False, 0)
                ' If the report cannot be shown, its error code and message are displayed and
                ' execution goes on to the cleanup.
                If Not Report1.Action(1) Then
                    P_Result = CR77Lib.oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
                End If
            End If
        End If

L14:
        CR77Lib.CR_sResetProgresso()
        Me.Refresh()

        ' The file is closed here only when it was successfully opened, which covers normal ends
        ' and every GoTo L14.
        If ArqDisq = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

        Exit Sub
L16:

        ' Error 32755 is the cancel signal of the common dialog, so only the cursor is restored.
        If Err.Number = 32755 Then
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Else
            ' From the second volume on, a drive error cannot go back to the dialog, so the
            ' message is shown and generation ends at L14.
            If nrDisq > 1 Then
                If Err.Number = 71 Then
                    VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                    GoTo L14
                ElseIf Err.Number = 76 Then
                    VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                    GoTo L14
                End If
            Else
                ' On the first volume, a not-ready drive (71) or missing path (76) closes the file
                ' and resumes at L3 so another file can be chosen.
                If Err.Number = 71 Then
                    VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                    If ArqDisq = -1 Then VB6FileMethods.FileClose6(ArqMagto)
                    Resume L3
                ElseIf Err.Number = 76 Then
                    VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                    If ArqDisq = -1 Then VB6FileMethods.FileClose6(ArqMagto)
                    Resume L3
                End If
            End If

            ' Other errors go to CR_TrataErros with the last numbered label from Erl. A result of
            ' 4 retries the failing statement and 5 resumes after it; anything else ends at L14.
            P_Result = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 1, "Geração DIRF Ln.: " & Erl())
            Select Case P_Result
                Case 4
                    Resume
                Case 5
                    Resume Next
            End Select

            Resume L14

            Resume
        End If

    End Sub

End Class
