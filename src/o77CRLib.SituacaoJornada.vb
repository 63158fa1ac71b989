' Lookup helpers for one part of a shared class, each returning one value and falling back to a
' default. Most methods set that default first, open an ADODB recordset on the shared connection
' CR77LibLogin.HSIS.BDConexao, and read the first row or walk the rows. The Fim label closes the
' recordset whether the code finished or came through Trata_Erro, so callers receive the default
' rather than an exception. Two methods decide from module options read through
' CR_fGetOpcaoModulo. CR_f77GravaAcessoAtual writes as well as reads: it moves a user's current
' access data into the previous-access columns and stamps the current access.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class o77CRLib

	''' <summary>
	''' Finds the person's situation records that overlap the period pDtIni..pDtFim and reports the
	''' situation of the last one, returned padded to two digits. The ByRef outputs carry that
	''' record's own code and dates. Code "3" takes its dates from the notice period instead. "01"
	''' is the result when nothing overlaps.
	''' </summary>
	Public Function CR_f77GetSitPessoa(ByVal pCodPessoa As Integer, ByVal pDtIni As String, ByVal pDtFim As String, ByRef pSitReal As String, ByRef pDtIniReal As String, ByRef pDtFimReal As String) As String
        '------------------------------------------------------------------------------------
        ' Traz situacao vigente de um intervalo de datas (previsto)
        '------------------------------------------------------------------------------------
        Dim vSql As String
        Dim vTabPessoa As Recordset
        Dim vTabBusca As Recordset
        On Error GoTo Trata_Erro

        ' The outputs are cleared before the query runs, so a failed query leaves them empty
        ' rather than holding the caller's old values.
        vSql = "SELECT * FROM SITUACAO_PESSOA WHERE"
        pSitReal = ""
        pDtIniReal = ""
        pDtFimReal = ""

        vSql = vSql & " sitCodPessoa=" & CStr(pCodPessoa)
        ' This is an overlap test, not a containment test: a record qualifies when it starts on or
        ' before the period end and ends on or after the period start, or has no end. Example: a
        ' period 01/03..31/03 matches a record running 15/02..10/03.
        vSql = vSql & " AND sitDataInicio <= " & CR77Lib.oLib.CR_FormatData(pDtFim, CR77LibLogin.HSIS.BDClasse)
        vSql = vSql & " AND (sitDataFim >=" & CR77Lib.oLib.CR_FormatData(pDtIni, CR77LibLogin.HSIS.BDClasse)
        vSql = vSql & " OR sitDataFim is Null)"
        ' Situation '1' is excluded here but is still the value reported when nothing matches.
        ' Ordering by start date matters because the loop overwrites the outputs on every row, so
        ' the latest-starting record is the one that survives.
        vSql = vSql & " AND sitCodSituacao <> '1'"
        vSql = vSql & " ORDER BY sitDataInicio ASC"

        vTabPessoa = CR77LibLogin.HSIS.BDConexao.Execute(vSql)

        ' With no overlapping record, the function result and pSitReal are both "01", and both
        ' dates stay empty.
        If vTabPessoa.EOF Then
            CR_f77GetSitPessoa = "01"
            pSitReal = "01"
            GoTo Fim
        End If

        Do While Not vTabPessoa.EOF
            pDtIniReal = ""
            pDtFimReal = ""
            '-----------------------------------------------------------------------------
            ' Conteudo da Situacao
            '------------------------------------------------------------------------------
            If Not IsDBNull(vTabPessoa.Fields("sitDataFim").Value) AndAlso VB6VariantMethods.DateDiff6("d", vTabPessoa.Fields("sitDataFim").Value, CDate(pDtFim), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= 0 AndAlso vTabPessoa.Fields("sitCodSituacao").Value <> "3" Then
                CR_f77GetSitPessoa = "01"
            Else
                ' Single-character codes get a leading zero, so "3" becomes "03" while "12" stays
                ' "12". Unlike the function result, pSitReal always gets the padded code, even
                ' when the function returns "01".
                CR_f77GetSitPessoa = If(VB6Methods.Len6(vTabPessoa.Fields("sitCodSituacao").Value) = "1", "0" & vTabPessoa.Fields("sitCodSituacao").Value, vTabPessoa.Fields("sitCodSituacao").Value)
            End If
            pSitReal = If(VB6Methods.Len6(vTabPessoa.Fields("sitCodSituacao").Value) = "1", "0" & vTabPessoa.Fields("sitCodSituacao").Value, vTabPessoa.Fields("sitCodSituacao").Value)
            If Not IsDBNull(vTabPessoa.Fields("sitDatainicio").Value) Then
                pDtIniReal = vTabPessoa.Fields("sitDatainicio").Value
            Else
                pDtIniReal = ""
            End If
            If Not IsDBNull(vTabPessoa.Fields("sitDataFim").Value) Then
                pDtFimReal = vTabPessoa.Fields("sitDataFim").Value
            Else
                pDtFimReal = ""
            End If
            ' For code "3" the reported dates come from the rescission record's notice-period
            ' start and end. They replace the situation's own dates, and both are empty if there
            ' is no rescission row or the columns are null.
            If vTabPessoa.Fields("sitCodSituacao").Value = "3" Then
                vSql = "SELECT " & " * FROM SELECAO_RESCISAO WHERE "
                vSql = vSql & " rscCodPessoa=" & CStr(pCodPessoa)

                ' The rescission query can run once per matching situation row, so any earlier
                ' recordset is closed before the variable is reassigned.
                If vTabBusca IsNot Nothing Then
                    vTabBusca.Close()
                End If
                vTabBusca = Nothing
                vTabBusca = CR77LibLogin.HSIS.BDConexao.Execute(vSql)

                If vTabBusca.EOF Then
                    pDtIniReal = ""
                    pDtFimReal = ""
                Else
                    If Not IsDBNull(vTabBusca.Fields("rscInicAvisoPrevio").Value) Then
                        pDtIniReal = vTabBusca.Fields("rscInicAvisoPrevio").Value
                    Else
                        pDtIniReal = ""
                    End If
                    If Not IsDBNull(vTabBusca.Fields("rscFimAvisoPrevio").Value) Then
                        pDtFimReal = vTabBusca.Fields("rscFimAvisoPrevio").Value
                    Else
                        pDtFimReal = ""
                    End If
                End If
            End If
            vTabPessoa.MoveNext()
            VB6Methods.DoEvents6()
        Loop 
        '------------------------------------------------------------------------------
Fim: 
        '-----------------------------------------------------------------------------
        ' Limpeza
        If vTabPessoa IsNot Nothing Then
            vTabPessoa.Close()
        End If
        vTabPessoa = Nothing
        If vTabBusca IsNot Nothing Then
            vTabBusca.Close()
        End If
        vTabBusca = Nothing
        '-------------------------------------------------------------------------------------
        Exit Function
Trata_Erro: 
        ' The error is reported and the result becomes an empty string. The ByRef outputs keep
        ' whatever the loop had assigned before the failure.
        Call CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Identificação da Situação")
        CR_f77GetSitPessoa = ""
        Resume Fim
        '-------------------------------------------------------------------------------------
    End Function
	
	
    ''' <summary>
    ''' Returns the phone of the doctor row matching company and doctor code. The result is an empty
    ''' string when there is no row or when any error occurs; errors are not reported.
    ''' </summary>
    Public Function CR_f77GetTelefMedico(ByVal pEmp As String, ByVal pCodMedico As Integer) As String
        '------------------------------------------------------------------------------------
        ' Devolve o Telefone do Medico associado ao exame
        '------------------------------------------------------------------------------------
        Dim vSql As String
        Dim vTabRec As Recordset
        On Error GoTo Trata_Erro

        vSql = "SELECT * FROM SAU_MEDICO "
        CR_f77GetTelefMedico = ""

        ' Single quotes in the company code are doubled so they stay inside the SQL string
        ' literal. The numeric doctor code is appended unquoted.
        vSql = vSql & " WHERE smdCodempresa = '" & Replace(pEmp, "'", "''") & "'"
        vSql = vSql & " AND smdCodMedico = " & pCodMedico

        vTabRec = CR77LibLogin.HSIS.BDConexao.Execute(vSql)

        If Not vTabRec.EOF Then
            CR_f77GetTelefMedico = vTabRec.Fields("smdTelefone").Value
        End If

Fim: 
        '-----------------------------------------------------------------------------
        ' Limpeza
        '-----------------------------------------------------------------------------
        If vTabRec IsNot Nothing Then
            vTabRec.Close()
        End If
        vTabRec = Nothing
        '-------------------------------------------------------------------------------------
        Exit Function
Trata_Erro: 
        CR_f77GetTelefMedico = ""
        Resume Fim
        '-------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Returns the trimmed pfuCodTime of the first PESSOA_FUNC row for the person. A missing row, a
    ''' null value or an error all give an empty string.
    ''' </summary>
    Public Function CR_f77GetTimePFU(ByVal pCodPessoa As Integer) As String
        '----------------------------------------------------------------------------------------
        Dim vTabTim As Recordset
        Dim vSql As String
        vSql = ""
        '----------------------------------------------------------------------------------------
        On Error GoTo Trata_Erro
        '----------------------------------------------------------------------------------------
        CR_f77GetTimePFU = ""
        '----------------------------------------------------------------------------------------
        vSql = "SELECT pfuCodTime FROM PESSOA_FUNC "
        vSql = vSql & " WHERE pfuCodPessoa = " & CStr(pCodPessoa)

        vTabTim = CR77LibLogin.HSIS.BDConexao.Execute(vSql)

        If Not vTabTim.EOF Then
            If Not IsDBNull(vTabTim.Fields("pfuCodTime").Value) Then
                CR_f77GetTimePFU = Trim(vTabTim.Fields("pfuCodTime").Value)
            End If
        End If

Fim: 
        '-----------------------------------------------------------------------------
        ' Limpeza
        '-----------------------------------------------------------------------------
        If vTabTim IsNot Nothing Then
            vTabTim.Close()
        End If
        vTabTim = Nothing
        '-------------------------------------------------------------------------------------
        Exit Function
Trata_Erro: 
        CR_f77GetTimePFU = ""
        Resume Fim
        '-------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Returns the mteCodPessoa of the single active secretary in a lotação, for a given company
    ''' and branch. The result is 0 when none or several match, or on error.
    ''' </summary>
    Public Function CR_f77BuscaSecretaria(ByVal pCodEmp As String, ByVal pNroFilial As Short, ByVal pCodLotacao As String) As Integer
        '----------------------------------------------------------------------------------------
        Dim vTabTim As Recordset
        Dim vSql As String
        vSql = ""
        Dim vQuantos As Integer
        Dim vCmd As New Command
        '----------------------------------------------------------------------------------------
        On Error GoTo Trata_Erro
        '----------------------------------------------------------------------------------------
        CR_f77BuscaSecretaria = 0
        '----------------------------------------------------------------------------------------
        vSql = "SELECT mteCodPessoa FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC, CES_CARGO "
        vSql = vSql & " WHERE mteCodPessoa = pfuCodPessoa"
        vSql = vSql & " AND mteCodPessoa = pffCodPessoa"
        vSql = vSql & " AND pffCodCargo = CodCargo"
        ' The joins tie the external registration to the person, the person to the job position,
        ' and the position to the IdSecretaria flag. Registrations whose last situation is '3' are
        ' left out.
        vSql = vSql & " AND IdSecretaria = 1"
        vSql = vSql & " AND pfuCodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"
        vSql = vSql & " AND mteUltSituacao <> '3'"
        ' Company and branch go in as ADO positional parameters, bound in the order of the two '?'
        ' markers. The lotação code is instead concatenated with its quotes doubled.
        vSql = vSql & " AND mteCodEmpresa = ? AND mteNroFilial = ?"

        vCmd.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        vCmd.CommandText = vSql
        vCmd.Parameters.Append(vCmd.CreateParameter("pCodEmp", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 255, pCodEmp))
        vCmd.Parameters.Append(vCmd.CreateParameter("pNroFilial", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, , pNroFilial))
        vTabTim = vCmd.Execute()

        If Not vTabTim.EOF Then
            vQuantos = 0
            ' The loop counts rows while keeping the last code it read. Example: rows 15 and 22
            ' leave vQuantos = 2, so the check below resets the result to 0. A single row 15
            ' returns 15.
            Do While Not vTabTim.EOF
                vQuantos = vQuantos + 1
                CR_f77BuscaSecretaria = vTabTim.Fields("mteCodPessoa").Value
                vTabTim.MoveNext()
            Loop
            If vQuantos <> 1 Then
                CR_f77BuscaSecretaria = 0
            End If
        End If

Fim: 
        '-----------------------------------------------------------------------------
        ' Limpeza
        '-----------------------------------------------------------------------------
        If vTabTim IsNot Nothing Then
            vTabTim.Close()
        End If
        vTabTim = Nothing
        '-------------------------------------------------------------------------------------
        Exit Function
Trata_Erro: 
        CR_f77BuscaSecretaria = 0
        Resume Fim
        '-------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Resolves the TRCT contract type in two steps. It reads the person's pfuTipoContrato, then
    ''' looks that value up as cadCodDetAssunto in TIPCONTR and returns the trimmed
    ''' cadCodTipoContrTRCT.
    ''' </summary>
    Public Function CR_f77GetTipoContrTRCT(ByVal pCodPessoa As Integer) As String
        '------------------------------------------------------------------------------------
        ' Carrega o Tipo de Contrato do TRCT
        '------------------------------------------------------------------------------------
        Dim vSql As String
        Dim vTabPes As Recordset

        vSql = ""
        On Error GoTo Trata_Erro

        CR_f77GetTipoContrTRCT = ""

        vSql = "SELECT pfuTipoContrato FROM PESSOA_FUNC "
        vSql = vSql & " WHERE pfuCodPessoa = " & CStr(pCodPessoa)

        vTabPes = CR77LibLogin.HSIS.BDConexao.Execute(vSql)
        If Not vTabPes.EOF Then
            If Not IsDBNull(vTabPes.Fields("pfuTipoContrato").Value) Then
                vSql = "SELECT cadCodTipoContrTRCT FROM TIPCONTR "
                vSql = vSql & " WHERE cadCodDetAssunto = '" & Replace(CStr(vTabPes.Fields("pfuTipoContrato").Value), "'", "''") & "'"
                ' The first recordset is closed before the variable is reused. The cleanup at Fim
                ' then only has to close the second one.
                vTabPes.Close()
                vTabPes = Nothing

                vTabPes = CR77LibLogin.HSIS.BDConexao.Execute(vSql)
                With vTabPes
                    ' The second query's EOF is not checked. When TIPCONTR has no match, reading
                    ' the field at EOF raises an ADO error, and Trata_Erro returns an empty
                    ' string.
                    If IsDBNull(.Fields("cadCodTipoContrTRCT").Value) Then
                        CR_f77GetTipoContrTRCT = ""
                    Else
                        CR_f77GetTipoContrTRCT = Trim(.Fields("cadCodTipoContrTRCT").Value)
                    End If
                End With
            End If
        End If

Fim: 
        '-----------------------------------------------------------------------------
        ' Limpeza
        '-----------------------------------------------------------------------------
        If vTabPes IsNot Nothing Then
            vTabPes.Close()
        End If
        vTabPes = Nothing
        '-------------------------------------------------------------------------------------
        Exit Function
Trata_Erro: 
        CR_f77GetTipoContrTRCT = ""
        Resume Fim
        '-------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Reads ESTipoIntervalo from the schedule row for company and schedule code. No row or a null
    ''' value gives 0. Unlike the silent lookups above, errors are shown through CR_ExibeErros
    ''' before 0 is returned.
    ''' </summary>
    Public Function CR_f77GetTipoIntervalo(ByVal pEmp As String, ByVal pCodHor As String) As Short
        '------------------------------------------------------------------------------------
        ' Devolve o Tipo de Intervalo do Horario
        '------------------------------------------------------------------------------------
        Dim vSql As String
        Dim vTabRec As Recordset
        On Error GoTo Trata_Erro

        vSql = "SELECT * FROM RGL_HORARIO WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        CR_f77GetTipoIntervalo = 0

        vSql = vSql & " AND CodHorario='" & Replace(pCodHor, "'", "''") & "'"

        vTabRec = CR77LibLogin.HSIS.BDConexao.Execute(vSql)
        With vTabRec
            If Not .EOF Then
                If IsDBNull(.Fields("ESTipoIntervalo").Value) Then
                    CR_f77GetTipoIntervalo = 0
                Else
                    CR_f77GetTipoIntervalo = .Fields("ESTipoIntervalo").Value
                End If
            End If
        End With

Fim: 
        '-----------------------------------------------------------------------------
        ' Limpeza
        '-----------------------------------------------------------------------------
        If vTabRec IsNot Nothing Then
            vTabRec.Close()
        End If
        vTabRec = Nothing
        '-------------------------------------------------------------------------------------
        Exit Function
Trata_Erro: 
        Call CR77Lib.oErr.CR_ExibeErros(VB.Err.Number, VB.Err.Description, vbCritical, "Busca Tipo Intervalo", 0)
        CR_f77GetTipoIntervalo = 0
        Resume Fim
        '-------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Same pattern as CR_f77GetTipoIntervalo on the same RGL_HORARIO row, returning the
    ''' TipoJornada column instead. Missing, null or failed reads give 0.
    ''' </summary>
    Public Function CR_f77GetTipoJornada(ByVal pEmp As String, ByVal pCodHor As String) As Short
        '------------------------------------------------------------------------------------
        ' Devolve o Tipo de Jornada do Horario
        '------------------------------------------------------------------------------------
        Dim vSql As String
        Dim vTabRec As Recordset
        On Error GoTo Trata_Erro

        vSql = "SELECT * FROM RGL_HORARIO WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        CR_f77GetTipoJornada = 0

        vSql = vSql & " AND CodHorario='" & Replace(pCodHor, "'", "''") & "'"

        vTabRec = CR77LibLogin.HSIS.BDConexao.Execute(vSql)
        With vTabRec
            If Not .EOF Then
                If IsDBNull(.Fields("TipoJornada").Value) Then
                    CR_f77GetTipoJornada = 0
                Else
                    CR_f77GetTipoJornada = .Fields("TipoJornada").Value
                End If
            End If
        End With

Fim: 
        '-----------------------------------------------------------------------------
        ' Limpeza
        '-----------------------------------------------------------------------------
        If vTabRec IsNot Nothing Then
            vTabRec.Close()
        End If
        vTabRec = Nothing
        '-------------------------------------------------------------------------------------
        Exit Function
Trata_Erro: 
        Call CR77Lib.oErr.CR_ExibeErros(VB.Err.Number, VB.Err.Description, vbCritical, "Busca Tipo Jornada", 0)
        CR_f77GetTipoJornada = 0
        Resume Fim
        '-------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Decides whether the new accounting mode is in effect, from two module options. The result is
    ''' True exactly when the derived appropriation type is 2. There is no error handler, so any
    ''' failure in the option or table-check calls reaches the caller.
    ''' </summary>
    Public Function CR_f77GetTpContabilizacaoNova() As Boolean
        '-------------------------------------------------------------------------------------
        Dim vRetorno As Short
        Dim wResp As String = ""
        Dim vTpLcto, vTpApropri As Integer
        Dim vNovoOK As Boolean
        '-------------------------------------------------------------------------------------
        vRetorno = CShort(CR77Lib.oFAD.CR_fGetOpcaoModulo(6, 13, wResp))
        '------------------------------------------------------------------------------------
        ' Tipo de Contabilizacao (Débito)
        CR_f77GetTpContabilizacaoNova = False
        ' The posting type from option (6,13) becomes 1 or 2, and any other answer becomes 0. The
        ' same wResp buffer receives the second option value below.
        If Trim(wResp) = "1" Then
            vTpLcto = 1
        ElseIf Trim(wResp) = "2" Then
            vTpLcto = 2
        Else
            vTpLcto = 0
        End If
        '-------------------------------------------------------------------------------------
        ' Tipo de Apropriacao
        vRetorno = CShort(CR77Lib.oFAD.CR_fGetOpcaoModulo(6, 35, wResp))
        If Trim(wResp) = "1" Then
            vTpApropri = 1
            ' Any nonzero posting type switches appropriation from 1 to 2. Example: option 13 =
            ' "2" and option 35 = "1" give vTpLcto 2, then vTpApropri 2, so the result is True.
            If vTpLcto Then
                vTpApropri = 2
            End If
        ElseIf Trim(wResp) = "2" Then
            vTpApropri = 2
            ' Option 35 = "2" asks for type 2, but the result falls back to 1 (False) when
            ' CR_f77ExisteColunaTabela reports that LCTO_CONTABIL_PROJ_ATIV lacks it.
            If Not CR77Lib.oModObj.CR_f77ExisteColunaTabela("LCTO_CONTABIL_PROJ_ATIV", "*") Then
                vTpApropri = 1
            End If
        Else
            ' Any other answer for option 35, including empty, behaves like "1": type 1 unless a
            ' posting type was set.
            vTpApropri = 1
            If vTpLcto Then
                vTpApropri = 2
            End If
        End If
        If vTpApropri = 1 Then
            vNovoOK = False
        Else
            vNovoOK = True
        End If
        '-------------------------------------------------------------------------------------
        CR_f77GetTpContabilizacaoNova = vNovoOK
        '-------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Returns the CRM state (UF) of the doctor row matching company and doctor code. The
    ''' empty-string and silent-error behavior is the same as CR_f77GetTelefMedico.
    ''' </summary>
    Public Function CR_f77GetUfCrmMedico(ByVal pEmp As String, ByVal pCodMedico As Integer) As String
        '------------------------------------------------------------------------------------
        ' Devolve a UF do CRM do Medico associado ao exame
        '------------------------------------------------------------------------------------
        Dim vSql As String
        Dim vTabRec As Recordset
        On Error GoTo Trata_Erro

        vSql = "SELECT * FROM SAU_MEDICO "
        CR_f77GetUfCrmMedico = ""

        vSql = vSql & " WHERE smdCodempresa = '" & Replace(pEmp, "'", "''") & "'"
        vSql = vSql & " AND smdCodMedico = " & pCodMedico

        vTabRec = CR77LibLogin.HSIS.BDConexao.Execute(vSql)

        If Not vTabRec.EOF Then
            CR_f77GetUfCrmMedico = vTabRec.Fields("smdUFCRM").Value
        End If

Fim: 
        '-----------------------------------------------------------------------------
        ' Limpeza
        '-----------------------------------------------------------------------------
        If vTabRec IsNot Nothing Then
            vTabRec.Close()
        End If
        vTabRec = Nothing
        '-------------------------------------------------------------------------------------
        Exit Function
Trata_Erro: 
        CR_f77GetUfCrmMedico = ""
        Resume Fim
        '-------------------------------------------------------------------------------------
    End Function
	
	''' <summary>
	''' Records a login. It reads the user's current access date, time, station and failed-attempt
	''' count, copies them into the previous-access columns, then stamps today, the current time,
	''' pEstacao and zero attempts. It returns True only when the UPDATE has run.
	''' </summary>
	Friend Function CR_f77GravaAcessoAtual(ByVal pUsrID As String, ByVal pEstacao As String) As Boolean
		
		Dim wsql As String
		Dim wTab As Recordset
		
		On Error GoTo Trata_Erro
		
		' The SQL uses markers ($[...] for text, @ for dates, % for numbers) that CR_Traduz turns
		' into CR_SQLGerado for the connected database. Statements are executed only after that
		' translation succeeds.
		wsql = "SELECT U.* FROM SIS_USUARIO U WHERE U.Codigo = $[" & UCase(pUsrID) & "]"
		
		Dim wAcessoAtu As String = ""
		Dim wHoraAtu As String = ""
		Dim wEstacaoAtu As String = ""
		Dim wTentativas As Short
		Dim wOKUpdate As Short
		
		CR_f77GravaAcessoAtual = False
		
		If CR77Lib.oSQL.CR_Traduz(wsql, False) Then
			'-------------------------------------------------------------------------------------
			wTab = CR77LibLogin.HSIS.BDConexao.Execute(CR77Lib.oSQL.CR_SQLGerado)
			'-------------------------------------------------------------------------------------
		Else
			' Problemas
			Call CR77Lib.oErr.CR_ExibeErros(1019, CR77Lib.oSQL.CR_MsgErro & vbNewLine & CR77Lib.oSQL.CR_SQLGerado, vbCritical, "Login: CR_f77GravaAcessoAtual", 0)
			' A translation failure shows error 1019 with the generated text and returns False,
			' without touching the database.
			GoTo Fim
		End If
		
		' When no user row matches, nothing is updated and the function returns False.
		If Not wTab.EOF Then
			' Null columns become empty strings or 0, so the update always has a value to write
			' into each previous-access column.
			If IsDBNull(wTab.Fields("DataAcessoAtu").Value) Then
				wAcessoAtu = ""
			Else
				wAcessoAtu = wTab.Fields("DataAcessoAtu").Value
			End If
			If IsDBNull(wTab.Fields("HoraAcessoAtu").Value) Then
				wHoraAtu = ""
			Else
				wHoraAtu = wTab.Fields("HoraAcessoAtu").Value
			End If
			If IsDBNull(wTab.Fields("EstacaoAcessoAtu").Value) Then
				wEstacaoAtu = ""
			Else
				wEstacaoAtu = wTab.Fields("EstacaoAcessoAtu").Value
			End If
			If IsDBNull(wTab.Fields("TentativasSemSucessoAtu").Value) Then
				wTentativas = 0
			Else
				wTentativas = wTab.Fields("TentativasSemSucessoAtu").Value
			End If
			
			wsql = "UPDATE SIS_USUARIO "
			wsql = wsql & " SET DataAcessoAnt=@" & wAcessoAtu
			wsql = wsql & " ,HoraAcessoAnt=$[" & wHoraAtu
			wsql = wsql & "],EstacaoAcessoAnt=$[" & wEstacaoAtu
			wsql = wsql & "],TentativasSemSucessoAnt=%" & CStr(wTentativas)
			' The current date and time are written as dd/mm/yyyy and hh:mm:ss text, and the
			' failed-attempt counter is reset to 0.
			wsql = wsql & " ,DataAcessoAtu=@" & VB6Methods.Format6(VB.Today, "dd/mm/yyyy", FirstDayOfWeek.System, FirstWeekOfYear.System)
			wsql = wsql & " ,HoraAcessoAtu=$[" & VB6Methods.Format6(Microsoft.VisualBasic.TimeOfDay, "hh:mm:ss", FirstDayOfWeek.System, FirstWeekOfYear.System)
			wsql = wsql & "],EstacaoAcessoAtu=$[" & pEstacao
			wsql = wsql & "],TentativasSemSucessoAtu=%0"
			wsql = wsql & " WHERE Codigo=$[" & UCase(pUsrID) & "]"
			
			If CR77Lib.oSQL.CR_Traduz(wsql, False) Then
				'-------------------------------------------------------------------------------------
				wOKUpdate = 1
				' wOKUpdate is 1 only while this Execute runs and becomes 2 afterwards. The error
				' handler uses it to add the generated UPDATE text only when the failure happened
				' during this statement.
				CR77LibLogin.HSIS.BDConexao.Execute(CR77Lib.oSQL.CR_SQLGerado, Options:=ADODB.CommandTypeEnum.adCmdUnspecified)
				'-------------------------------------------------------------------------------------
				wOKUpdate = 2
			Else
				' Problemas
				Call CR77Lib.oErr.CR_ExibeErros(1019, CR77Lib.oSQL.CR_MsgErro & vbNewLine & CR77Lib.oSQL.CR_SQLGerado, vbCritical, "Login: CR_f77GravaAcessoAtual", 0)
				GoTo Fim
			End If
			CR_f77GravaAcessoAtual = True
		End If
		
Fim: 
		
		
		'-------------------------------------------------------------------------------------
		If wTab IsNot Nothing Then
			wTab.Close()
		End If
		wTab = Nothing
		'-------------------------------------------------------------------------------------
		Exit Function
Trata_Erro: 
		
		'-------------------------------------------------------------------------------------
		If wOKUpdate = 1 Then
			Call CR77Lib.oErr.CR_ExibeErros(VB.Err.Number, VB.Err.Description & "Sql.: " & CR77Lib.oSQL.CR_SQLGerado, vbCritical, "Login: CR_f77GravaAcessoAtual", 0)
		Else
			Call CR77Lib.oErr.CR_ExibeErros(VB.Err.Number, VB.Err.Description, vbCritical, "Login: CR_f77GravaAcessoAtual", 0)
		End If
		CR_f77GravaAcessoAtual = False
		Resume Fim
		'-------------------------------------------------------------------------------------
	End Function
	
	''' <summary>
	''' Tells whether a lotação belongs to a health unit's company and branch. If option (7,13) is
	''' 2, meaning lotação is not controlled by unit, every lotação is accepted. Otherwise the link
	''' must exist in SAU_LOTACAO_LOCAL.
	''' </summary>
	Public Function CR_f77LotacaoUnidade(ByVal pEmpLocal As String, ByVal pFilial As Short, ByVal pEmpLotac As String, ByVal pCodLotacao As String) As Boolean
		
		Dim vTbLot As Recordset
		Dim vSql As String = ""
		
		On Error GoTo Trata_Erro
		
		Dim wValor As String = ""
		Dim vCarrega As Short
		Dim vRetorno As Short
		
		vRetorno = CShort(CR77Lib.oFAD.CR_fGetOpcaoModulo(7, 13, wValor))
		CR_f77LotacaoUnidade = False
		'-------------------------------------------------------------------------------------
		If wValor = "" Then
			vCarrega = 1
		Else
			vCarrega = Val(wValor)
		End If
		' Lotação não controlada por Unidade
		If vCarrega = 2 Then
			CR_f77LotacaoUnidade = True
			GoTo Fim
		End If
		'-------------------------------------------------------------------------------------
		vSql = "SELECT lotCodLotacao"
		vSql = vSql & " FROM SAU_LOTACAO_LOCAL, LOTACAO WHERE sllCodEmpresa='" & Replace(pEmpLocal, "'", "''") & "'"
		vSql = vSql & " AND sllNroFilial = " & CStr(pFilial)
		vSql = vSql & " AND sllCodLotacao = lotCodLotacao"
		vSql = vSql & " AND lotCodEmpresa='" & Replace(pEmpLotac, "'", "''") & "'"
		vSql = vSql & " AND lotCodLotacao='" & Replace(pCodLotacao, "'", "''") & "'"
		'-------------------------------------------------------------------------------------
		vTbLot = CR77LibLogin.HSIS.BDConexao.Execute(vSql)
		'-------------------------------------------------------------------------------------
		If Not vTbLot.EOF Then
			CR_f77LotacaoUnidade = True
		End If
Fim: 
		'-------------------------------------------------------------------------------------
		If vTbLot IsNot Nothing Then
			vTbLot.Close()
		End If
		vTbLot = Nothing
		Exit Function
Trata_Erro: 
		' Any error gives False, the same answer as a lotação that is not linked to the unit.
		CR_f77LotacaoUnidade = False
		Resume Fim
	End Function
End Class
