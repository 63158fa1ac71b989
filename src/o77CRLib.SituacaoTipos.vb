' Read-only lookups for people, payroll and eSocial settings, each run on the shared connection
' HSIS.BDConexao. Each method builds a SQL string, runs it through Execute and reads only the
' first row of the ADODB recordset. Text parameters have single quotes doubled, while numeric
' parameters are joined in directly. Methods with an error label set a fallback result and resume
' at an exit label that closes the recordset. Methods with On Error Resume Next carry on past any
' failing statement and keep whatever result was set before it. The methods share no state except
' CR_fGetTabSalVigente, which reads the class field mvarCodEmpresa.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Imports ADODB
Imports CR77LibLogin


Partial Friend Class o77CRLib

	''' <summary>
	''' Returns a two-digit situation code taken from the person's newest situation row other than
	''' '1'. An open row (null sitDataFim) gives its own code, code 3 always gives "03", and a row
	''' whose end date is before today gives "01". No such row also gives "01", and any error gives
	''' "". Example: newest row code 2 ending yesterday gives "01"; the same row ending today gives
	''' "02".
	''' </summary>
	Public Function CR_fGetSitFuncPessoa(ByVal pCodPessoa As Long) As String
		'* Retorna a Situacao do Funcionario
		Dim sSql As String = ""

		On Error GoTo CR_fGetSitFuncPessoa_Error

		sSql = "SELECT * FROM SITUACAO_PESSOA WHERE"
		sSql = sSql & " sitCodPessoa=" & pCodPessoa
		' Code '1' rows are skipped, so having no remaining row means the person is treated as
		' working ("01").
		sSql = sSql & " AND sitCodSituacao <> '1'"
		' Descending start date puts the most recent situation first, and only that row is
		' examined.
		sSql = sSql & " ORDER BY sitCodPessoa ASC, sitDataInicio DESC"

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)
		If Not myRs01.EOF Then
			If IsDBNull(myRs01("sitDataFim").Value) Then
				' The "0#" pattern pads to two digits, so 4 becomes "04".
				CR_fGetSitFuncPessoa = VB6Methods.Format6(myRs01("sitCodSituacao").Value, "0#", 0, 0)
			ElseIf Val(myRs01("sitCodSituacao").Value) = 3 Then 'demitido
				CR_fGetSitFuncPessoa = "03" 'Desligado do Trabalho
			Else 'ferias, afastados, transferidos
				' Both dates are formatted yyyy/mm/dd so that string comparison follows date
				' order. The strict less-than keeps a row ending today as current.
				If VB6Methods.Format6(myRs01("sitDataFim").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(Today, "yyyy/mm/dd", 0, 0) Then
					CR_fGetSitFuncPessoa = "01" 'Trabalhando
				Else
					CR_fGetSitFuncPessoa = VB6Methods.Format6(myRs01("sitCodSituacao").Value, "0#", 0, 0)
				End If
			End If
		Else
			CR_fGetSitFuncPessoa = "01" 'Trabalhando
		End If

' Both the normal path and the error path arrive here. If Execute failed, myRs01 is Nothing and
' Close is skipped.
CR_fGetSitFuncPessoa_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function

CR_fGetSitFuncPessoa_Error:
		CR_fGetSitFuncPessoa = ""
		Resume CR_fGetSitFuncPessoa_Exit

	End Function

	''' <summary>
	''' Same decision tree as CR_fGetSitFuncPessoa, but it returns text: cadDenominacao, "Demitido"
	''' for code 3, or "Ativo". The join to SITUACAO on cadReserva drops situation rows with no
	''' matching SITUACAO entry. Such a person can therefore get "Ativo" here while the code method
	''' returns another code.
	''' </summary>
	Public Function CR_fGetSitFuncPessoaDescr(ByVal pCodPessoa As Long) As String
		'* Retorna a Denominação da Situação do Funcionario
		Dim sSql As String = ""

		On Error GoTo CR_fGetSitFuncPessoaDescr_Error

		sSql = "SELECT * FROM SITUACAO_PESSOA, SITUACAO "
		sSql = sSql & " WHERE"
		sSql = sSql & " sitCodSituacao=cadReserva"
		sSql = sSql & " AND sitCodPessoa=" & pCodPessoa
		sSql = sSql & " AND sitCodSituacao <> '1'"
		sSql = sSql & " ORDER BY sitCodPessoa ASC, sitDataInicio DESC"

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)
		If Not myRs01.EOF Then
			If IsDBNull(myRs01("sitDataFim").Value) Then
				CR_fGetSitFuncPessoaDescr = myRs01("cadDenominacao").Value
			ElseIf Val(myRs01("sitCodSituacao").Value) = 3 Then 'demitido
				CR_fGetSitFuncPessoaDescr = "Demitido"
			Else 'ferias, afastados, transferidos
				If VB6Methods.Format6(myRs01("sitDataFim").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(Today, "yyyy/mm/dd", 0, 0) Then
					CR_fGetSitFuncPessoaDescr = "Ativo"
				Else
					CR_fGetSitFuncPessoaDescr = myRs01("cadDenominacao").Value
				End If
			End If
		Else
			CR_fGetSitFuncPessoaDescr = "Ativo"
		End If

CR_fGetSitFuncPessoaDescr_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function

CR_fGetSitFuncPessoaDescr_Error:
		CR_fGetSitFuncPessoaDescr = ""
		Resume CR_fGetSitFuncPessoaDescr_Exit

	End Function


	''' <summary>
	''' Finds the active salary table for group pCodGrupo in the company mapped from mvarCodEmpresa
	''' through EMPRESA_DESCRITOR. pQual 0 searches CES_TABSAL_VIGENCIA, any other value searches
	''' CES_TABREF_VIGENCIA. Results come back through rCodTabela and rVigencia (dd/mm/yyyy). It
	''' returns True even when nothing is found, leaving both empty, and False only on error.
	''' </summary>
	Public Function CR_fGetTabSalVigente(ByVal pQual As Short, ByVal pCodGrupo As String, ByRef rCodTabela As String, ByRef rVigencia As String, Optional ByVal pTabVincSind As Short = 0, Optional ByVal pCodSind As String = "") As Boolean
		'* Retorna a Tabela de Salário vigente (CES_TABSAL_VIGENCIA ou CES_TABREF_VIGENCIA)
		On Error GoTo CR_fGetTabSalVigente_Error

		Dim sSql As String = ""

		' Cleared first so an empty rCodTabela after a True return means no active table matched.
		rCodTabela = ""
		rVigencia = ""

		If pQual = 0 Then
			'busca na tabela geral
			sSql = "SELECT T.Codtabela,T.DataVigencia FROM CES_TABSAL_VIGENCIA T, CES_TABSAL_HEADER TH, EMPRESA_DESCRITOR ED "
			sSql = sSql & " WHERE ED.dcrCodEmpcargo=T.CodEmpresa"
			sSql = sSql & " AND T.CodEmpresa=TH.CodEmpresa"
			sSql = sSql & " AND T.CodGrupo=TH.CodGrupo"
			sSql = sSql & " AND T.CodTabela=TH.CodTabela"
			sSql = sSql & " AND ED.dcrCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
			sSql = sSql & " AND T.CodGrupo = '" & Replace(pCodGrupo, "'", "''") & "'"
			sSql = sSql & " AND T.Ativa=1"
			' The union filter applies only to the general table, because only it joins
			' CES_TABSAL_HEADER, where CodSindicato lives.
			If pTabVincSind = 1 Then
				sSql = sSql & " AND TH.CodSindicato='" & Replace(pCodSind, "'", "''") & "'"
			End If
		Else
			'busca na tabela de referencia salarial
			sSql = "SELECT T.Codtabela,T.DataVigencia FROM CES_TABREF_VIGENCIA T, EMPRESA_DESCRITOR ED "
			sSql = sSql & " WHERE ED.dcrCodEmpcargo=T.CodEmpresa"
			sSql = sSql & " AND ED.dcrCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
			sSql = sSql & " AND T.CodGrupo = '" & Replace(pCodGrupo, "'", "''") & "'"
			sSql = sSql & " AND T.Ativa=1"
		End If

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)
		' There is no ORDER BY, so if several tables are active, the database order decides which
		' one is returned.
		If Not myRs01.EOF Then
			rCodTabela = myRs01("CodTabela").Value
			rVigencia = VB6Methods.Format6(myRs01("DataVigencia").Value, "dd/mm/yyyy", 0, 0)
		End If
		CR_fGetTabSalVigente = True

CR_fGetTabSalVigente_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function

CR_fGetTabSalVigente_Error:
		' Unlike the other lookups here, the error is shown to the user in a message box rather
		' than logged.
		VB6Methods.MsgBox6(Err.Description, MsgBoxStyle.OkOnly, Nothing)
		CR_fGetTabSalVigente = False
		Resume CR_fGetTabSalVigente_Exit

	End Function

	''' <summary>
	''' Fills the three phone outputs from PESSOA_PESS, and a null column leaves its output as "".
	''' It returns True when the query runs, including when the person does not exist, and False on
	''' any error.
	''' </summary>
	Public Function CR_fGetTelefones(ByVal pCodPessoa As Integer, ByRef pTelef As String, ByRef pTelCel As String, ByRef pTelCom As String) As Boolean
		'Retorna telefones da pessoa

		Dim sSql As String = ""

		On Error GoTo CR_fGetTelefones_Error

		CR_fGetTelefones = False
		pTelef = ""
		pTelCel = ""
		pTelCom = ""

		sSql = "SELECT pesTelefone, pesTelCelular, pesTelComercial FROM PESSOA_PESS"
		sSql = sSql & " WHERE pesCodPessoa = " & pCodPessoa

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)

		If Not myRs01.EOF Then
			If Not IsDBNull(myRs01("pesTelefone").Value) Then
				pTelef = myRs01("pesTelefone").Value
			End If
			If Not IsDBNull(myRs01("pesTelCelular").Value) Then
				pTelCel = myRs01("pesTelCelular").Value
			End If
			If Not IsDBNull(myRs01("pesTelComercial").Value) Then
				pTelCom = myRs01("pesTelComercial").Value
			End If
		End If
		CR_fGetTelefones = True

CR_fGetTelefones_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function
CR_fGetTelefones_Error:
		CR_fGetTelefones = False
		Resume CR_fGetTelefones_Exit

	End Function

	''' <summary>
	''' Lists the teams linked to location pCodLot in company pEmp and returns a team only when
	''' exactly one is linked. One row fills the outputs and returns True. Several rows clear the
	''' outputs but still return True. No rows leaves the outputs empty and returns False. Errors
	''' are logged and return False.
	''' </summary>
	Public Function CR_fGetTimePessoa(ByVal pEmp As String, ByVal pCodLot As String, ByRef pCodTime As String, ByRef pDenomTime As String) As Boolean
		'* Retorna a Time da Pessoa (se somente 1)

		On Error GoTo CR_fGetTimePessoa_Error

		Dim sSql As String = ""

		Dim nQtde As Short
		Dim myRs01 As ADODB.Recordset

		CR_fGetTimePessoa = False
		pCodTime = ""
		pDenomTime = ""

		sSql = "SELECT * FROM LOTACAO_TIME, PROJETO_TIME"
		sSql = sSql & " WHERE ltmCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
		sSql = sSql & " AND ltmCodLotacao = '" & Replace(pCodLot, "'", "''") & "'"

		' Join condition that keeps only location links whose team exists in PROJETO_TIME, which
		' supplies Denominacao.
		sSql = sSql & " AND ltmCodTime = CodTime"

		myRs01 = HSIS.BDConexao.Execute(sSql, , 0)

		If Not myRs01.EOF Then
			nQtde = 0
			Do While Not myRs01.EOF
				nQtde = nQtde + 1
				' Prefixing "" turns a DBNull value into an empty string instead of raising an
				' error.
				pCodTime = "" & myRs01("CodTime").Value
				pDenomTime = "" & myRs01("Denominacao").Value
				CR_fGetTimePessoa = True
				myRs01.MoveNext()
			Loop

			' Example: two linked teams give nQtde 2, so the outputs are blanked. The True result
			' lets callers tell "several teams" apart from "none" (False).
			If nQtde > 1 Then
				pCodTime = ""
				pDenomTime = ""
				CR_fGetTimePessoa = True
			End If

		End If

CR_fGetTimePessoa_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function
CR_fGetTimePessoa_Error:
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Time da Lotação")
		pCodTime = ""
		pDenomTime = ""
		CR_fGetTimePessoa = False
		Resume CR_fGetTimePessoa_Exit

	End Function

	''' <summary>
	''' True when at least one row links pCodTime to the location in pEmp and the team exists in
	''' PROJETO_TIME. Otherwise, or on a logged error, it returns False.
	''' </summary>
	Public Function CR_fGetTimeValida(ByVal pEmp As String, ByVal pCodLot As String, ByVal pCodTime As String) As Boolean
		'* Retorna se o time é valido para a lotação

		On Error GoTo CR_fGetTimeValida_Error

		Dim sSql As String = ""
		Dim myRs01 As ADODB.Recordset

		CR_fGetTimeValida = False

		sSql = "SELECT * FROM LOTACAO_TIME, PROJETO_TIME"
		sSql = sSql & " WHERE ltmCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
		sSql = sSql & " AND ltmCodLotacao = '" & Replace(pCodLot, "'", "''") & "'"
		sSql = sSql & " AND ltmCodTime = '" & Replace(pCodTime, "'", "''") & "'"
		sSql = sSql & " AND ltmCodTime = CodTime"

		myRs01 = HSIS.BDConexao.Execute(sSql, , 0)

		If Not myRs01.EOF Then
			CR_fGetTimeValida = True
		End If

CR_fGetTimeValida_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function
CR_fGetTimeValida_Error:
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Valida Time da Lotação")
		CR_fGetTimeValida = False
		Resume CR_fGetTimeValida_Exit

	End Function

	''' <summary>
	''' Returns the code joined to its description, so code "10" with description D gives "10-D". A
	''' missing row or null description gives the bare code, and an error gives "".
	''' </summary>
	Public Function CR_fGetTipoAfastDenominacao(ByVal pCod As String) As String
		'* Retorna a Denominação do Tipo de Afastamento
		Dim sSql As String = ""

		On Error GoTo CR_fGetTipoAfastDenominacao_Error

		CR_fGetTipoAfastDenominacao = ""

		sSql = "SELECT tafDenominacao FROM TIPO_AFASTAMENTO "
		sSql = sSql & " WHERE tafTipoAfastamento ='" & Replace(pCod, "'", "''") & "'"

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)
		If Not myRs01.EOF Then
			If Not IsDBNull(myRs01("tafDenominacao").Value) Then
				CR_fGetTipoAfastDenominacao = pCod & "-" & myRs01("tafDenominacao").Value
			Else
				CR_fGetTipoAfastDenominacao = pCod
			End If
		Else
			CR_fGetTipoAfastDenominacao = pCod
		End If

CR_fGetTipoAfastDenominacao_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function

CR_fGetTipoAfastDenominacao_Error:
		CR_fGetTipoAfastDenominacao = ""
		Resume CR_fGetTipoAfastDenominacao_Exit

	End Function

	''' <summary>
	''' Returns 1 or 0 for whether an absence type is sent to eSocial. A non-null
	''' tafESIntegraESocial decides it; otherwise a default based on the code is used. Any error
	''' returns 1.
	''' </summary>
	Public Function CR_f77GetTipoAfastIntegrESocial(ByVal pCod As String) As Short
        'Retorna se o tipo deve ser integrado no eSocial

        On Error GoTo CR_f77GetTipoAfastIntegrESocial_Error

        Dim sSql As String = ""
        ' This is a string comparison, not a numeric one: "09" < "50" gives 1, but "9" > "50"
        ' because '9' sorts after '5', so "9" gives 0.
        If pCod < "50" Then
            CR_f77GetTipoAfastIntegrESocial = 1
        Else
            CR_f77GetTipoAfastIntegrESocial = 0
        End If
        sSql = "SELECT tafESIntegraESocial FROM TIPO_AFASTAMENTO "
        sSql = sSql & " WHERE tafTipoAfastamento ='" & Replace(pCod, "'", "''") & "'"

        Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)
        If Not myRs01.EOF Then
            If Not IsDBNull(myRs01("tafESIntegraESocial").Value) Then
                ' The stored value replaces the default even when it is 0.
                CR_f77GetTipoAfastIntegrESocial = myRs01("tafESIntegraESocial").Value
            End If
        End If

CR_f77GetTipoAfastIntegrESocial_Exit:
        'fecha conexao
        If Not myRs01 Is Nothing Then
            myRs01.Close()
        End If
        myRs01 = Nothing

        Exit Function

CR_f77GetTipoAfastIntegrESocial_Error:
        CR_f77GetTipoAfastIntegrESocial = 1
        Resume CR_f77GetTipoAfastIntegrESocial_Exit

    End Function

    ''' <summary>
    ''' Returns the absence type's eSocial code. A missing row, null column or error all give "".
    ''' </summary>
    Public Function CR_f77GetTipoAfastESocial(ByVal pCod As String) As String
        '* Retorna o código do Tipo de Afastamento no eSocial

        On Error GoTo CR_f77GetTipoAfastESocial_Error

        Dim sSql As String = ""
        CR_f77GetTipoAfastESocial = ""

        sSql = "SELECT tafESCodESocial FROM TIPO_AFASTAMENTO "
        sSql = sSql & " WHERE tafTipoAfastamento ='" & Replace(pCod, "'", "''") & "'"

        Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)
        If Not myRs01.EOF Then
            If Not IsDBNull(myRs01("tafESCodESocial").Value) Then
                CR_f77GetTipoAfastESocial = "" & myRs01("tafESCodESocial").Value
            End If
        End If

CR_f77GetTipoAfastESocial_Exit:
        'fecha conexao
        If Not myRs01 Is Nothing Then
            myRs01.Close()
        End If
        myRs01 = Nothing

        Exit Function

CR_f77GetTipoAfastESocial_Error:
        CR_f77GetTipoAfastESocial = ""
        Resume CR_f77GetTipoAfastESocial_Exit

    End Function

    ''' <summary>
    ''' Reads the RAIS beneficiary type of one dependent, keyed by person and dependent number, and
    ''' returns "" when no row exists. A null column cannot be assigned to the String variable, so
    ''' it goes to the error handler, which logs it and returns "".
    ''' </summary>
    Public Function CR_fGetTipoBenefDepend(ByVal pCodPessoa As Integer, ByVal pNroDep As Short) As String
        '* Retorna o tipo de Beneficiário(Dependente) para efeitos de Declaração Rais
        Dim sSql As String = ""
        Dim sTipoBenef As String = ""

        On Error GoTo CR_fGetTipoBenefDepend_Error

        sSql = "SELECT depTipoBeneficiario FROM DEPENDENTE "
        sSql = sSql & " WHERE depCodPessoa = " & pCodPessoa
        sSql = sSql & " AND depNroDepend=" & pNroDep

        Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)
        sTipoBenef = ""
        If Not myRs01.EOF Then
            sTipoBenef = myRs01("depTipoBeneficiario").Value
        End If

        CR_fGetTipoBenefDepend = sTipoBenef

CR_fGetTipoBenefDepend_Exit:
        'fecha conexao
        If Not myRs01 Is Nothing Then
            myRs01.Close()
        End If
        myRs01 = Nothing

        Exit Function

CR_fGetTipoBenefDepend_Error:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Tipo de Beneficiário(Depend)")
        CR_fGetTipoBenefDepend = ""
        Resume CR_fGetTipoBenefDepend_Exit

    End Function


	''' <summary>
	''' Same pattern as CR_fGetTipoBenefDepend, but it reads the person's own beneficiary type from
	''' PESSOA_FIS_FUNC.
	''' </summary>
	Public Function CR_fGetTipoBeneficiario(ByVal pCodPessoa As Integer) As String
		'* Retorna o Tipo de Beneficiário para efeitos de Declaração Rais
		Dim sSql As String = ""
		Dim sTipoBenef As String = ""

		On Error GoTo CR_fGetTipoBeneficiario_Error

		sSql = "SELECT pffTipoBeneficiario FROM PESSOA_FIS_FUNC "
		sSql = sSql & " WHERE pffCodPessoa = " & pCodPessoa

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)
		sTipoBenef = ""
		If Not myRs01.EOF Then
			sTipoBenef = myRs01("pffTipoBeneficiario").Value
		End If

		CR_fGetTipoBeneficiario = sTipoBenef

CR_fGetTipoBeneficiario_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		sSql = ""

		Exit Function

CR_fGetTipoBeneficiario_Error:
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Tipo de Beneficiário")
		CR_fGetTipoBeneficiario = ""
		Resume CR_fGetTipoBeneficiario_Exit

	End Function

	''' <summary>
	''' Reads user field pNroCampo from ESTRUT_CAMPO_USUARIO and fills pTipo and pTam. It returns 0
	''' when found and -1 when not found, leaving the outputs untouched. On error it returns -1 with
	''' both outputs zeroed and logs the error.
	''' </summary>
	Public Function CR_fGetTipoCmpUsr(ByVal pNroCampo As Short, ByRef pTipo As Short, ByRef pTam As Short) As Short
		Dim sSql As String = ""

		On Error GoTo CR_fGetTipoCmpUsr_Error

		sSql = "SELECT * FROM ESTRUT_CAMPO_USUARIO WHERE ecuUsuNroSeql=" & pNroCampo
		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)

		If myRs01.EOF Then
			CR_fGetTipoCmpUsr = -1
		Else

			' The stored types map in reverse order: 1 becomes 2, 2 becomes 1, and 3 becomes 0, so
			' a stored 2 gives pTipo 1. Any other stored value leaves pTipo as the caller passed
			' it.
			Select Case myRs01("ecuUsuTipoCampo").Value
				Case 1
					pTipo = 2
				Case 2
					pTipo = 1
				Case 3
					pTipo = 0
			End Select
			pTam = myRs01("ecuUsuTamanhoCampo").Value
			CR_fGetTipoCmpUsr = 0

		End If

CR_fGetTipoCmpUsr_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function
CR_fGetTipoCmpUsr_Error:
		CR_fGetTipoCmpUsr = -1
		pTipo = 0
		pTam = 0
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Campo de Usuário")
		Resume CR_fGetTipoCmpUsr_Exit

	End Function

    ''' <summary>
    ''' Returns the eSocial contract classification for a TIPCONTR entry. The result is set to ""
    ''' first, so a missing row or null column returns "". With On Error Resume Next, failures do
    ''' not propagate to the caller.
    ''' </summary>
    Public Function CR_fGetTipoContrESocial(ByVal pCodTipoContr As String) As String
        'Retorna a Classificação da Atividade no eSocial

        On Error Resume Next

        Dim mySql As String = "SELECT * FROM TIPCONTR WHERE "
        CR_fGetTipoContrESocial = ""

        mySql = mySql & " cadCodDetAssunto = '" & Replace(pCodTipoContr, "'", "''") & "'"

        Dim myRs As ADODB.Recordset = HSIS.BDConexao.Execute(mySql, , 0)
        If Not myRs.EOF Then
            If IsDBNull(myRs("cadCodTipoContrESocial").Value) Then
                CR_fGetTipoContrESocial = ""
            Else
                CR_fGetTipoContrESocial = myRs("cadCodTipoContrESocial").Value
            End If
        End If

        If Not myRs Is Nothing Then
            myRs.Close()
        End If
        myRs = Nothing

    End Function

    ''' <summary>
    ''' Maps cadCodTipoContrTRCT to a yes/no flag: "2" gives "S", "3" gives "N", and any other
    ''' value, a null, or a missing row gives "".
    ''' </summary>
    Public Function CR_fGetTipoContrClauAsseg(ByVal pCodTipoContr As String) As String
		'Retorna classificação se é coletivo público via sindicato

		On Error Resume Next

		Dim mySql As String = "SELECT * FROM TIPCONTR WHERE "
		CR_fGetTipoContrClauAsseg = ""

		mySql = mySql & " cadCodDetAssunto = '" & Replace(pCodTipoContr, "'", "''") & "'"

		Dim myRs As ADODB.Recordset = HSIS.BDConexao.Execute(mySql, , 0)
		If Not myRs.EOF Then
			If Not IsDBNull(myRs("cadCodTipoContrTRCT").Value) Then
				If myRs("cadCodTipoContrTRCT").Value = "2" Then
					CR_fGetTipoContrClauAsseg = "S"
				ElseIf myRs("cadCodTipoContrTRCT").Value = "3" Then
					CR_fGetTipoContrClauAsseg = "N"
				Else
					CR_fGetTipoContrClauAsseg = ""
				End If
			End If
		End If

		If Not myRs Is Nothing Then
			myRs.Close()
		End If
		myRs = Nothing

	End Function

	''' <summary>
	''' Returns empTipoEmpresa for company pCodEmp, or "" when the company is missing or the column
	''' is null. Errors are logged and also give "".
	''' </summary>
	Public Function CR_fGetTipoEmpresa(ByVal pCodEmp As String) As String
		'* Busca o Tipo da Empresa
		Dim sSql As String = ""

		On Error GoTo CR_fGetTipoEmpresa_Error

		CR_fGetTipoEmpresa = ""
		sSql = "SELECT * FROM EMPRESA WHERE empCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)

		If myRs01.EOF Then
			CR_fGetTipoEmpresa = "" 'se não achou
		ElseIf IsDBNull(myRs01("empTipoEmpresa").Value) Then
			CR_fGetTipoEmpresa = ""
		Else
			CR_fGetTipoEmpresa = myRs01("empTipoEmpresa").Value
		End If

CR_fGetTipoEmpresa_Exit:
		'fecha conexao
		If Not myRs01 Is Nothing Then
			myRs01.Close()
		End If
		myRs01 = Nothing

		Exit Function
CR_fGetTipoEmpresa_Error:
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "BuscaTipoEmpresa")
		CR_fGetTipoEmpresa = ""
		Resume CR_fGetTipoEmpresa_Exit

	End Function

	''' <summary>
	''' Returns tflTipoFolha plus 1, or 0 when no TIPOFOLHA row matches the company and payroll
	''' code.
	''' </summary>
	Public Function CR_fGetTipoFolha(ByVal pEmp As String, ByVal pTpFol As String) As Short
		'* Retorna o Tipo da Folha
		Dim sSql As String = ""

		On Error Resume Next

		CR_fGetTipoFolha = 0
		sSql = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
		sSql = sSql & " AND tflCodFolha='" & Replace(pTpFol, "'", "''") & "'"

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)

		If myRs01.EOF Then
			CR_fGetTipoFolha = 0 'se não achou
		Else
			' The +1 keeps a stored type 0 (returned as 1) apart from the not-found result 0.
			CR_fGetTipoFolha = CShort(myRs01("tflTipoFolha").Value + 1)
		End If

		' Close is called without a Nothing check. Under On Error Resume Next, a failure here is
		' skipped rather than raised.
		myRs01.Close()
		myRs01 = Nothing

		sSql = ""

	End Function

	''' <summary>
	''' Returns the payroll's social security regime code from tflRegPrev, or 0 when no row matches.
	''' </summary>
	Public Function CR_f77GetTipoRegPrevFolha(ByVal pEmp As String, ByVal pTpFol As String) As Short
		'* Retorna o Tipo de Regime Previdenciário para a Folha

		Dim sSql As String = ""

		On Error Resume Next

		CR_f77GetTipoRegPrevFolha = 0
		sSql = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
		sSql = sSql & " AND tflCodFolha='" & Replace(pTpFol, "'", "''") & "'"

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)

		If myRs01.EOF Then
			CR_f77GetTipoRegPrevFolha = 0 'se não achou
		Else
			' The "0" is prefixed as text, so a null gives "0" and a stored 2 gives "02". Option
			' Strict Off then converts either to a Short (0 or 2).
			CR_f77GetTipoRegPrevFolha = 0 & myRs01("tflRegPrev").Value
		End If

		myRs01.Close()
		myRs01 = Nothing

		sSql = ""

	End Function

	''' <summary>
	''' Returns the payroll's eSocial type from tflESTpFolhaESocial, or 0 when no row matches.
	''' </summary>
	Public Function CR_f77GetTipoFolhaESocial(ByVal pEmp As String, ByVal pTpFol As String) As Short
		'* Retorna o Tipo da Folha

		Dim sSql As String = ""

		On Error Resume Next

		CR_f77GetTipoFolhaESocial = 0
		sSql = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
		sSql = sSql & " AND tflCodFolha='" & Replace(pTpFol, "'", "''") & "'"

		Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)

		If myRs01.EOF Then
			CR_f77GetTipoFolhaESocial = 0 'se não achou
		Else
            ' Same "0" prefix conversion as CR_f77GetTipoRegPrevFolha, so a null column yields 0.
            CR_f77GetTipoFolhaESocial = 0 & myRs01("tflESTpFolhaESocial").Value
        End If

		myRs01.Close()
		myRs01 = Nothing

		sSql = ""

	End Function

    ''' <summary>
    ''' Returns pesTipoPessoa, with "" for a missing person. The "" prefix turns a null column into
    ''' "".
    ''' </summary>
    Public Function CR_fGetTipoPessoa(ByVal pCodPessoa As Integer) As String
        '* Retorna o Tipo de Pessoa

        Dim sSql As String = ""

        On Error Resume Next

        CR_fGetTipoPessoa = ""
        sSql = "SELECT * FROM PESSOA_PESS WHERE pesCodPessoa = " & pCodPessoa

        Dim myRs01 As ADODB.Recordset = HSIS.BDConexao.Execute(sSql, , 0)

        If Not myRs01.EOF Then
            CR_fGetTipoPessoa = "" & myRs01("pesTipoPessoa").Value
        End If

        myRs01.Close()
        myRs01 = Nothing

        sSql = ""

    End Function

End Class
