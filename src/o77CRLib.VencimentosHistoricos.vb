' Each routine runs SQL on the shared ZENTATRA.BDConexao connection and returns a flag or text, or
' writes lines to a CRGerenciadorResumos summary. Every function follows the same shape: it sets a
' default result, turns on an error handler, opens a recordset with Execute, and closes it at a
' shared exit label. Both the normal path and the error handler reach that label. The two
' verification functions read pTipoPesquisa: 1 only tests whether any row exists, while 2 writes a
' header, lists the rows and shows the summary. The history functions join every row for a person
' into one text, and the other lookups return a single value or a default.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRAudit80.o77RegMgr
Imports CRResMgr80
Imports VB = Microsoft.VisualBasic


Partial Friend Class o77CRLib

	
	''' <summary>
	''' With pTipoPesquisa 1, returns 1 when the company has any registration with mteUltSituacao
	''' other than '3', mteCandidato 0, and an absence return date inside the window of pDiasMens
	''' days starting today. Otherwise it returns 0. With pTipoPesquisa 2, it writes those returns
	''' to a summary named RetAfast and shows it, and the result stays at 0.
	''' </summary>
	Public Function CR_fVerifRetornoAfast(ByVal pCodEmpresa As String, ByVal pTipoPesquisa As Short, ByVal pDiasMens As Short) As Short
		' Verifica Retorno de Afastamento
		Dim rs As ADODB.Recordset
		Dim sSql As String
		Dim dIniAfast As String
		Dim dFimAfast As String
        Dim sDtRetorno As String
		Dim o77Resumo As CRResMgr80.CRGerenciadorResumos
		
		sSql = ""
		dIniAfast = ""
		dFimAfast = ""
        sDtRetorno = ""
		
		On Error GoTo ErrorHandler
		
		CR_fVerifRetornoAfast = 0
		
		' A zero window means no search, so the function returns 0 before it creates a summary or
		' touches the database.
		If pDiasMens = 0 Then
			Exit Function
		End If
		
		' The dates are kept as text in the current culture's format and converted back with
		' CDate. CR_FormatData then renders them in the syntax of the active database class.
		dIniAfast = CStr(Today)
        ' The window counts today, so only pDiasMens - 1 days are added. For pDiasMens = 30 the
        ' end is day 30 counting today as day 1, and the inclusive BETWEEN covers exactly 30 days.
        dFimAfast = VBLibrary.VB6VariantMethods.DateAdd6("d", pDiasMens - 1, CDate(dIniAfast))

        ' The header has to be written first because the listing loop below adds its lines to this
        ' same o77Resumo object. The header holds the company, the title, the period checked, the
        ' file name and a separator.
        If pTipoPesquisa = 2 Then
            o77Resumo = New CRResMgr80.CRGerenciadorResumos
            With o77Resumo
                .CR_DirTemp = ZENTATRA.DiretorioTemp

                .CR_Formato = crEnumRESNomeArquivo.crRESNomeArquivoProprio
                .CR_NomeArquivo = "RetAfast"
                .CR_NroEstacao = ZENTATRA.NroEstacao
                .CR_Titulo = "Relação de Retornos de Afastamentos nos Próximos " & pDiasMens & " Dias"
                Call .CR_GravaTexto(ZENTATRA.CodEmpresa & " - " & ZENTATRA.NomeEmpresa)
                Call .CR_GravaTexto("Retornos de Afastamentos nos Próximos " & pDiasMens & " Dias")
                Call .CR_GravaTexto("Período de Verificação: " & dIniAfast & " a " & dFimAfast)
                Call .CR_GravaTexto("Arquivo: RetAfast")
                Call .CR_GravaTexto("*---------------------------------------")
            End With
        End If
        ' This branch only checks for existence: it reads one column and tests EOF, so a single
        ' matching row is enough to return 1.
        If pTipoPesquisa = 1 Then
            sSql = "SELECT mteCodPessoa"
            sSql = sSql & " FROM MATRICULA_EXTERNA, HIST_AFASTAMENTO"
            ' Single quotes in the company code are doubled so the value stays inside its SQL
            ' string literal.
            sSql = sSql & " WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            sSql = sSql & " AND mteCodPessoa = hafCodPessoa"
            sSql = sSql & " AND hafDataRetorno BETWEEN " & CR77Lib.oLib.CR_FormatData(dIniAfast, ZENTATRA.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(dFimAfast, ZENTATRA.BDClasse)
            sSql = sSql & " AND mteUltSituacao<>'3'"
            sSql = sSql & " AND mteCandidato = 0"

            'Abre o recordset
            rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
            If rs.EOF Then
                CR_fVerifRetornoAfast = 0
            Else
                CR_fVerifRetornoAfast = 1
            End If

        Else ' Pesquisa para Crystal
            ' The listing joins four tables on mteCodPessoa and sorts by branch, then name, so the
            ' summary groups people by filial.
            sSql = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, mteNomeExtenso, pfuCodLotacao, pesTipoPessoa, hafDataRetorno"
            sSql = sSql & " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_PESS, HIST_AFASTAMENTO "
            sSql = sSql & " WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            sSql = sSql & " AND mteCodPessoa = pfuCodPessoa"
            sSql = sSql & " AND mteCodPessoa = pesCodPessoa"
            sSql = sSql & " AND mteCodPessoa = hafCodPessoa"
            sSql = sSql & " AND hafDataRetorno BETWEEN " & CR77Lib.oLib.CR_FormatData(dIniAfast, ZENTATRA.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(dFimAfast, ZENTATRA.BDClasse)
            sSql = sSql & " AND mteUltSituacao<>'3'"
            sSql = sSql & " AND mteCandidato = 0"
            sSql = sSql & " ORDER BY mteNroFilial, mteNomeExtenso ASC"

            'Abre o recordset
            rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
            ' If no rows match, the function skips CR_ExibeResumo, so no summary is shown even
            ' though the header was already written.
            If rs.EOF Then
                GoTo EndFunction
            End If

            Do While Not rs.EOF
                If IsDBNull(rs.Fields("hafDataRetorno").Value) Then
                    sDtRetorno = Space(10)
                Else
                    sDtRetorno = rs.Fields("hafDataRetorno").Value
                End If
                ' Each row becomes one line. The branch is zero-padded to four digits (7 becomes
                ' 0007), and the return date becomes ten spaces when it is null. After that come
                ' the registration number through ten @ placeholders, then person type-name and
                ' the lotação code.
                o77Resumo.CR_GravaTexto("Fil.: " & VBLibrary.VB6Methods.Format6(rs.Fields("mteNroFilial").Value, "0000", 0, 0) & "  Retorno: " & sDtRetorno & Space(1) & VBLibrary.VB6Methods.Format6(rs.Fields("mteNroMatrExterno").Value, "@@@@@@@@@@", 0, 0) & " " & rs.Fields("pesTipoPessoa").Value & "-" & rs.Fields("mteNomeExtenso").Value & " (Lot.: " & rs.Fields("pfuCodLotacao").Value & ")")

                rs.MoveNext()
            Loop
            o77Resumo.CR_ExibeResumo(True)
        End If
' Both the normal path and the error handler arrive here. rs is still Nothing if the error
' happened before Execute returned, which is why it is tested before Close.
EndFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		
		Exit Function
		
' The error is reported through CR_TrataErros with a context caption, and the answer it returns is
' ignored. The result is forced to 0 and cleanup runs at EndFunction.
ErrorHandler: 
		CR_fVerifRetornoAfast = 0
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Retorno de Afastamentos")
		Resume EndFunction
		
	End Function
	
	
	''' <summary>
	''' Uses the same two modes as the absence check, applied to equipment. Mode 1 returns 1 when
	''' any equipment with eqiEquipDescartavel = 0 has eqiValidadeCA inside the window of pDiasMens
	''' days starting today. Mode 2 lists those equipment items in a summary named VctoCA, sorted by
	''' code.
	''' </summary>
	Public Function CR_fVerifVctoCA(ByVal pTipoPesquisa As Short, ByVal pDiasMens As Short) As Short
		' Verifica Vencimento Certificado de Aprovação
		Dim rs As ADODB.Recordset
		Dim sSql As String
		Dim dIniVencCA As String
		Dim dFimVencCA As String
        Dim dVctoCA As String
        Dim dMsg As String
		Dim o77Resumo As CRResMgr80.CRGerenciadorResumos
		
		sSql = ""
		dIniVencCA = ""
		dFimVencCA = ""
        dVctoCA = ""
        dMsg = ""
		
		On Error GoTo ErrorHandler
		
		CR_fVerifVctoCA = 0
		
		' A zero window returns 0 at once, with no query and no summary.
		If pDiasMens = 0 Then
			Exit Function
		End If
		
		dIniVencCA = CStr(Today)
        ' Today is counted in the window, so adding pDiasMens - 1 days gives an inclusive span of
        ' exactly pDiasMens days.
        dFimVencCA = VBLibrary.VB6VariantMethods.DateAdd6("d", pDiasMens - 1, CDate(dIniVencCA))

        If pTipoPesquisa = 2 Then
            o77Resumo = New CRResMgr80.CRGerenciadorResumos
            With o77Resumo
                .CR_DirTemp = ZENTATRA.DiretorioTemp

                .CR_Formato = crEnumRESNomeArquivo.crRESNomeArquivoProprio
                .CR_NomeArquivo = "VctoCA"
                .CR_NroEstacao = ZENTATRA.NroEstacao
                .CR_Titulo = "Relação de Vencimento Certificado de Aprovação nos Próximos " & pDiasMens & " Dias"
                Call .CR_GravaTexto(ZENTATRA.CodEmpresa & " - " & ZENTATRA.NomeEmpresa)
                Call .CR_GravaTexto("Vencimento Certificado de Aprovação nos Próximos " & pDiasMens & " Dias")
                Call .CR_GravaTexto("Período de Verificação: " & dIniVencCA & " a " & dFimVencCA)
                Call .CR_GravaTexto("Arquivo: VctoCA")
                Call .CR_GravaTexto("*---------------------------------------")
            End With
        End If

        If pTipoPesquisa = 1 Then
            sSql = "SELECT eqiCodEquipamento "
            sSql = sSql & " FROM EQUIPAMENTO"
            sSql = sSql & " WHERE eqiValidadeCA BETWEEN " & CR77Lib.oLib.CR_FormatData(dIniVencCA, ZENTATRA.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(dFimVencCA, ZENTATRA.BDClasse)
            sSql = sSql & " AND eqiEquipDescartavel = 0"

            'Abre o recordset
            rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
            If rs.EOF Then
                CR_fVerifVctoCA = 0
            Else
                CR_fVerifVctoCA = 1
            End If

        Else ' Pesquisa para Crystal
            sSql = "SELECT eqiCodEquipamento, eqiDenominacao, eqiValidadeCA "
            sSql = sSql & " FROM EQUIPAMENTO"
            sSql = sSql & " WHERE eqiValidadeCA BETWEEN " & CR77Lib.oLib.CR_FormatData(dIniVencCA, ZENTATRA.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(dFimVencCA, ZENTATRA.BDClasse)
            sSql = sSql & " AND eqiEquipDescartavel = 0"
            sSql = sSql & " ORDER BY eqiCodEquipamento"

            'Abre o recordset
            rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
            ' An empty result skips both the listing and the display of the summary.
            If rs.EOF Then
                GoTo EndFunction
            End If


            Do While Not rs.EOF
                If IsDBNull(rs.Fields("eqiValidadeCA").Value) Then
                    dVctoCA = Space(10)
                Else
                    dVctoCA = rs.Fields("eqiValidadeCA").Value
                End If
                dMsg = "Equipamento.: " & rs.Fields("eqiCodEquipamento").Value & " - " & rs.Fields("eqiDenominacao").Value
                ' The equipment text is padded to 70 characters so the Validade column lines up.
                ' PadRight never shortens a string, so longer text pushes that column to the
                ' right.
                o77Resumo.CR_GravaTexto(dMsg.PadRight(70) & "  Validade: " & dVctoCA)
                rs.MoveNext()
            Loop
            o77Resumo.CR_ExibeResumo(True)
        End If
EndFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		
		Exit Function
		
ErrorHandler: 
		CR_fVerifVctoCA = 0
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Vencimento CA")
		Resume EndFunction
		
	End Function

	
	
	''' <summary>
	''' Returns the person's pfuESCodCateg with spaces trimmed. It returns "" when there is no row,
	''' when the value is null, or when any error occurs, and errors here are not reported.
	''' </summary>
	Public Function CR_f77GetCodCategoriaESocial(ByVal pCodPessoa As Integer) As String
		'---------------------------------------------------------------------------------------
		' Procedure...:  CR_f77GetCodCategoriaESocial
		' Criado em...:  10/10/2013
		' Lógica Geral:  Busca o Código da categoria do e-Social para pessoa fisica
        '----------------------------------------------------------------------------------------
		
		Dim rs As ADODB.Recordset
		Dim sSql As String
		
		On Error GoTo ErrorHandler
		
		CR_f77GetCodCategoriaESocial = ""
		
		sSql = "SELECT pfuESCodCateg FROM PESSOA_FUNC "
		sSql = sSql & " WHERE pfuCodPessoa = " & pCodPessoa
		
		rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
		If Not rs.EOF Then
			' The field is looked up with different letter case than in the SELECT; ADO matches
			' field names without regard to case.
			If Not IsDBNull(rs.Fields("PFUESCodCateg").Value) Then
				CR_f77GetCodCategoriaESocial = Trim(rs.Fields("PFUESCodCateg").Value)
			End If
		End If

ExitFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function

ErrorHandler: 
		CR_f77GetCodCategoriaESocial = ""
		
		Resume ExitFunction
	End Function

	
	
	''' <summary>
	''' Joins every toxicology exam of the person, oldest first, into one text. Each exam is wrapped
	''' in parentheses and numbered from 1, and exams are separated by " - ". Two rows give "(Exame
	''' Toxicológico nro_1  Data: …  NroCRM: …) - (Exame Toxicológico nro_2 …)". No rows gives "".
	''' </summary>
	Public Function CR_f77GetHistExamToxic(ByVal pCodPessoa As Integer) As String
		' Retorna o Branco ou o historico
		
		Dim rs As ADODB.Recordset
		Dim sSql As String
		Dim dDescricao As String
        Dim k As Integer
		
		On Error GoTo ErrorHandler
		
		CR_f77GetHistExamToxic = ""
		
		sSql = "SELECT * FROM RGL_HIST_EXM_CAGED "
		sSql = sSql & " WHERE rheCodPessoa = " & pCodPessoa
		sSql = sSql & " ORDER BY rheDataExame ASC"
		
		rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
		If Not rs.EOF Then

			dDescricao = ""
            ' k numbers the exams in the order of rheDataExame, so the earliest exam is always
            ' nro_1.
            k = 1
			Do While Not rs.EOF
				
				' The separator is added only before the second and later entries, so the text
				' never starts or ends with " - ".
				If dDescricao <> "" Then
					dDescricao = dDescricao & " - "
				End If

                dDescricao = dDescricao & "(Exame Toxicológico nro_" & k
                dDescricao = dDescricao & Space(2) & "Data: " & rs.Fields("rheDataExame").Value
				dDescricao = dDescricao & Space(2) & "NroExame: " & rs.Fields("rheNroExame").Value
				dDescricao = dDescricao & Space(2) & "CNPJLab: " & rs.Fields("rheCNPJLab").Value
				dDescricao = dDescricao & Space(2) & "UFCRM: " & rs.Fields("rheUFCRM").Value
				dDescricao = dDescricao & Space(2) & "NroCRM: " & rs.Fields("rheCRM").Value & ")"

				rs.MoveNext()
                k = k + 1
			Loop 
			CR_f77GetHistExamToxic = dDescricao
		Else
			CR_f77GetHistExamToxic = ""
		End If

ExitFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
		
ErrorHandler: 
		CR_f77GetHistExamToxic = ""
		' ErrorToString() with no argument gives the message of the current error. Unlike the
		' earlier handlers, this one acts on the answer CR_TrataErros returns.
		Dim nRetErro As Short
		nRetErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Histórico de Exames Toxicológicos")
		
		' vbRetry reruns the statement that failed, and vbIgnore carries on with the statement
		' after it. Any other answer closes the recordset and returns "".
		Select Case nRetErro
			Case vbRetry
				Resume
			Case vbIgnore
				Resume Next
			Case Else
				Resume ExitFunction
		End Select
	End Function
	
	
	''' <summary>
	''' Builds the same kind of numbered, parenthesized list for the person's NR trainings. Rows are
	''' sorted by tnrData and then tnrNroSequencial, so trainings on the same day keep their
	''' sequence. Each entry shows the norm code-denomination, the entity, city and state, the date
	''' and the workload.
	''' </summary>
	Public Function CR_f77GetHistTreinaNR(ByVal pCodPessoa As Integer) As String
		' Retorna o Branco ou o historico
		
		Dim rs As ADODB.Recordset
		Dim sSql As String
		Dim dDescricao As String
        Dim k As Integer
		
		On Error GoTo ErrorHandler
		
		CR_f77GetHistTreinaNR = ""
		
		sSql = "SELECT * FROM TREINAM_NR "
		sSql = sSql & " WHERE tnrCodPessoa = " & pCodPessoa
		sSql = sSql & " ORDER BY tnrData ASC, tnrNroSequencial ASC"
		
		rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
		If Not rs.EOF Then

			dDescricao = ""
            k = 1
			Do While Not rs.EOF
				
				If dDescricao <> "" Then
					dDescricao = dDescricao & " - "
				End If
                ' As in the exam history, k starts at 1 and grows with each row, so the numbering
                ' follows the sort order.
                dDescricao = dDescricao & "(Treinamento NR nro_" & k
                dDescricao = dDescricao & Space(2) & "Denominação: " & rs.Fields("tnrCodNorRegul").Value & "-" & rs.Fields("tnrDenominacao").Value
                dDescricao = dDescricao & Space(2) & "Instituição: " & rs.Fields("tnrEntidade").Value & ", " & rs.Fields("tnrCidade").Value & ", " & rs.Fields("tnrEstado").Value
				dDescricao = dDescricao & Space(2) & "Data: " & rs.Fields("tnrData").Value
                dDescricao = dDescricao & Space(2) & "Carga Horária: " & rs.Fields("tnrCargaHoraria").Value & ")"
                rs.MoveNext()
                k = k + 1
			Loop 
			CR_f77GetHistTreinaNR = dDescricao
		Else
			CR_f77GetHistTreinaNR = ""
		End If

ExitFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
		
ErrorHandler: 
		CR_f77GetHistTreinaNR = ""
		Dim nRetErro As Short
		nRetErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Histórico de Exames Toxicológicos")
		
		' The answer from CR_TrataErros is handled the same way as in the exam history: Retry
		' reruns the statement that failed, Ignore carries on with the next statement, and
		' anything else returns "" after cleanup.
		Select Case nRetErro
			Case vbRetry
				Resume
			Case vbIgnore
				Resume Next
			Case Else
				Resume ExitFunction
		End Select
	End Function
	
	
	''' <summary>
	''' Returns the earliest DataAlteracao in the salary history for this person and
	''' CodEmpresaCargo, as text. It returns "" when there are no rows, when the date is null, or
	''' after an error, which is reported through CR_TrataErros.
	''' </summary>
	Public Function CR_f77GetDataIngressoCargo(ByVal pCodPessoa As Integer, ByVal pCodcargo As String) As String
		'--------------------------------------------------------------------------------------------------------
		' Rotina...: CR77Lib.BuscaDataEntradaCargo
		' Objetivo.: FGT-Retorna a Data de Entrada do funcionário no cargo atual.
		' Alterações: 15/03/2012 - Retirado o nome do cargo, pois a ideia é retornar
		'                          a data de ingresso no mesmo cargo.
		'----------------------------------------------------------------------------------------------------------
		Dim rs As ADODB.Recordset
		Dim sSqlHistSal As String
		
		On Error GoTo ErrorHandler
		CR_f77GetDataIngressoCargo = ""
		
		sSqlHistSal = "SELECT * FROM RGL_HISTORICO_SALARIAL "
		sSqlHistSal = sSqlHistSal & " WHERE "
		sSqlHistSal = sSqlHistSal & " CodPessoa = " & pCodPessoa
        sSqlHistSal = sSqlHistSal & " AND CodEmpresaCargo ='" & Replace(pCodcargo, "'", "''") & "'"
        ' Sorting ascending puts the oldest change first. With changes recorded on three different
        ' days for this cargo, only the first one is returned.
        sSqlHistSal = sSqlHistSal & " ORDER BY DataAlteracao ASC"
		
		'Abre o recordset
		rs = ZENTATRA.BDConexao.Execute(sSqlHistSal, , 0)
		If Not rs.EOF Then
			' Only the first row is read, and the If operator lets a null date become "" instead
			' of failing the conversion to String.
			CR_f77GetDataIngressoCargo = If(IsDBNull(rs.Fields("DataAlteracao").Value), "", rs.Fields("DataAlteracao").Value)
		End If
		
EndFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
ErrorHandler: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "BuscaDataEntradaCargo")
		CR_f77GetDataIngressoCargo = ""
		Resume EndFunction
	End Function
	
	
	''' <summary>
	''' Returns True when a probe query for at most one row runs without raising an error, and False
	''' otherwise. Only the success of Execute is checked, so an existing but empty table still
	''' gives True.
	''' </summary>
	Public Function CR_fGetExisteTabela(ByVal pNomeTabela As String, Optional ByVal pNomeColuna As String = "") As Boolean
		Dim rs As ADODB.Recordset
		Dim sSql As String
		
		On Error GoTo ErrorHandler
		
		' With no column given, the probe selects "*", which checks only that the table exists.
		If pNomeColuna = "" Then
			pNomeColuna = "*"
		End If
		
		CR_fGetExisteTabela = False
		
		' Each database class limits the probe with its own syntax: TOP 1, rownum < 2 or LIMIT 1.
		Select Case ZENTATRA.BDClasse
			Case ZENTATRAOrigemSQLServer, 2, ZENTATRAOrigemPLUSServer
				sSql = "SELECT top 1 " & pNomeColuna & " FROM " & pNomeTabela
			Case ZENTATRAOrigemOracle
				sSql = "SELECT " & pNomeColuna & " FROM " & pNomeTabela & " where rownum < 2"
			Case ZENTATRAOrigemMySQLServer
				sSql = "SELECT " & pNomeColuna & " FROM " & pNomeTabela & " Limit 1"
		End Select
		
		rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
		
		' This line is reached only when Execute raised no error; any failure jumps to the handler
		' and returns False.
		CR_fGetExisteTabela = True
		
EndFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
ErrorHandler: 
		CR_fGetExisteTabela = False
		Resume EndFunction
	End Function
	
	
	''' <summary>
	''' Follows PESSOA_PESS.pesTipoPessoa to TIPO_PESSOA and returns tppESTipoVinculo. It returns 0
	''' when there is no row, when the value is null, or after an error, and errors are not
	''' reported.
	''' </summary>
	Public Function CR_f77GetNroTipoVinculo(ByVal pCodPessoa As Long) As Short
		
		Dim rs As ADODB.Recordset
		Dim sSql As String
		
		CR_f77GetNroTipoVinculo = 0
		
		On Error GoTo ErrorHandler
		
		sSql = ""
		sSql = sSql & "SELECT * FROM TIPO_PESSOA TIPO_PESSOA "
		sSql = sSql & "INNER JOIN PESSOA_PESS PESSOA_PESS ON TIPO_PESSOA.tppCodTipoPessoa = PESSOA_PESS.pesTipoPessoa "
		sSql = sSql & "WHERE PESSOA_PESS.pesCodPessoa = " & pCodPessoa
		
		rs = ZENTATRA.BDConexao.Execute(sSql, , 0)
		If Not rs.EOF Then
			If Not IsDBNull(rs.Fields("tppESTipoVinculo").Value) Then
				' The leading 0 makes a string that converts to a Short under Option Strict Off. A
				' value of 3 gives "03", which becomes 3, and an empty value gives "0", which
				' becomes 0.
				CR_f77GetNroTipoVinculo = 0 & rs.Fields("tppESTipoVinculo").Value
			End If
		End If

EndFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
		
ErrorHandler: 
		CR_f77GetNroTipoVinculo = 0
		
		Resume EndFunction
	End Function
	
	
	''' <summary>
	''' Builds SELECT pCampo AS Campo FROM pTabela WHERE pCod = 'pCodFiltro' and returns the first
	''' value. It returns "" when there is no row or after any error, and errors are not reported.
	''' </summary>
	Public Function CR_fGetNomeGenerica(ByVal pTabela As String, ByVal pCampo As String, ByVal pCod As String, ByVal pCodFiltro As String, Optional ByVal pFiltro2 As String = "") As String
		Dim rs As ADODB.Recordset
		Dim sSql As String
		
		CR_fGetNomeGenerica = ""
		
		On Error GoTo ErrorHandler
		
		sSql = "SELECT " & pCampo & " as Campo FROM " & pTabela
		sSql = sSql & " WHERE " & pCod & " = '" & Replace(pCodFiltro, "'", "''") & "'"

        If pFiltro2 <> "" Then
            ' pFiltro2 is appended exactly as given, so callers must start it with a space and a
            ' connector, such as " AND …".
            sSql = sSql & pFiltro2
        End If

        'Abre o recordset
        rs = ZENTATRA.BDConexao.Execute(sSql, , 0)

        If rs.EOF Then
            CR_fGetNomeGenerica = ""
            GoTo EndFunction
        End If

        ' "campo" matches the alias Campo because ADO ignores case. When several rows match, only
        ' the first one returned is used.
        CR_fGetNomeGenerica = rs.Fields("campo").Value
		
EndFunction: 
		'Fecha o recordset
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		
		Exit Function
		
ErrorHandler: 
		CR_fGetNomeGenerica = ""
		Resume EndFunction
	End Function
End Class
