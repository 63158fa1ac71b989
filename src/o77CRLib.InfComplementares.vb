' Reads and updates supplementary personnel and control data through the shared connection
' CR77LibLogin.HSIS.BDConexao. Each function builds its SQL by string concatenation, runs it, and
' for queries reads only the first row returned. Lookups hand back data through the return value
' or ByRef parameters, and a missing row yields defaults rather than an error. Every function uses
' On Error GoTo to a handler that sets the result and resumes at a label where query functions
' close their recordset. Some handlers show the error through CR77Lib.oErr; others return a
' default silently.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Friend Class o77CRLib
	
	''' <summary>
	''' Returns hfgFimUsofruicao from the HIST_FERIAS_GOZO row with the latest hfgInicUsofruicao for
	''' the person, since the DESC order puts that row first. It returns "" when the person has no
	''' rows, when the field is null, or on any error.
	''' </summary>
	Public Function CR_f77DtUldDiaGozoFerias(ByVal pCodPessoa As Integer) As String
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		vSql = ""
		
		On Error GoTo CR_f77DtUldDiaGozoFeriasErr
		
		CR_f77DtUldDiaGozoFerias = ""
		
		vSql = "SELECT * FROM HIST_FERIAS_GOZO  "
		vSql = vSql & " WHERE hfgCodPessoa=" & pCodPessoa
		vSql = vSql & " ORDER BY hfgInicUsofruicao DESC"
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			' Prefixing "" turns a DBNull field into an empty string instead of failing the string
			' conversion.
			CR_f77DtUldDiaGozoFerias = "" & vRs.Fields("hfgFimUsofruicao").Value
		End If
		
CR_f77DtUldDiaGozoFeriasFim: 
		' The recordset is still Nothing if the error came before Execute returned, so it is
		' closed only when it was assigned.
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77DtUldDiaGozoFeriasErr: 
		CR_f77DtUldDiaGozoFerias = ""
		Resume CR_f77DtUldDiaGozoFeriasFim
	End Function
	
	''' <summary>
	''' Looks up the acquisition period start and end for the enjoyment period that starts exactly
	''' on pDtIniGozoFerias. It returns True even when no row matches, and in that case both ByRef
	''' outputs keep whatever the caller passed in, so the caller must check them as well as the
	''' result. It returns False only when an error is raised.
	''' </summary>
	Public Function CR_f77BuscaDataFimPerAqsFerias(ByVal pCodPessoa As Integer, ByVal pDtIniGozoFerias As String, ByRef pDtIniPAFerias As String, ByRef pDtFimPAFerias As String) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		vSql = ""
		
		On Error GoTo CR_f77BuscaDataFimPerAqsFeriasErr
		
		CR_f77BuscaDataFimPerAqsFerias = False
		vSql = "SELECT * FROM HIST_FERIAS_GOZO  "
		vSql = vSql & " WHERE hfgCodPessoa=" & pCodPessoa
		' The date is formatted for the database class in HSIS.BDClasse, so the literal matches
		' the active database's date syntax.
		vSql = vSql & " AND hfgInicUsoFruicao = " & CR77Lib.oLib.CR_FormatData(pDtIniGozoFerias, CR77LibLogin.HSIS.BDClasse)
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			pDtIniPAFerias = "" & vRs.Fields("hfgInicPerAquisitivo").Value
			pDtFimPAFerias = "" & vRs.Fields("hfgFimPerAquisitivo").Value
		End If
		CR_f77BuscaDataFimPerAqsFerias = True
		
CR_f77BuscaDataFimPerAqsFeriasFim: 
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77BuscaDataFimPerAqsFeriasErr: 
		CR_f77BuscaDataFimPerAqsFerias = False
		Resume CR_f77BuscaDataFimPerAqsFeriasFim
	End Function
	
	''' <summary>
	''' Tells whether SIS_CONTROLE_SERVICO already has a row for this version and service number,
	''' meaning the service was recorded as run.
	''' </summary>
	Public Function CR_f77ExecutouServico(ByVal pVersao As String, ByVal pNroServico As Short) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		Dim vExecutou As Boolean
		
		On Error GoTo CR_f77ExecutouServicoErr
		
		vSql = "SELECT * FROM SIS_CONTROLE_SERVICO" & " WHERE Versao = '" & Replace(pVersao, "'", "''") & "'" & " AND NroServico = " & pNroServico
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			vExecutou = True
		End If
		
		
CR_f77ExecutouServicoFim: 
		' The result is set here so that the normal path and the error path, which clears
		' vExecutou, both return through one assignment.
		CR_f77ExecutouServico = vExecutou
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77ExecutouServicoErr: 
		vExecutou = False
		Resume CR_f77ExecutouServicoFim
	End Function
	
	''' <summary>
	''' Probes for a column by selecting it from the table: the statement fails if either the column
	''' or the table is missing, so any error, including a connection failure, returns False.
	''' </summary>
	Public Function CR_f77ExisteColunaTabela(ByVal pTabela As String, ByVal pColuna As String) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		
		On Error GoTo CR_f77ExisteColunaTabelaErr
		
		vSql = "SELECT " & pColuna & " FROM " & pTabela
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		CR_f77ExisteColunaTabela = True
		
CR_f77ExisteColunaTabelaFim: 
		
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77ExisteColunaTabelaErr: 
		CR_f77ExisteColunaTabela = False
		Resume CR_f77ExisteColunaTabelaFim
	End Function
	
	''' <summary>
	''' Returns False when the company has at least one activity of this control type whose
	''' DataPrevista is before today and whose AtivRealizada is 0, and True otherwise.
	''' </summary>
	Public Function CR_f77VerifAtivExecCompet(ByVal pCodEmp As String, ByVal pTipoCtrl As Short) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		Dim vHoje As String
		
		On Error GoTo CR_f77VerifAtivExecCompetErr
		
		vSql = "SELECT * FROM CAD_ATIV_EXEC"
		vHoje = VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0)
		' The result becomes True before the query runs, so an error from here on leaves True. An
		' error in the Format6 call above leaves the default False.
		CR_f77VerifAtivExecCompet = True
		vSql = vSql & " WHERE CodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
		vSql = vSql & " AND TipoControle = " & pTipoCtrl
		' The cutoff date uses the class's mvarTipoBanco for formatting, unlike
		' CR_f77BuscaDataFimPerAqsFerias, which uses HSIS.BDClasse.
		vSql = vSql & " AND DataPrevista < " & CR77Lib.oLib.CR_FormatData(vHoje, mvarTipoBanco)
		vSql = vSql & " AND AtivRealizada = 0"
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			CR_f77VerifAtivExecCompet = False
		End If
		
CR_f77VerifAtivExecCompetFim: 
		
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77VerifAtivExecCompetErr: 
		Resume CR_f77VerifAtivExecCompetFim
	End Function
	
	''' <summary>
	''' Works in two stages. It first finds the activity linked through CAD_ATIV_CTRL to the
	''' operation pOper for this company, competence and control type. It then looks for any
	''' unrealized activity in the same company, competence and control type with an earlier
	''' DataPrevista. It returns False only when such a pending earlier activity exists. No matching
	''' activity, an invalid date, or an error all leave True.
	''' </summary>
	Public Function CR_f77VerifAtivExecutada(ByVal pCodEmp As String, ByVal pCompet As Integer, ByVal pTipoCtrl As Short, ByVal pOper As Short) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		Dim vDataData As String
		
		On Error GoTo CR_f77VerifAtivExecutadaErr
		
		' The join on CodAtividade restricts CAD_ATIV_EXEC rows to those whose control entry has
		' CodAtivMitadex equal to pOper.
		vSql = "SELECT * FROM CAD_ATIV_EXEC,CAD_ATIV_CTRL "
		CR_f77VerifAtivExecutada = True
		vSql = vSql & " WHERE CodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
		vSql = vSql & " AND Competencia = " & pCompet
		vSql = vSql & " AND TipoControle = " & pTipoCtrl
		vSql = vSql & " AND CAD_ATIV_EXEC.CodAtividade = CAD_ATIV_CTRL.CodAtividade"
		vSql = vSql & " AND CodAtivMitadex = " & pOper
		
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			vDataData = "" & vRs.Fields("DataPrevista").Value
			' The second query runs only when the first row's DataPrevista parses as a date. A
			' null field becomes "" and fails this test.
			If VB6Methods.IsDate6(vDataData) = True Then
				vSql = "SELECT * FROM CAD_ATIV_EXEC"
				vSql = vSql & " WHERE CodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
				vSql = vSql & " AND Competencia = " & pCompet
				vSql = vSql & " AND TipoControle = " & pTipoCtrl
				vSql = vSql & " AND DataPrevista < " & CR77Lib.oLib.CR_FormatData(vDataData, mvarTipoBanco)
				vSql = vSql & " AND AtivRealizada = 0"
				' The first recordset is closed and released before the variable is reused, so the
				' cleanup label closes only the second one.
				vRs.Close()
				vRs = Nothing
				vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
				If vRs.EOF = False Then
					CR_f77VerifAtivExecutada = False
				End If
			End If
		End If
		
CR_f77VerifAtivExecutadaFim: 
		
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77VerifAtivExecutadaErr: 
		Resume CR_f77VerifAtivExecutadaFim
	End Function
	
	''' <summary>
	''' Returns True when some other person already has this user ID. Excluding pCodPessoa lets a
	''' person being edited keep their own ID without it counting as a duplicate. On error the
	''' result stays False.
	''' </summary>
	Public Function CR_f77ExisteUserID(ByVal pUserID As String, ByVal pCodPessoa As Integer) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		
		On Error GoTo CR_f77ExisteUserIDErr
		
		vSql = "SELECT pesUserID FROM PESSOA_PESS"
		CR_f77ExisteUserID = False
		vSql = vSql & " WHERE pesUserID = '" & Replace(pUserID, "'", "''") & "' "
		vSql = vSql & " AND pesCodPessoa <> " & pCodPessoa
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			CR_f77ExisteUserID = True
		End If
		
CR_f77ExisteUserIDFim: 
		
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77ExisteUserIDErr: 
		Resume CR_f77ExisteUserIDFim
	End Function
	
	''' <summary>
	''' Same duplicate check for evaluator logins in ADC_AVALIADOR, excluding the evaluator being
	''' edited.
	''' </summary>
	Public Function fExisteUserIDAval(ByVal pUsuario As String, ByVal pCodAvaliador As Integer) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		vSql = ""
		
		On Error GoTo fExisteUserIDAvalErr
		
		vSql = "SELECT Usuario FROM ADC_AVALIADOR "
		vSql = vSql & " WHERE CodAvaliador <> " & pCodAvaliador
		vSql = vSql & " AND Usuario = '" & Replace(pUsuario, "'", "''") & "'"
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		fExisteUserIDAval = False
		If vRs.EOF = False Then
			fExisteUserIDAval = True
		End If
		
fExisteUserIDAvalFim: 
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
fExisteUserIDAvalErr: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "fExisteUserIDAval")
		' Unlike CR_f77ExisteUserID, a failure reports the error and returns True, so a caller
		' that rejects duplicates also rejects the login when the check could not run.
		fExisteUserIDAval = True
		Resume fExisteUserIDAvalFim
	End Function
	
	
	''' <summary>
	''' Finds the person's GPS contract code and its name by joining PESSOA_FUNC to
	''' MATRICULA_EXTERNA on the person and CONTRATO_GPS on the company and contract code. The
	''' outputs are cleared first, so a person with no match gets "" for both and the function still
	''' returns True.
	''' </summary>
	Public Function CR_f77BuscaContratoGPS(ByVal pCodPessoa As Integer, ByRef pCodContratoGPS As String, ByRef pDenominacao As String) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		On Error GoTo CR_f77BuscaContratoGPSErr
		
		vSql = "SELECT pfuCodContratoGPS, cttDenominacao" & " FROM PESSOA_FUNC, MATRICULA_EXTERNA, CONTRATO_GPS "
		pCodContratoGPS = ""
		pDenominacao = ""
		vSql = vSql & " WHERE pfuCodPessoa = mteCodPessoa"
		vSql = vSql & " AND cttCodEmpresa = mteCodEmpresa"
		vSql = vSql & " AND pfuCodPessoa = " & pCodPessoa
		vSql = vSql & " AND pfuCodContratoGPS = cttCodContrato "
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			pCodContratoGPS = "" & vRs.Fields("pfuCodContratoGPS").Value
			pDenominacao = "" & vRs.Fields("cttDenominacao").Value
		End If
		CR_f77BuscaContratoGPS = True
		
CR_f77BuscaContratoGPSFim: 
		
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77BuscaContratoGPSErr: 
		Dim w_erro As Short
		' CR_ExibeErros shows the error with flag 16 and this routine's name; the return value it
		' gives is stored but not used.
		w_erro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "CR_f77BuscaContratoGPS", 0)
		CR_f77BuscaContratoGPS = False
		Resume CR_f77BuscaContratoGPSFim
	End Function
	
	''' <summary>
	''' Writes the GPS contract code into the person's PESSOA_FUNC row. It returns True once Execute
	''' completes, even if no row has that person code, and False if an error is raised.
	''' </summary>
	Public Function CR_f77AtualizaContratoGPS(ByVal pCodPessoa As Integer, ByVal pCodContratoGPS As String) As Boolean
		Dim vSql As String
		On Error GoTo CR_f77AtualizaContratoGPSErr
		
		vSql = "UPDATE PESSOA_FUNC"
		CR_f77AtualizaContratoGPS = False
		vSql = vSql & " SET pfuCodContratoGPS = '" & Replace(pCodContratoGPS, "'", "''") & "'"
		vSql = vSql & " WHERE pfuCodPessoa = " & pCodPessoa
		CR77LibLogin.HSIS.BDConexao.Execute(vSql, , -1)
		CR_f77AtualizaContratoGPS = True
		
CR_f77AtualizaContratoGPSFim: 
		Exit Function
		
CR_f77AtualizaContratoGPSErr: 
		Dim w_erro As Short
		w_erro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Contrato GPS", 0)
		Resume CR_f77AtualizaContratoGPSFim
	End Function
	
	''' <summary>
	''' Loads the expense, branch, secretary and company-car fields from the person's PESSOA_FUNC
	''' row. The outputs are reset only after Execute succeeds, so if the query fails they keep the
	''' caller's values and the function returns False.
	''' </summary>
	Public Function CR_f77ExpBranchMandBusca(ByVal CodPessoa As Integer, ByRef pExpCodBancoPgto As String, ByRef pExpNroDigCCorrente As String, ByRef pMandTimeRep As Short, ByRef pBranch As Short, ByRef pActingManager As Short, ByRef pCodSecr1 As Integer, ByRef pCodSecr2 As Integer, ByRef pPossuiCarro As Short, ByRef pDtInicioCarro As String, ByRef pDtFimCarro As String, ByRef pValorReembolsoCarro As Double) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		On Error GoTo CR_f77ExpBranchMandBuscaErr
		
		vSql = "SELECT pfuExpCodBancoPgto, pfuExpNroDigCCorrente, pfuMandTimeRep," & " pfuBranch, pfuActingManager,pfuCodSecretaria1,pfuCodSecretaria2,pfuPossuiCarro," & "pfuDtInicioCarro,pfuDtFimCarro,pfuValorReembolsoCarro" & " FROM PESSOA_FUNC WHERE pfuCodPessoa = " & CodPessoa
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		pExpCodBancoPgto = ""
		pExpNroDigCCorrente = ""
		pMandTimeRep = 0
		pBranch = 0
		pActingManager = 0
		pCodSecr1 = 0
		pCodSecr2 = 0
		pPossuiCarro = 0
		pDtInicioCarro = ""
		pDtFimCarro = ""
		pValorReembolsoCarro = 0
		If vRs.EOF = False Then
			pExpCodBancoPgto = "" & vRs.Fields("pfuExpCodBancoPgto").Value
			pExpNroDigCCorrente = "" & vRs.Fields("pfuExpNroDigCCorrente").Value
			' Prefixing "0" makes a null field become "0" and so 0. A stored 5 becomes "05", which
			' Option Strict Off converts back to 5 when assigning to Short.
			pMandTimeRep = 0 & vRs.Fields("pfuMandTimeRep").Value
			pBranch = 0 & vRs.Fields("pfuBranch").Value
			pActingManager = 0 & vRs.Fields("pfuActingManager").Value
			pCodSecr1 = 0 & vRs.Fields("pfuCodSecretaria1").Value
			pCodSecr2 = 0 & vRs.Fields("pfuCodSecretaria2").Value
			pPossuiCarro = 0 & vRs.Fields("pfuPossuiCarro").Value
			pDtInicioCarro = "" & vRs.Fields("pfuDtInicioCarro").Value
			pDtFimCarro = "" & vRs.Fields("pfuDtFimCarro").Value
			' The reimbursement goes through CR_fFormataValor first, then gets the "0" prefix so
			' that an empty result still converts to a Double.
			pValorReembolsoCarro = "0" & CR77Lib.oLib.CR_fFormataValor(vRs.Fields("pfuValorReembolsoCarro").Value)
			
		End If
		CR_f77ExpBranchMandBusca = True
		
CR_f77ExpBranchMandBuscaFim: 
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77ExpBranchMandBuscaErr: 
		Dim w_erro As Short
		w_erro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Expense/Branch/Mandatory", 0)
		CR_f77ExpBranchMandBusca = False
		Resume CR_f77ExpBranchMandBuscaFim
	End Function
	
	''' <summary>
	''' Loads the NIF indicator and beneficiary NIF from PESSOA_FIS_FUNC, defaulting to 0 and ""
	''' when the person has no row. It uses the same "0" prefix conversion as
	''' CR_f77ExpBranchMandBusca.
	''' </summary>
	Public Function CR_f77EstragInfBusca(ByVal CodPessoa As Integer, ByRef pESindNIF As Short, ByRef pESnifBeneficiario As String) As Boolean
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		On Error GoTo CR_f77EstragInfBuscaErr
		
		vSql = "SELECT pffESindNIF, pffESnifBeneficiario" & " FROM PESSOA_FIS_FUNC WHERE pffCodPessoa = " & CodPessoa
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		pESindNIF = 0
		pESnifBeneficiario = ""
		If vRs.EOF = False Then
			pESindNIF = 0 & vRs.Fields("pffESindNIF").Value
			pESnifBeneficiario = "" & vRs.Fields("pffESnifBeneficiario").Value
		End If
		CR_f77EstragInfBusca = True
		
CR_f77EstragInfBuscaFim: 
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77EstragInfBuscaErr: 
		Dim w_erro As Short
		w_erro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Inf.Estrangeiro", 0)
		CR_f77EstragInfBusca = False
		Resume CR_f77EstragInfBuscaFim
	End Function
	
	''' <summary>
	''' Counterpart of CR_f77ExpBranchMandBusca: writes the same fields back in one UPDATE. The car
	''' and reimbursement parameters are ByRef, but this function does not change them.
	''' </summary>
	Public Function CR_f77ExpBranchMandSet(ByVal pCodPessoa As Integer, ByVal pExpCodBancoPgto As String, ByVal pExpNroDigCCorrente As String, ByVal pMandTimeRep As Short, ByVal pBranch As Short, ByVal pActingManager As Short, ByVal pCodSecr1 As Integer, ByVal pCodSecr2 As Integer, ByRef pPossuiCarro As Short, ByRef pDtInicioCarro As String, ByRef pDtFimCarro As String, ByRef pValorReembolsoCarro As Double) As Boolean
		Dim vSql As String
		On Error GoTo CR_f77ExpBranchMandSetErr
		
		vSql = "UPDATE PESSOA_FUNC"
		CR_f77ExpBranchMandSet = False
		vSql = vSql & " SET pfuExpCodBancoPgto = '" & Replace(pExpCodBancoPgto, "'", "''") & "'"
		vSql = vSql & ",pfuExpNroDigCCorrente = '" & Replace(pExpNroDigCCorrente, "'", "''") & "'"
		vSql = vSql & ",pfuMandTimeRep = " & pMandTimeRep
		vSql = vSql & ",pfuBranch = " & pBranch
		vSql = vSql & ",pfuActingManager = " & pActingManager
		vSql = vSql & ",pfuCodSecretaria1 = " & pCodSecr1
		vSql = vSql & ",pfuCodSecretaria2 = " & pCodSecr2
		vSql = vSql & ",pfuPossuiCarro = " & pPossuiCarro
		
		' A start or end date that does not parse, including "", is stored as NULL instead of a
		' formatted literal.
		If VB6Methods.IsDate6(pDtInicioCarro) = True Then
			vSql = vSql & ",pfuDtInicioCarro= " & CR77Lib.oLib.CR_FormatDataEdit(pDtInicioCarro, mvarTipoBanco, "")
		Else
			vSql = vSql & ",pfuDtInicioCarro = " & "NULL"
		End If
		
		If VB6Methods.IsDate6(pDtFimCarro) Then
			vSql = vSql & ",pfuDtFimCarro= " & CR77Lib.oLib.CR_FormatDataEdit(pDtFimCarro, mvarTipoBanco, "")
		Else
			vSql = vSql & ",pfuDtFimCarro = " & "NULL"
		End If
		
		' The Double is turned into a string and passed through CR_DesformatVlr before being
		' placed in the SQL.
		vSql = vSql & ",pfuValorReembolsoCarro = " & CR77Lib.oLib.CR_DesformatVlr(CType(pValorReembolsoCarro, String))
		
		vSql = vSql & " WHERE pfuCodPessoa = " & pCodPessoa
		CR77LibLogin.HSIS.BDConexao.Execute(vSql, , -1)
		CR_f77ExpBranchMandSet = True
		
CR_f77ExpBranchMandSetFim: 
		Exit Function
		
CR_f77ExpBranchMandSetErr: 
		Dim w_erro As Short
		w_erro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Expense/Branch/Mandatory", 0)
		Resume CR_f77ExpBranchMandSetFim
	End Function
	
	Public Function CR_f77EstrangInfSet(ByVal pCodPessoa As Integer, ByVal pESindNIF As Short, ByVal pESnifBeneficiario As String) As Boolean
		Dim vSql As String
		On Error GoTo CR_f77EstrangInfSetErr
		
		vSql = "UPDATE PESSOA_FIS_FUNC"
		CR_f77EstrangInfSet = False
		' The short indicator is written inside quotes as a string literal, unlike the numeric
		' fields in CR_f77ExpBranchMandSet.
		vSql = vSql & " SET pffESindNIF = '" & pESindNIF & "'"
		vSql = vSql & ",pffESnifBeneficiario = '" & Replace(pESnifBeneficiario, "'", "''") & "'"
		vSql = vSql & " WHERE pffCodPessoa = " & pCodPessoa
		CR77LibLogin.HSIS.BDConexao.Execute(vSql, , -1)
		CR_f77EstrangInfSet = True
		
CR_f77EstrangInfSetFim: 
		Exit Function
		
CR_f77EstrangInfSetErr: 
		Dim w_erro As Short
		w_erro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Seta Inf.Estrangeiro", 0)
		Resume CR_f77EstrangInfSetFim
	End Function
	
	''' <summary>
	''' Changes pffCagedSegDesemprego from 2 to 1 for the person. Rows holding any other value are
	''' left as they are, and the function still returns True, so True does not mean a row changed.
	''' </summary>
	Public Function CR_f77SetGeracaoCaged(ByVal pCodPessoa As Integer) As Boolean
		Dim vSql As String
		On Error GoTo CR_f77SetGeracaoCagedErr
		
		vSql = "UPDATE PESSOA_FIS_FUNC SET pffCagedSegDesemprego= 1"
		CR_f77SetGeracaoCaged = False
		vSql = vSql & " WHERE pffCodPessoa = " & pCodPessoa
		vSql = vSql & " AND pffCagedSegDesemprego=2"
		
		CR77LibLogin.HSIS.BDConexao.Execute(vSql, , -1)
		CR_f77SetGeracaoCaged = True
		
CR_f77SetGeracaoCagedFim: 
		Exit Function
		
CR_f77SetGeracaoCagedErr: 
		Dim w_erro As Short
		w_erro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Situação Caged", 0)
		Resume CR_f77SetGeracaoCagedFim
	End Function
	
	
	''' <summary>
	''' Stores the transferring employer's labour and social-security regime codes for the person;
	''' it returns False only when an error is raised.
	''' </summary>
	Public Function CR_f77SetComplTrabCed(ByVal pCodPessoa As Integer, ByVal pTpRegTrab As Short, ByVal pTpRegPrev As Short) As Boolean
		Dim vSql As String
		On Error GoTo CR_f77SetComplTrabCedErr
		
		vSql = "UPDATE PESSOA_FIS_FUNC SET pffESTpRegTrabCedente = " & pTpRegTrab & ","
		CR_f77SetComplTrabCed = False
		vSql = vSql & " pffESTpRegPrevCedente = " & pTpRegPrev
		vSql = vSql & " WHERE pffCodPessoa = " & pCodPessoa
		CR77LibLogin.HSIS.BDConexao.Execute(vSql, , -1)
		CR_f77SetComplTrabCed = True
		
CR_f77SetComplTrabCedFim: 
		Exit Function
		
CR_f77SetComplTrabCedErr: 
		Dim w_erro As Short
		w_erro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Gravação Compl. Inf. Trab. Cedido", 0)
		Resume CR_f77SetComplTrabCedFim
	End Function
	
	''' <summary>
	''' Returns tppCodAgrupMatr for the person type. It gives "" when the type is unknown, the field
	''' is null, or an error is raised.
	''' </summary>
	Public Function CR_f77GetAgrupMatr(ByVal pCodTpPes As String) As String
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		vSql = ""
		
		On Error GoTo CR_f77GetAgrupMatrErr
		
		CR_f77GetAgrupMatr = ""
		
		vSql = "SELECT * FROM TIPO_PESSOA "
		vSql = vSql & " WHERE tppCodTipoPessoa = '" & Replace(pCodTpPes, "'", "''") & "'"
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			If IsDBNull(vRs.Fields("tppCodAgrupMatr").Value) = False Then
				CR_f77GetAgrupMatr = vRs.Fields("tppCodAgrupMatr").Value
			End If
		End If
		
CR_f77GetAgrupMatrFim: 
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77GetAgrupMatrErr: 
		CR_f77GetAgrupMatr = ""
		Resume CR_f77GetAgrupMatrFim
	End Function
	
	''' <summary>
	''' Returns tppESTipoVinculo for the person type as a Short, or 0 when the type is unknown, the
	''' field is null, or an error is raised.
	''' </summary>
	Public Function CR_f77GetTipoVinculo(ByVal pCodTpPes As String) As Short
		Dim vSql As String
		Dim vRs As ADODB.Recordset
		vSql = ""
		
		On Error GoTo CR_f77GetTipoVinculoErr
		
		CR_f77GetTipoVinculo = 0
		
		vSql = "SELECT * FROM TIPO_PESSOA "
		vSql = vSql & " WHERE tppCodTipoPessoa = '" & Replace(pCodTpPes, "'", "''") & "'"
		vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If vRs.EOF = False Then
			If IsDBNull(vRs.Fields("tppESTipoVinculo").Value) = False Then
				' The "0" prefix is kept even though nulls were already excluded, so a value of 3
				' becomes "03" and converts to 3.
				CR_f77GetTipoVinculo = 0 & vRs.Fields("tppESTipoVinculo").Value
			End If
		End If
		
CR_f77GetTipoVinculoFim: 
		If vRs IsNot Nothing Then
			vRs.Close()
		End If
		vRs = Nothing
		Exit Function
		
CR_f77GetTipoVinculoErr: 
		CR_f77GetTipoVinculo = 0
		Resume CR_f77GetTipoVinculoFim
	End Function
End Class
